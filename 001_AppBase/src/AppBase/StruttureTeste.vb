' Lists and edits balance structure headers. Load builds everything in order: it reads the
' Strutture counter, picks the data set by user group, sets defaults for new rows, fills the four
' lookups, binds the editors and adds four toolbar buttons. Before a new record starts, the
' counter supplies the structure code. A custom button click first checks that a current row
' exists, then opens a non-modal child form in the same MDI parent, seeded with values from that
' row through prvStrutture.
Namespace AppBase
    ''' <summary>
    ''' Balance structures (StruttureTeste through DEStruttureTeste): code, description, income
    ''' statement type, default translation, compatible structure, kind and XBRL taxonomy. The
    ''' Righe button opens StruttureRighe on the lines of the selected structure, Tabelle its tables,
    ''' Layout di stampa and Note standard its Word print layouts and standard notes.
    ''' </summary>
    Public Class StruttureTeste

        ''' <summary>
        ''' Load reads AppEnv at once (connections, user group), so it must be assigned before the
        ''' form is shown.
        ''' </summary>
        Public AppEnv As AppObject.AppEnv

        ''' <summary>
        ''' Data source of the form; every Apri function reads the current structure row from it.
        ''' </summary>
        Private prvStrutture As DEStruttureTeste
        Private prvTraduzioni As AppDBBaseClass.Traduzioni
        Private prvCompatibili As AppDBBaseClass.StruttureTeste
        Private prvTassonomie As AppDBBaseClass.XBRLTassonomieTeste
        Private prvContatore As AppDBBaseClass.Contatore
        Private ElencoTipoStruttura As New ArrayList
        ''' <summary>
        ''' The buttons returned by AddToolBarButton are kept so CustomButtonClick can tell them
        ''' apart by reference.
        ''' </summary>
        Private btnRighe As System.Windows.Forms.ToolBarButton
        Private btnTabelle As System.Windows.Forms.ToolBarButton
        Private btnLayout As System.Windows.Forms.ToolBarButton
        Private btnNoteStandard As System.Windows.Forms.ToolBarButton

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        Private Sub StruttureTeste_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            ' The counter is loaded once here and read later, when BeforeExecDataEntryCommand
            ' calls GetCounterValue(1) for each new record.
            prvContatore = New AppDBBaseClass.Contatore(AppEnv.EnvConnGlobal.Conn, "Contatori")
            prvContatore.GetCounter(AppDBBaseClass.Contatore.Contatori.Strutture)

            ' Administrators see every structure, the other users only their own.
            If AppEnv.EnvUser.UserGroup = AppObject.UserGroup.Administrators Then
                prvStrutture = New DEStruttureTeste(AppEnv.EnvConnGlobal.Conn, "StruttureTeste")
            Else
                prvStrutture = New DEStruttureTeste(AppEnv.EnvConnGlobal.Conn, "StruttureTeste", AppEnv.EnvUser.UserID)
            End If
            ' A new structure is a balance structure of the group, editable by the local entity.
            prvStrutture.LoadDefaultValue = True
            prvStrutture.DefaultValues("TipoCE") = 0
            prvStrutture.DefaultValues("TipoStruttura") = 0
            prvStrutture.DefaultValues("TabellaGlobale") = "T"
            prvStrutture.DefaultValues("EntitaLocale") = "T"
            DataSource = prvStrutture

            ' The hidden columns are still loaded and bound. Only the list grid stops showing
            ' them.
            HideListGridColumnList("Codice,TipoCE,CodTradDef,StruttCompatibile,DescStruttComp,TabellaGlobale,EntitaLocale,TipoStruttura,CodTassonomia")
            ' The list alternates column name and caption, so Descrizione is shown as Lingua and
            ' NumRighe as Righe.
            ListGrid.ColumnCaptionList = "CodStruttura;Codice;DescStruttura;Descrizione;Descrizione;Lingua;NumRighe;Righe"

            prvTraduzioni = New AppDBBaseClass.Traduzioni(AppEnv.EnvConnGlobal.Conn, "Traduzioni")
            prvTraduzioni.GetTable()
            With CodTradDef.Properties
                ' The lookup stores Codice but shows only Descrizione, since the code and the two
                ' flag columns are hidden.
                .LookUpData.DataSource = prvTraduzioni.GetDataTable
                .PopulateColumns()
                .LookUpData.DisplayField = "Descrizione"
                .LookUpData.KeyField = "Codice"
                .LookUpData.ListFields("Codice").Visible = False
                .LookUpData.ListFields("TabellaGlobale").Visible = False
                .LookUpData.ListFields("EntitaLocale").Visible = False
            End With

            prvCompatibili = New AppDBBaseClass.StruttureTeste(AppEnv.EnvConnGlobal.Conn, "StruttureCompatibili")
            ' FieldsNameList is set before GetTable, so only these three columns are read for the
            ' compatible structure lookup.
            prvCompatibili.FieldsNameList = "Codice,CodStruttura,DescStruttura"
            prvCompatibili.GetTable()
            With StruttCompatibile.Properties
                .LookUpData.DataSource = prvCompatibili.GetDataTable
                .PopulateColumns()
                .LookUpData.DisplayField = "DescStruttura"
                .LookUpData.KeyField = "Codice"
                .LookUpData.ListFields("Codice").Visible = False
            End With

            ' TipoStruttura 1 marks an XBRL structure, whose lines come from its taxonomy.
            ElencoTipoStruttura.Add(New AppObject.ValueDescriptionItem(0, "Bilancio"))
            ' KeyField is StoreValue, so the stored value is the number 0 or 1 and the text is
            ' only displayed.
            ElencoTipoStruttura.Add(New AppObject.ValueDescriptionItem(1, "XBRL"))
            With TipoStruttura.Properties
                .LookUpData.DataSource = ElencoTipoStruttura
                .PopulateColumns()
                .LookUpData.DisplayField = "Description"
                .LookUpData.KeyField = "StoreValue"
                .LookUpData.ListFields("StoreValue").Visible = False
            End With

            prvTassonomie = New AppDBBaseClass.XBRLTassonomieTeste(AppEnv.EnvConnGlobal.Conn, "Tassonomie")
            prvTassonomie.FieldsNameList = "Codice,DescTassonomia,Versione"
            ' The filter is set before GetTable. The enum is cast to its integer and turned into
            ' text so it can go straight into the condition.
            prvTassonomie.WhereString = "TipoDati = " & CInt(AppDBBaseClass.XBRLTassonomieTeste.TipoDati.Tassonomia_Bilancio).ToString
            prvTassonomie.GetTable()
            With CodTassonomia.Properties
                .LookUpData.DataSource = prvTassonomie.GetDataTable
                .PopulateColumns()
                .LookUpData.DisplayField = "DescTassonomia"
                .LookUpData.KeyField = "Codice"
                .LookUpData.ListFields("Codice").Visible = False
            End With

            ' The third argument of each binding must match a column name of prvStrutture.
            BindComponent(CodStruttura, "EditValue", "CodStruttura")
            BindComponent(DescStruttura, "EditValue", "DescStruttura")
            BindComponent(TipoCE, "EditValue", "TipoCE")
            BindComponent(CodTradDef, "EditValue", "CodTradDef")
            BindComponent(StruttCompatibile, "EditValue", "StruttCompatibile")
            BindComponent(TipoStruttura, "EditValue", "TipoStruttura")
            BindComponent(CodTassonomia, "EditValue", "CodTassonomia")
            BindComponent(EntitaLocale, "EditValue", "EntitaLocale")

            ' The separator keeps the four custom buttons apart from the standard ones.
            AddToolBarButton(ToolBarButtonStyle.Separator, "", Nothing)
            btnRighe = AddToolBarButton(ToolBarButtonStyle.PushButton, "Righe", Nothing)
            btnTabelle = AddToolBarButton(ToolBarButtonStyle.PushButton, "Tabelle", Nothing)
            btnLayout = AddToolBarButton(ToolBarButtonStyle.PushButton, "Layout di stampa", Nothing)
            btnNoteStandard = AddToolBarButton(ToolBarButtonStyle.PushButton, "Note standard", Nothing)

        End Sub

        Private Sub StruttureTeste_BeforeExecDataEntryCommand() Handles MyBase.BeforeExecDataEntryCommand
            ' The code is drawn from the Strutture counter only when a new record starts.
            If DataEntryStatus = AppWindows.SinglePageForm.Operation.NEW_RECORD And OperationSelected = AppWindows.SinglePageForm.Operation.NEW_RECORD Then
                ' These defaults take effect because LoadDefaultValue was turned on in Load. Both
                ' status checks must read NEW_RECORD, so other operations never draw a code.
                prvStrutture.DefaultValues("Codice") = prvContatore.GetCounterValue(1)
                ' A new structure starts with a line count of 0.
                prvStrutture.DefaultValues("NumRighe") = 0
            End If
        End Sub

        Private Sub StruttureTeste_RowValidatingError(ByVal e As AppDb.AppDbValidatingErrorEventArgs) Handles MyBase.RowValidatingError
            ' Only codes 1 and 2 show a message. Any other code passes silently.
            Select Case e.ErrorCode
                Case 1
                    MsgBox("Il campo [Codice struttura] non può contenere valori nulli.", MsgBoxStyle.Critical)
                Case 2
                    MsgBox("Il campo [Lingua predefinita] non può contenere valori nulli.", MsgBoxStyle.Critical)
            End Select
        End Sub

        Private Sub StruttureTeste_RowIndexViolatedError() Handles MyBase.RowIndexViolatedError
            MsgBox("Codice struttura già esistente.", MsgBoxStyle.Critical)
        End Sub

        Private Sub StruttureTeste_CustomButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles MyBase.CustomButtonClick
            If e.Button.Equals(btnRighe) Then
                ' Each branch stops when the list is empty or there is no current row, because the
                ' Apri functions read prvStrutture.Item of that row.
                If prvStrutture.RecordCount = 0 OrElse prvStrutture.GetCurrentRow Is Nothing Then Exit Sub
                ApriRighe()
            ElseIf e.Button.Equals(btnTabelle) Then
                If prvStrutture.RecordCount = 0 OrElse prvStrutture.GetCurrentRow Is Nothing Then Exit Sub
                ApriTabelle()
            ElseIf e.Button.Equals(btnLayout) OrElse e.Button.Equals(btnNoteStandard) Then
                If prvStrutture.RecordCount = 0 OrElse prvStrutture.GetCurrentRow Is Nothing Then Exit Sub
                ' IIf evaluates both enum values and picks Layout for btnLayout. Only
                ' btnNoteStandard can reach the other case, and it gets Globale.
                ApriNote(IIf(e.Button.Equals(btnLayout), AppDBBaseClass.Nota.TipoNota.Layout, AppDBBaseClass.Nota.TipoNota.Globale))
            End If
        End Sub

        ''' <summary>
        ''' Opens the lines of the current structure, in its default translation.
        ''' </summary>
        Protected Function ApriRighe() As StruttureRighe
            Dim frmRighe As New StruttureRighe(AppEnv.EnvLanguage)
            frmRighe.AppEnv = AppEnv
            frmRighe.CodiceStruttura = prvStrutture.Item("Codice")
            ' A null TipoCE or TipoStruttura becomes 0, the same value that new structures get by
            ' default. CodTradDef is passed on unchanged.
            frmRighe.TipoCE = IIf(IsDBNull(prvStrutture.Item("TipoCE")), 0, prvStrutture.Item("TipoCE"))
            frmRighe.CodTraduzione = prvStrutture.Item("CodTradDef")
            frmRighe.TipoStruttura = IIf(IsDBNull(prvStrutture.Item("TipoStruttura")), 0, prvStrutture.Item("TipoStruttura"))
            ' Appending "" turns a null into an empty string, so only "F" gives False. "T" gives
            ' True, and a DBNull becomes "" and also gives True.
            frmRighe.EntitaLocale = (prvStrutture.Item("EntitaLocale") & "" <> "F")
            frmRighe.Text = "Struttura " & prvStrutture.Item("CodStruttura") & " - " & prvStrutture.Item("DescStruttura")
            ' The child shares this form's MDI parent. Show does not wait, so the function returns
            ' the open form straight away.
            frmRighe.MdiParent = Me.MdiParent
            frmRighe.Show()
            Return frmRighe
        End Function

        ''' <summary>
        ''' Opens the tables of the current structure, which its balances copy (Tabelle of the
        ''' adjusted balance) and File › Importa Tabelle fills.
        ''' </summary>
        Protected Function ApriTabelle() As TabelleTesta
            Dim frmTabelle As New TabelleTesta
            ' The reference balance types, 1 and 2, are added as Short before the form is shown.
            frmTabelle.ElencoTipoBilRif.Add(New AppObject.ValueDescriptionItem(1S, "Bilancio"))
            frmTabelle.ElencoTipoBilRif.Add(New AppObject.ValueDescriptionItem(2S, "Bilancio Rettificato"))
            frmTabelle.AppEnv = AppEnv
            frmTabelle.CodiceEntitaColl = prvStrutture.Item("Codice")
            frmTabelle.TipoTabelle = AppDBBaseClass.TabelleTeste.TipoTabella.STRUTTURA_BILANCIO
            ' The whole current row is handed over, not just its code.
            frmTabelle.InfoEntitaColl = prvStrutture.GetCurrentRow
            frmTabelle.Text = "Tabelle della struttura " & prvStrutture.Item("CodStruttura") & " - " & prvStrutture.Item("DescStruttura")
            frmTabelle.MdiParent = Me.MdiParent
            frmTabelle.Show()
            Return frmTabelle
        End Function

        ''' <summary>
        ''' Opens the Word print layouts (Layout) or the standard notes (Globale) of the current
        ''' structure, kept in the global database: the balances of the structure print through its
        ''' layouts (Stampe › Documento Word) and copy its standard notes into a new note.
        ''' </summary>
        Protected Function ApriNote(ByVal Tipo As AppDBBaseClass.Nota.TipoNota) As Nota
            Dim frmNote As New Nota(AppEnv.EnvLanguage)
            frmNote.AppEnv = AppEnv
            frmNote.TipoNota = Tipo
            frmNote.CodEntitaColl = prvStrutture.Item("Codice")
            ' The title prefix follows Tipo, and CodStruttura and DescStruttura are appended as in
            ' the other two forms.
            frmNote.Text = IIf(Tipo = AppDBBaseClass.Nota.TipoNota.Layout, "Layout di stampa", "Note standard") & " della struttura " & prvStrutture.Item("CodStruttura") & " - " & prvStrutture.Item("DescStruttura")
            frmNote.MdiParent = Me.MdiParent
            frmNote.Show()
            Return frmNote
        End Function

    End Class
End Namespace
