' Handles the records tied to a balance and its refresh from a structure template, and copies
' another balance into this one. EsisteEntitaColl and DeleteEntitaColl look at the same five
' sources in the same order: local notes, management-control comments, adjusted rows of the
' period, transcodings and balance data. Both read the current balance from prvTesteBilancio, as
' do the structure update and the copy handler. The structure update builds an AggiornaBilancio,
' prepares it, shows the pending changes in a preview and writes them only after two
' confirmations. The copy starts when a SelezionaBilancio window raises SelectedRow.
Imports AppWindows
Imports AppDb
Imports AppObject
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid

Namespace AppBase
Partial Public Class GestioneBilancioForm
   Inherits AppWindows.SinglePageForm

#Region "prvTesteBilancio Component"

#End Region

#Region "Variabili"

#End Region

#Region "Controlli del form"
#End Region

    ''' <summary>
    ''' Returns True at the first source that has rows, so later sources are not read. It returns
    ''' False only when all five are empty. PeriodoID is used only to load the adjusted-balance
    ''' headers.
    ''' </summary>
    Private Function EsisteEntitaColl(ByVal PeriodoID As Integer, ByVal BilancioID As Integer) As Boolean
        Dim TB As AppDBBaseClass.BilanciDatiBilancio
        Dim TN As New AppDBBaseClass.Nota(AppEnv.EnvConnLocal.Conn, "EsisteNota", AppDBBaseClass.Nota.TipoNota.Locale, BilancioID)
        TN.GetTable()
        If Not TN.NoMoreRows Then
            Return True
        End If
        TN = New AppDBBaseClass.Nota(AppEnv.EnvConnLocal.Conn, "EsisteNota", AppDBBaseClass.Nota.TipoNota.CommentoCDG, BilancioID)
        TN.GetTable()
        If Not TN.NoMoreRows Then
            Return True
        End If

        ' The headers are loaded for the whole period, and EsisteBilancio then looks for
        ' BilancioID among them.
        Dim DB As New DEBilanciRettificatiTeste(AppEnv.EnvConnLocal.Conn, "EsisteRettificato", PeriodoID)
        DB.GetTable()
        If DB.EsisteBilancio(BilancioID) Then
            Return True
        End If
        Dim T As New AppDBBaseClass.Trascodifica(AppEnv.EnvConnLocal.Conn, "EsisteTrascodifica")
        ' Transcodings are matched on the CodiceBilancio column; for BilancioID 42 the filter
        ' reads "CodiceBilancio = 42".
        T.WhereString = "CodiceBilancio = " & BilancioID.ToString
        T.GetTable()
        If Not T.NoMoreRows Then
            Return True
        End If
        TB = New AppDBBaseClass.BilanciDatiBilancio(AppEnv.EnvConnLocal.Conn, "EsisteTrascodifica", BilancioID)
        TB.GetTable()
        If Not TB.NoMoreRows Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Uses the same sources and order as EsisteEntitaColl, but it does not stop at the first hit.
    ''' It clears every source that has rows.
    ''' </summary>
    Private Function DeleteEntitaColl(ByVal PeriodoID As Integer, ByVal BilancioID As Integer) As Boolean
        Dim TB As AppDBBaseClass.BilanciDatiBilancio
        'Note Bilancio
        Dim TN As New AppDBBaseClass.Nota(AppEnv.EnvConnLocal.Conn, "EsisteNota", AppDBBaseClass.Nota.TipoNota.Locale, BilancioID)
        TN.GetTable()
        If Not TN.NoMoreRows Then
            ' The note rows are removed through EliminaRighe first, then DeleteNotaEntitaColl is
            ' called for the same note type. Both steps run only when notes were read.
            EliminaRighe(TN)
            AppDBBaseClass.Nota.DeleteNotaEntitaColl(AppEnv.EnvConnLocal.Conn, AppDBBaseClass.Nota.TipoNota.Locale, AppDBBaseClass.TabelleTeste.TipoTabella.BILANCIO, BilancioID, AppEnv.Path)
        End If

        TN = New AppDBBaseClass.Nota(AppEnv.EnvConnLocal.Conn, "EsisteNota", AppDBBaseClass.Nota.TipoNota.CommentoCDG, BilancioID)
        TN.GetTable()
        If Not TN.NoMoreRows Then
            EliminaRighe(TN)
            AppDBBaseClass.Nota.DeleteNotaEntitaColl(AppEnv.EnvConnLocal.Conn, AppDBBaseClass.Nota.TipoNota.CommentoCDG, AppDBBaseClass.TabelleTeste.TipoTabella.BILANCIO, BilancioID, AppEnv.Path)
        End If

        Dim DB As New DEBilanciRettificatiTeste(AppEnv.EnvConnLocal.Conn, "EsisteRettificato", PeriodoID)
        DB.GetTable()
        If DB.EsisteBilancio(BilancioID) Then
            ' The adjusted balance is the adjusted lines of the balance.
            Dim Cmd As New AppDbCommand(AppEnv.EnvConnLocal.Conn.ProviderType)
            Cmd.Connection = AppEnv.EnvConnLocal.Conn
            ' The single parameter is bound to the positional "?" placeholder, so only rows of
            ' this BilancioID are deleted. The adjusted-balance header itself is not touched here.
            Cmd.Parameters.Add(New AppDbDataParameter(Cmd.Connection.ProviderType))
            Cmd.Parameters(0).ParameterName = "@BilancioID"
            Cmd.Parameters(0).Value = BilancioID
            Cmd.CommandText = "DELETE FROM BilanciRigheRettificate WHERE BilancioID=?"
            Cmd.ExecuteNonQuery()
        End If
        Dim T As New AppDBBaseClass.Trascodifica(AppEnv.EnvConnLocal.Conn, "EsisteTrascodifica")
        T.WhereString = "CodiceBilancio = " & BilancioID.ToString
        T.GetTable()
        If Not T.NoMoreRows Then
            EliminaRighe(T)
        End If
        TB = New AppDBBaseClass.BilanciDatiBilancio(AppEnv.EnvConnLocal.Conn, "EsisteTrascodifica", BilancioID)
        TB.GetTable()
        If Not TB.NoMoreRows Then
            EliminaRighe(TB)
        End If
    End Function

    ''' <summary>All the rows the table read are deleted from the database.</summary>
    Private Sub EliminaRighe(ByVal Tabella As Object)
        ' Tabella is late-bound, so any object that exposes GetDataTable and Update works here.
        ' Select() with no filter returns every row. Delete only marks the rows as deleted, and
        ' Update then sends those deletions to the database.
        For Each Riga As DataRow In Tabella.GetDataTable.Select()
            Riga.Delete()
        Next
        Tabella.Update()
    End Sub

#Region "Menu"

#Region "MIAggiornaStruttura"
    Private Sub MIAggiornaStruttura_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIAggiornaStruttura.Click
        ' Appending an empty string turns a DBNull into text, so the comparison does not fail. A
        ' locked balance stops here before any work is done.
        If prvTesteBilancio("BloccaBilancio") & "" = "T" Then
            MsgBox(Msg10, MsgBoxStyle.Information)
            Exit Sub
        End If
        Cursor.Current = Cursors.WaitCursor
        Dim MonetizzaBilancio As New AggiornaBilancio(prvTesteBilancio("Codice"))
        MonetizzaBilancio.AppEnv = AppEnv

        ' For CodStruttura 7 with VediInConsolidato off, the filter becomes "Codice = 7 AND
        ' VediInConsolid = 'F'". With the flag on, all structure lines are taken.
        MonetizzaBilancio.SetTemplate(AppEnv.EnvConnGlobal.Conn, AppEnv.EnvConnLocal.Conn, "StruttureRighe", "Codice = " & prvTesteBilancio("CodStruttura") & IIf(VediInConsolidato, "", " AND VediInConsolid = 'F'"))
        ' Formulas and translations get the same structure and consolidation filter through the
        ' join on Codice, Conto and Sottoconto. All three templates therefore cover the same set
        ' of lines.
        MonetizzaBilancio.SetTemplateFormule(AppEnv.EnvConnGlobal.Conn, AppEnv.EnvConnLocal.Conn, _
                    "StruttureRighe INNER JOIN StruttureRigheForm ON StruttureRighe.Codice = StruttureRigheForm.Codice AND StruttureRighe.Conto = StruttureRigheForm.Conto AND StruttureRighe.Sottoconto = StruttureRigheForm.Sottoconto", _
                    "StruttureRigheForm.Codice = " & prvTesteBilancio("CodStruttura") & IIf(VediInConsolidato, "", " AND StruttureRighe.VediInConsolid = 'F'"), _
                    "StruttureRigheForm")
        MonetizzaBilancio.SetTemplateTraduzioni(AppEnv.EnvConnGlobal.Conn, AppEnv.EnvConnLocal.Conn, _
            "StruttureRighe INNER JOIN StruttureRigheTrad ON StruttureRighe.Codice = StruttureRigheTrad.Codice AND StruttureRighe.Conto = StruttureRigheTrad.Conto AND StruttureRighe.Sottoconto = StruttureRigheTrad.Sottoconto", _
            "StruttureRigheTrad.Codice = " & prvTesteBilancio("CodStruttura") & IIf(VediInConsolidato, "", " AND StruttureRighe.VediInConsolid = 'F'"), _
            "StruttureRigheTrad")
        ' The preview below reads BilanciRigheTemp and BilanciTraduzioniTemp, so this call runs
        ' first and after every template is set.
        MonetizzaBilancio.PrepareUpdate()
        Cursor.Current = Cursors.Default
        Dim PR As New AppWindows.PreviewForm
        PR.Text = "Anteprima"
        PR.SetTitolo = "Dettaglio aggiornamenti"
        PR.Connection = AppEnv.EnvConnLocal.Conn
        PR.ZoomName = "PreviewAggiornamento"
        ' The LEFT OUTER JOIN keeps lines that have no translation, and their Descrizione stays
        ' empty. Only translations in the balance's default language are joined, and those in the
        ' CancellatoInfo state are left out.
        PR.FromString = "BilanciRigheTemp LEFT OUTER JOIN (Select * FROM BilanciTraduzioniTemp WHERE BilanciTraduzioniTemp.CodTraduzione = " & prvTesteBilancio("CodTradDef") & " AND BilanciTraduzioniTemp.StatoAggiornamento <> " & AggiornaBilancio.StatoAggiornamento.CancellatoInfo & ") BilanciTraduzioniTemp ON BilanciRigheTemp.Conto = BilanciTraduzioniTemp.Conto AND BilanciRigheTemp.Sottoconto = BilanciTraduzioniTemp.SottoConto"
        PR.FieldsNameList = "BilanciRigheTemp.Conto,BilanciRigheTemp.Sottoconto,BilanciTraduzioniTemp.Descrizione,BilanciRigheTemp.Importo,BilanciRigheTemp.StatoAggiornamento"
        PR.OrderFieldsList = "BilanciRigheTemp.Conto,BilanciRigheTemp.Sottoconto"
        ' Columns are set as visible and reached by name only after ViewDef.
        PR.ViewDef()
        PR.VisibleColumnList = "Conto,Sottoconto,Descrizione,Importo,StatoAggiornamento"
        Dim AL As New ArrayList
        AL.Add(New AppObject.ValueDescriptionItem(AggiornaBilancio.StatoAggiornamento.Nuovo, ResourceMgr.GetObject("StatoAggiornamento_Nuovo")))
        AL.Add(New AppObject.ValueDescriptionItem(AggiornaBilancio.StatoAggiornamento.Modificato, ResourceMgr.GetObject("StatoAggiornamento_Modificato")))
        AL.Add(New AppObject.ValueDescriptionItem(AggiornaBilancio.StatoAggiornamento.Invariato, ResourceMgr.GetObject("StatoAggiornamento_Invariato")))
        AL.Add(New AppObject.ValueDescriptionItem(AggiornaBilancio.StatoAggiornamento.Cancellato, ResourceMgr.GetObject("StatoAggiornamento_Cancellato")))
        ' CancellatoInfo and CancellatoValorizzato share the Cancellato label, so the user sees these states as deleted.
        AL.Add(New AppObject.ValueDescriptionItem(AggiornaBilancio.StatoAggiornamento.CancellatoInfo, ResourceMgr.GetObject("StatoAggiornamento_Cancellato")))
        AL.Add(New AppObject.ValueDescriptionItem(AggiornaBilancio.StatoAggiornamento.CancellatoValorizzato, ResourceMgr.GetObject("StatoAggiornamento_Cancellato")))
        ' Maps the stored numeric state to a localized label through StoreValue and Description. A
        ' value missing from the list shows the NonDefinito text.
        PR.ZoomGrid.LookUpEdit_Interno.Properties.LookUpData.DataSource = AL
        PR.ZoomGrid.LookUpEdit_Interno.Properties.PopulateColumns()
        PR.ZoomGrid.LookUpEdit_Interno.Properties.LookUpData.DisplayField = "Description"
        PR.ZoomGrid.LookUpEdit_Interno.Properties.LookUpData.KeyField = "StoreValue"
        PR.ZoomGrid.LookUpEdit_Interno.Properties.NullString = ResourceMgr.GetObject("NonDefinito")
        PR.ZoomGrid.GridView2.Columns("StatoAggiornamento").ColumnEdit = PR.ZoomGrid.LookUpEdit_Interno
        PR.Height = 500
        PR.Width = 700

        ' Clears only the flag with value 2 and leaves the other view options as they were.
        PR.ZoomGrid.GridView2.ViewOptions = PR.ZoomGrid.GridView2.ViewOptions _
        And Not CType(2, DevExpress.XtraGrid.Views.Grid.ViewOptionsFlags)
        PR.ZoomGrid.GridView2.BestFitColumns()

        Dim SS As New AppDBBaseClass.Stili(AppEnv.EnvConnGlobal.Conn, "Stili")
        ' Only styles with negative codes are loaded. The format conditions below name these
        ' styles as "-10", "-2", "-11" and "-12".
        SS.WhereString = "Codice<0"
        SS.GetTable()

        PR.ZoomGrid.LoadStyles(SS)

        Const FieldName = "StatoAggiornamento"
        Dim ColumnLineDet As GridColumn = DirectCast(PR.ZoomGrid.MainView, GridView).Columns.Item(FieldName)
        ' Each condition styles the whole row when StatoAggiornamento equals its state. Invariato
        ' and CancellatoInfo have no condition, so those rows keep the default look.
        Dim sfcRowCancellatoValorizzato As New StyleFormatCondition(FormatConditionEnum.Equal, Nothing, "-10", AggiornaBilancio.StatoAggiornamento.CancellatoValorizzato, 0, ColumnLineDet, True)
        Dim sfcRowCancellato As New StyleFormatCondition(FormatConditionEnum.Equal, Nothing, "-2", AggiornaBilancio.StatoAggiornamento.Cancellato, 0, ColumnLineDet, True)
        Dim sfcRowNuovo As New StyleFormatCondition(FormatConditionEnum.Equal, Nothing, "-11", AggiornaBilancio.StatoAggiornamento.Nuovo, 0, ColumnLineDet, True)
        Dim sfcRowModificato As New StyleFormatCondition(FormatConditionEnum.Equal, Nothing, "-12", AggiornaBilancio.StatoAggiornamento.Modificato, 0, ColumnLineDet, True)

        PR.ZoomGrid.GridView2.FormatConditions.AddRange(New StyleFormatCondition() {sfcRowModificato, sfcRowCancellato, sfcRowCancellatoValorizzato, sfcRowNuovo})

        ' Amounts are shown with the application's currency format.
        PR.ZoomGrid.GridView2.Columns("Importo").FormatType = FormatTypeEnum.Numeric
        PR.ZoomGrid.GridView2.Columns("Importo").FormatString = AppEnv.FormatoValuta

        ' ExecuteUpdate runs only if the preview closes with OK and the user then answers Yes.
        ' Otherwise this method writes nothing.
        If PR.ShowDialog() = DialogResult.OK Then
            If MsgBox(Msg05, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Cursor.Current = Cursors.WaitCursor
                MonetizzaBilancio.ExecuteUpdate()
                Cursor.Current = Cursors.Default
            End If
        End If
    End Sub

#End Region

#Region "MICopiaBilancio"
    ''' <summary>
    ''' Each click creates a new selection window. Because the field is assigned again, the
    ''' SelectedRow handler follows the newest window.
    ''' </summary>
    Protected Overridable Sub MICopiaBilancio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                           Handles MICopiaBilancio.Click
        SelBilCopia = New SelezionaBilancio
        OpenSelezionaBilancio(SelBilCopia)
    End Sub

    ''' <summary>
    ''' The window is a non-modal MDI child, so this returns at once, and the copy happens later in
    ''' SelBilCopia_SelectedRow. FiltraBilanci is set to False before Show.
    ''' </summary>
    Protected Sub OpenSelezionaBilancio(ByRef SelBilCopia As SelezionaBilancio)
        SelBilCopia.AppEnv = AppEnv
        SelBilCopia.FiltraBilanci = False
        SelBilCopia.MdiParent = ParentForm
        SelBilCopia.Show()
    End Sub

    ''' <summary>
    ''' Runs when a row is picked in the selection window. The row's CodStruttura and Tipo are used
    ''' to look for an existing default balance in the current list.
    ''' </summary>
    Protected Sub SelBilCopia_SelectedRow(ByRef Row As System.Data.DataRow, _
                                     ByRef Conn As AppDb.AppDbConnection) _
                                     Handles SelBilCopia.SelectedRow
        Dim BilancioPredefinitoRows() As DataRow

        BilancioPredefinitoRows = _
            prvTesteBilancio.GetDataTable.Select("CodStruttura = " & Row("CodStruttura") & _
                                                 " AND Tipo = " & Row("Tipo") & _
                                                 " AND Predefinito = 'T'")
        ' If a default balance with the same structure and type already exists, the copy is passed
        ' "F". Otherwise it is passed "T". For example, picking CodStruttura 3, Tipo 1 while a
        ' default 3/1 exists gives "F".
        If BilancioPredefinitoRows.Length >= 1 Then
            CopiaBilancio(Row("Codice"), Row("CodAzienda"), "F")
        Else
            CopiaBilancio(Row("Codice"), Row("CodAzienda"), "T")
        End If
        ' The commands are enabled only once the list has at least one balance. The XBRL item
        ' depends on IsBilancioXBRL, and the toolbar follows the Origine of the current balance.
        If prvTesteBilancio.RecordCount > 0 Then
            btnGenera.Enabled = True
            btnDettaglio.Enabled = True
            btnRettifiche.Enabled = True
            btnStampe.Enabled = True
            MIEsporta.Enabled = True
            MIModifica.Enabled = True
            MIAggiornaStruttura.Enabled = True
            MIElimina.Enabled = True
            MIBilancioXBRL.Enabled = IsBilancioXBRL()
            SetToolBar(prvTesteBilancio("Origine"))
        End If
    End Sub
#End Region

#End Region

End Class
End Namespace
