Namespace AppBase
    ''' <summary>
    ''' Tables (TabelleTesta) of one entity CodiceEntitaColl (a balance, a note, a structure) of the kind TipoTabelle; the cells of a table are edited in TabelleCelle.
    ''' ElencoTipoBilRif lists the balances a table can refer to (ValueDescriptionItem).
    ''' </summary>
    Public Class TabelleTesta

        Public AppEnv As AppObject.AppEnv
        Public CodiceEntitaColl As Integer
        Public TipoTabelle As AppDBBaseClass.TabelleTeste.TipoTabella
        Public InfoEntitaColl As DataRow
        Public ElencoTipoBilRif As New ArrayList

        Private prvTabella As AppDBBaseClass.TabelleTeste
        Private prvContatore As AppDBBaseClass.Contatore
        Private prvTraduzioni As AppDBBaseClass.Traduzioni
        Private prvTracciati As ImportazioneDati.Elenco
        Private ElencoNatura As New ArrayList
        Private btnCelle As System.Windows.Forms.ToolBarButton

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        Private Sub TabelleTesta_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            ' Structure tables (negative kinds) and the tables of a standard note (kind NOTA with no
            ' balance, under its structure) are kept in the global database, the others in the
            ' database of the company.
            If TipoTabelle < 0 OrElse (TipoTabelle = AppDBBaseClass.TabelleTeste.TipoTabella.NOTA AndAlso InfoEntitaColl Is Nothing) Then
                prvTabella = New AppDBBaseClass.TabelleTeste(AppEnv.EnvConnGlobal.Conn, "TabelleTesta")
            Else
                prvTabella = New AppDBBaseClass.TabelleTeste(AppEnv.EnvConnLocal.Conn, "TabelleTesta")
            End If
            prvTabella.WhereString = "CodEntitaColl = ? AND Tipo = ?"
            prvTabella.Param(0) = CodiceEntitaColl
            prvTabella.Param(1) = CInt(TipoTabelle)
            prvTabella.OrderFieldsList = "CodInterno"
            ' A new table takes its code from the counter of the table headers.
            prvContatore = New AppDBBaseClass.Contatore(AppEnv.EnvConnGlobal.Conn, "TabelleTesta_Cont")
            prvContatore.GetCounter(11)
            ' A new table is a standard one referring to the first balance of the list, in the
            ' language of the entity.
            prvTabella.DefaultValues("Natura") = CInt(AppDBBaseClass.TabelleTeste.NaturaTabella.STANDARD)
            If ElencoTipoBilRif.Count > 0 Then prvTabella.DefaultValues("TipoBilRif") = CType(ElencoTipoBilRif(0), AppObject.ValueDescriptionItem).StoreValue
            prvTabella.DefaultValues("CodEntitaColl") = CodiceEntitaColl
            prvTabella.DefaultValues("Tipo") = CInt(TipoTabelle)
            If Not InfoEntitaColl Is Nothing AndAlso InfoEntitaColl.Table.Columns.Contains("CodTradDef") AndAlso Not IsDBNull(InfoEntitaColl("CodTradDef")) Then
                prvTabella.DefaultValues("TraduzioneDefault") = InfoEntitaColl("CodTradDef")
            Else
                prvTabella.DefaultValues("TraduzioneDefault") = 1
            End If
            DataSource = prvTabella

            BindComponent(txtCodice, "EditValue", "Codice", True)
            BindComponent(txtCodInterno, "EditValue", "CodInterno")
            BindComponent(txtDescrizione, "EditValue", "Descrizione")
            BindComponent(lueNatura, "EditValue", "Natura")
            BindComponent(txtNumRighe, "EditValue", "NumRighe")
            BindComponent(txtNumColonne, "EditValue", "NumColonne")
            BindComponent(txtRiduzioneCifre, "EditValue", "RiduzioneCifre")
            BindComponent(lueTraduzioneDefault, "EditValue", "TraduzioneDefault")
            BindComponent(lueTipoBilRif, "EditValue", "TipoBilRif")
            BindComponent(txtCodEsterno, "EditValue", "CodEsterno")
            BindComponent(lueTracciatoID, "EditValue", "TracciatoID")

            ElencoNatura.Add(New AppObject.ValueDescriptionItem(CInt(AppDBBaseClass.TabelleTeste.NaturaTabella.STANDARD), "Standard"))
            ElencoNatura.Add(New AppObject.ValueDescriptionItem(CInt(AppDBBaseClass.TabelleTeste.NaturaTabella.STRUTTURA_FISSA), "Struttura fissa"))
            ElencoNatura.Add(New AppObject.ValueDescriptionItem(CInt(AppDBBaseClass.TabelleTeste.NaturaTabella.STRUTTURA_VARIABILE), "Struttura variabile"))
            ElencoNatura.Add(New AppObject.ValueDescriptionItem(CInt(AppDBBaseClass.TabelleTeste.NaturaTabella.VALORI_AGGREGATI), "Valori aggregati"))
            ElencoNatura.Add(New AppObject.ValueDescriptionItem(CInt(AppDBBaseClass.TabelleTeste.NaturaTabella.VALORI_UNITI), "Valori uniti"))
            ElencoNatura.Add(New AppObject.ValueDescriptionItem(CInt(AppDBBaseClass.TabelleTeste.NaturaTabella.XBRL), "XBRL"))
            ImpostaElenco(lueNatura, ElencoNatura, "StoreValue", "Description")
            ImpostaElenco(lueTipoBilRif, ElencoTipoBilRif, "StoreValue", "Description")

            prvTraduzioni = New AppDBBaseClass.Traduzioni(AppEnv.EnvConnGlobal.Conn, "TabelleTesta_Traduzioni")
            prvTraduzioni.GetTable()
            ImpostaElenco(lueTraduzioneDefault, prvTraduzioni.GetDataTable, "Codice", "Descrizione")

            ' A table of fixed or variable structure is filled by File › Importa Tabelle through an
            ' import layout of its kind, under its external code.
            prvTracciati = New ImportazioneDati.Elenco(AppEnv.EnvConnGlobal.Conn, "TabelleTesta_Tracciati")
            prvTracciati.FromString = "Tracciati_Teste"
            prvTracciati.FieldsNameList = "Codice,Descrizione"
            prvTracciati.WhereString = "NomeTabella=? OR NomeTabella=?"
            prvTracciati.Param(0) = "TabelleFisse"
            prvTracciati.Param(1) = "TabelleVariabili"
            prvTracciati.GetTable()
            ImpostaElenco(lueTracciatoID, prvTracciati.GetDataTable, "Codice", "Descrizione")

            HideListGridColumnList("Codice,CodEntitaColl,Tipo,Natura,NumRighe,NumColonne,Larghezza,Stile,RiduzioneCifre,TraduzioneDefault,CodEsterno,TracciatoID,Sequenza,TipoVisibilita,TipoBilRif,AltezzaRighe,RuotaInStampa,EtichettaMax")
            ListGrid.ColumnCaptionList = "CodInterno;Codice interno;Descrizione;Descrizione"

            btnCelle = AddToolBarButton(System.Windows.Forms.ToolBarButtonStyle.PushButton, "Celle", Nothing)
        End Sub

        Private Sub ImpostaElenco(ByVal Elenco As DorleMex.XtraEditors.LookUpEdit, ByVal Dati As Object, ByVal Chiave As String, ByVal Descrizione As String)
            Elenco.Properties.LookUpData.DataSource = Dati
            Elenco.Properties.PopulateColumns()
            Elenco.Properties.LookUpData.DisplayField = Descrizione
            Elenco.Properties.LookUpData.KeyField = Chiave
            For Each Campo As DorleMex.XtraEditors.Controls.LookUpColumnInfo In Elenco.Properties.LookUpData.ListFields
                Campo.Visible = Campo.FieldName = Descrizione
            Next
        End Sub

        ''' <summary>
        ''' A new table takes its code from the counter when it starts, so the (locked) code editor
        ''' shows it and writes back a valid number on saving.
        ''' </summary>
        Private Sub TabelleTesta_BeforeExecDataEntryCommand() Handles MyBase.BeforeExecDataEntryCommand
            If DataEntryStatus = AppWindows.SinglePageForm.Operation.NEW_RECORD And OperationSelected = AppWindows.SinglePageForm.Operation.NEW_RECORD Then
                prvTabella.DefaultValues("Codice") = prvContatore.GetCounterValue(1)
            End If
        End Sub

        Private Sub TabelleTesta_RowValidatingError(ByVal e As AppDb.AppDbValidatingErrorEventArgs) Handles MyBase.RowValidatingError
            Select Case e.ErrorCode
                Case 1
                    MsgBox("Indicare il codice interno della tabella.", MsgBoxStyle.Critical)
                Case 3
                    MsgBox("Indicare la lingua predefinita della tabella.", MsgBoxStyle.Critical)
                Case 4
                    MsgBox("Indicare il bilancio di riferimento della tabella.", MsgBoxStyle.Critical)
                Case 5
                    MsgBox("Indicare la natura della tabella.", MsgBoxStyle.Critical)
                Case 6, 7
                    MsgBox("Le tabelle a struttura fissa o variabile richiedono un tracciato e un codice esterno non usato da un'altra tabella.", MsgBoxStyle.Critical)
            End Select
        End Sub

        Private Sub TabelleTesta_RowIndexViolatedError() Handles MyBase.RowIndexViolatedError
            MsgBox("Esiste già una tabella con questo codice interno.", MsgBoxStyle.Critical)
        End Sub

        ''' <summary>
        ''' Celle opens the cell editor of the current table.
        ''' </summary>
        Private Sub TabelleTesta_CustomButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles MyBase.CustomButtonClick
            If e.Button Is btnCelle AndAlso Not prvTabella.GetCurrentRow Is Nothing AndAlso Not IsDBNull(prvTabella("Codice")) Then
                Dim frmCelle As New TabelleCelle(AppEnv.EnvLanguage)
                frmCelle.AppEnv = AppEnv
                frmCelle.TestaTabella = prvTabella
                frmCelle.CodiceTabella = prvTabella("Codice")
                frmCelle.CodTraduzione = IIf(IsDBNull(prvTabella("TraduzioneDefault")), 1, prvTabella("TraduzioneDefault"))
                frmCelle.CodiceEntitaColl = CodiceEntitaColl
                frmCelle.TipoTabella = TipoTabelle
                ' The cells of a standard note's table are those of a structure note: global database, no balance.
                If TipoTabelle = AppDBBaseClass.TabelleTeste.TipoTabella.NOTA AndAlso InfoEntitaColl Is Nothing Then frmCelle.TipoTabella = AppDBBaseClass.TabelleTeste.TipoTabella.STRUTTURA_NOTA
                frmCelle.NaturaTabella = IIf(IsDBNull(prvTabella("Natura")), AppDBBaseClass.TabelleTeste.NaturaTabella.STANDARD, prvTabella("Natura"))
                frmCelle.InfoEntitaColl = InfoEntitaColl
                frmCelle.MdiParent = MdiParent
                frmCelle.Show()
            End If
        End Sub

    End Class
End Namespace
