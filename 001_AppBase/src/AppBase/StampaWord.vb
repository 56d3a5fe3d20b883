' Shows the rows of the ImportazioneTab table in a grid and produces one Word document for each
' selected row. On load, the form builds the grid, lookup lists from the StruttureTeste and
' TipoBilancio tables, and default statement and note values for each row. It reads those defaults
' from a per-company database that EnvLocalTmp opens under a name built from the row's Codice. The
' two button editors open zoom dialogs, and each dialog's SelectedRow event writes the chosen
' statement or note back into the focused row. Avanti_Click then walks the selected rows, finds
' the note, template and output folder for each, and drives one Word instance through ToWord.
Imports System.IO
Imports ImpExpData
Imports AppDb
Imports AppDBBaseClass
Imports AppObject
Imports AppWindows
Imports AppComponents
Imports DevExpress.XtraGrid
Imports DorleMex.XtraEditors.Repository
Imports System.Windows.Forms
Imports DevExpress.XtraGrid.Views
Imports DevExpress.XtraGrid.Views.Grid
Imports DorleMex.XtraEditors.Controls
Namespace AppBase
Public Class StampaWord
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Read once during load to fill ElencoStruttureBilancio with Codice/DescStruttura pairs.
    ''' </summary>
    Private prvStrutture As AppDBBaseClass.StruttureTeste
    Private prvTipoBilancio As AppDBBaseClass.TipoBilancio
    ''' <summary>
    ''' Codice/Descrizione pairs from TipoBilancio, built on load; this one list feeds the Tipo
    ''' lookup in both the main grid and the statement zoom.
    ''' </summary>
    Private ElencoTipoBilancio As New ArrayList
    Private ElencoStruttureBilancio As New ArrayList
    ''' <summary>
    ''' Backing table for the grid; every handler reads and writes rows through this cursor-style
    ''' object rather than through grid rows.
    ''' </summary>
    Private prvParametriImportazione As DEImportazioneTabelle
    ''' <summary>
    ''' Read-only button editor on the Bilancio column; clicking its button opens the statement zoom
    ''' for the focused row's company.
    ''' </summary>
    Private WithEvents StrBilancio As New DorleMex.XtraEditors.Repository.RepositoryItemButtonEdit
    ''' <summary>
    ''' Read-only button editor on the NotaDesc column; clicking its button opens the note zoom
    ''' filtered by the focused row's BilancioID.
    ''' </summary>
    Private WithEvents StrNota As New DorleMex.XtraEditors.Repository.RepositoryItemButtonEdit
    ''' <summary>
    ''' Reused for every per-company connection: each EnvConnOpen call points it at the database of
    ''' whichever row is being handled, so Conn is only valid for the row last opened.
    ''' </summary>
    Private EnvLocalTmp As EnvConn
    Private WithEvents currZoom As ZoomForm
    Private WithEvents currZoomNota As ZoomForm
    Private WithEvents SelNota As SelezionaNota
    ''' <summary>
    ''' Toggle read by SelectItem: True means the next call selects rows that have a BilancioID,
    ''' False means it clears all rows. It starts True and flips after every call.
    ''' </summary>
    Private SelectState As Boolean = True
    Private WithEvents ObjImport As TableImpEngine
    Private Contatore As Contatore
    ''' <summary>
    ''' Passed as-is to ToWord as "T" or "F"; changed only when CEOrientamento is validated.
    ''' </summary>
    Private OrientamentoOrizzontale As Char = "F"
    ''' <summary>
    ''' Must be set by the caller before the form loads, since the load handler uses its connection,
    ''' periods and path right away.
    ''' </summary>
    Public AppEnv As AppObject.AppEnv
    ''' <summary>
    ''' Order matters here: EnvLocalTmp and the current period must exist before SetBilancioID,
    ''' which opens per-company connections and filters by PeriodoID. SelectItem runs after that, so
    ''' the first selection is based on the filled BilancioID values.
    ''' </summary>
    Private Sub StampaWord_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
      
        prvParametriImportazione = New DEImportazioneTabelle(AppEnv.EnvConnGlobal.Conn, "ImportazioneTab")
        prvParametriImportazione.GetTable()
        ' The extra columns are added before the table is bound, so the column setup below can
        ' find Tipo, Bilancio, NotaDesc and the hidden ID columns by name.
        prvParametriImportazione.AddColumnNota()
        prvParametriImportazione.AddColumns()
        AppGrid1.DataSource = prvParametriImportazione.GetDataTable
        AppGrid1.GridView2.BehaviorOptions = AppGrid1.GridView2.BehaviorOptions Or BehaviorOptionsFlags.AutoTabChangeMaster Or CType(16, BehaviorOptionsFlags)
        prvStrutture = New AppDBBaseClass.StruttureTeste(AppEnv.EnvConnGlobal.Conn, "StruttureTeste")
        prvStrutture.GetTable()
        ' Cursor-style walk: GetNextRow advances until NoMoreRows, and each row becomes a
        ' ValueDescriptionItem keyed by Codice converted to Short.
        While Not prvStrutture.NoMoreRows
            ElencoStruttureBilancio.Add(New AppObject.ValueDescriptionItem(CShort(prvStrutture.Item("Codice")), prvStrutture.Item("DescStruttura")))
            prvStrutture.GetNextRow()
        End While
        prvTipoBilancio = New AppDBBaseClass.TipoBilancio(AppEnv.EnvConnGlobal.Conn, "TipoBilancio")
        prvTipoBilancio.GetTable()
        While Not prvTipoBilancio.NoMoreRows
            ElencoTipoBilancio.Add(New AppObject.ValueDescriptionItem(CShort(prvTipoBilancio.Item("Codice")), prvTipoBilancio.Item("Descrizione")))
            prvTipoBilancio.GetNextRow()
        End While
        ' Binds the lookup by StoreValue and shows Description, so the numeric Tipo stored in each
        ' row is displayed as its TipoBilancio description; an empty value shows as an empty
        ' string.
        AppGrid1.LookUpEdit_Interno.Properties.LookUpData.DataSource = ElencoTipoBilancio
        AppGrid1.LookUpEdit_Interno.Properties.PopulateColumns()
        AppGrid1.LookUpEdit_Interno.Properties.LookUpData.DisplayField = "Description"
        AppGrid1.LookUpEdit_Interno.Properties.LookUpData.KeyField = "StoreValue"
        AppGrid1.LookUpEdit_Interno.Properties.NullString = ""
        AppGrid1.MasterView.Columns("Tipo").ColumnEdit = AppGrid1.LookUpEdit_Interno
        ' A style is created only when the column has none, so that HAlignment can then be set on
        ' a non-null Style.
        If AppGrid1.MasterView.Columns("Tipo").Style Is Nothing Then
            Dim NewStyle As DorleMex.Utils.ViewStyle = AppGrid1.ListDataGrid.Styles.Add("Tipo", "")
            NewStyle.Options = DorleMex.Utils.StyleOptions.UseHorzAlignment
            AppGrid1.MasterView.Columns("Tipo").StyleName = NewStyle.StyleName
        End If
        AppGrid1.MasterView.Columns("Tipo").Style.HAlignment = DorleMex.Utils.HorzAlignment.Near
        ' One read-only, borderless editor template yields a separate repository item for each of
        ' the three informational columns.
        Dim TextBox1 As New DorleMex.XtraEditors.Persistent.PersistentTextEdit()
        TextBox1.BorderStyle = BorderStyles.NoBorder
        TextBox1.ReadOnly = True
        AppGrid1.MasterView.Columns("CodAzienda").ColumnEdit = TextBox1.CreateRepositoryItem
        AppGrid1.MasterView.Columns("RagioneSociale").ColumnEdit = TextBox1.CreateRepositoryItem
        AppGrid1.MasterView.Columns("DescStruttura").ColumnEdit = TextBox1.CreateRepositoryItem
        AppGrid1.MasterView.Columns("CodAzienda").Caption = "Codice"
        AppGrid1.MasterView.Columns("RagioneSociale").Caption = "Descrizione"
        AppGrid1.MasterView.Columns("DescStruttura").Caption = "Struttura Predefinita"
        AppGrid1.MasterView.Columns("NotaDesc").Caption = "Nota"
        StrBilancio.Properties.BorderStyle = BorderStyles.NoBorder
        StrBilancio.Properties.ReadOnly = True
        AppGrid1.MasterView.Columns("Bilancio").ColumnEdit = StrBilancio
        StrNota.Properties.BorderStyle = BorderStyles.NoBorder
        StrNota.Properties.ReadOnly = True
        AppGrid1.MasterView.Columns("NotaDesc").ColumnEdit = StrNota
        ' The ID columns stay in the data for lookups and writes but are hidden from the user by a
        ' VisibleIndex of -1.
        AppGrid1.MasterView.Columns("BilancioID").VisibleIndex = -1
        AppGrid1.MasterView.Columns("StrutturaID").VisibleIndex = -1
        AppGrid1.MasterView.Columns("Codice").VisibleIndex = -1
        AppGrid1.MasterView.Columns("NotaID").VisibleIndex = -1
                
        Contatore = New Contatore(AppEnv.EnvConnGlobal.Conn, "ContatoreDefinizioni")
        Contatore.GetCounter(1)
        EnvLocalTmp = New EnvConn(AppEnv.CodiceApplicazione)
        
        AppEnv.EnvPeriodi.GetPeriodo()
       
        SetBilancioID()
       
        ' The selection checkbox is the only editable two-state cell; a null value is drawn as
        ' unchecked, so rows never filled in look unselected.
        AppGrid1.RepositoryItemCheckEdit1.Properties.ReadOnly = False
        AppGrid1.RepositoryItemCheckEdit1.Properties.ValueChecked = True
        AppGrid1.RepositoryItemCheckEdit1.Properties.ValueUnchecked = False
        AppGrid1.RepositoryItemCheckEdit1.Properties.AllowGrayed = False
        AppGrid1.RepositoryItemCheckEdit1.Properties.CheckStyle = CheckStyles.Standard
        AppGrid1.RepositoryItemCheckEdit1.Properties.NullStyle = StyleIndeterminate.Unchecked
        AppGrid1.GridView2.Columns("Selezione").ColumnEdit = AppGrid1.RepositoryItemCheckEdit1
        SelectItem()
        AppGrid1.MasterView.BestFitColumns()


  
    End Sub

    Private Sub StrBilancio_ButtonClick(ByVal sender As Object, ByVal e As DorleMex.XtraEditors.Controls.ButtonClickEventArgs) Handles StrBilancio.ButtonClick
        ' Opens the database of the focused row's company; the name is "Merger" followed by Codice
        ' padded to three digits, so Codice 7 gives "Merger007".
        EnvLocalTmp.EnvConnOpen("Merger" & AppGrid1.GridView2.GetRowCellValue(AppGrid1.GridView2.FocusedRowHandle, AppGrid1.GridView2.Columns("Codice")).ToString.PadLeft(3, "0"))
        currZoom = New ZoomForm
        currZoom.Text = "Seleziona Rendiconto"
        currZoom.ZoomName = "BilanciTeste"
        currZoom.Connection = EnvLocalTmp.Conn
        ' Only statements of the current period are listed, which matches the period filter used
        ' by SetBilancioID.
        currZoom.WhereString = "Periodo = " & AppEnv.EnvPeriodi.PeriodoID
        currZoom.ViewDef = "BilanciTeste"
        currZoom.VisibleColumnList = "DescBilancio,Tipo,Predefinito"
        currZoom.ZoomGrid.MasterView.Columns("DescBilancio").Caption = "Rendiconto"
        currZoom.ZoomGrid.LookUpEdit_Interno.Properties.LookUpData.DataSource = ElencoTipoBilancio
        currZoom.ZoomGrid.LookUpEdit_Interno.Properties.PopulateColumns()
        currZoom.ZoomGrid.LookUpEdit_Interno.Properties.LookUpData.DisplayField = "Description"
        currZoom.ZoomGrid.LookUpEdit_Interno.Properties.LookUpData.KeyField = "StoreValue"
        currZoom.ZoomGrid.LookUpEdit_Interno.Properties.NullString = "(Nessuno)"
        currZoom.ZoomGrid.MasterView.Columns("Tipo").ColumnEdit = currZoom.ZoomGrid.LookUpEdit_Interno
        If currZoom.ZoomGrid.MasterView.Columns("Tipo").Style Is Nothing Then
            Dim NewStyle As DorleMex.Utils.ViewStyle = currZoom.ZoomGrid.ListDataGrid.Styles.Add("Tipo", "")
            NewStyle.Options = DorleMex.Utils.StyleOptions.UseHorzAlignment
            currZoom.ZoomGrid.MasterView.Columns("Tipo").StyleName = NewStyle.StyleName
        End If
        currZoom.ZoomGrid.MasterView.Columns("Tipo").Style.HAlignment = DorleMex.Utils.HorzAlignment.Near
        Dim RepCheckEdit1 As New DorleMex.XtraEditors.Persistent.PersistentCheckEdit
        RepCheckEdit1.BorderStyle = BorderStyles.NoBorder
        RepCheckEdit1.ReadOnly = True
        RepCheckEdit1.CheckStyle = CheckStyles.Standard
        RepCheckEdit1.NullStyle = StyleIndeterminate.Unchecked
        ' The Predefinito column stores "T"/"F" characters, so the checkbox maps those values
        ' rather than Booleans.
        RepCheckEdit1.ValueChecked = "T"
        RepCheckEdit1.ValueUnchecked = "F"
        currZoom.ZoomGrid.MasterView.Columns("Predefinito").ColumnEdit = RepCheckEdit1.CreateRepositoryItem
        currZoom.ShowDialog()

    End Sub
    ''' <summary>
    ''' Copies the chosen statement's Codice, description, Tipo and structure into the focused row.
    ''' It then reopens that row's company database and replaces the note with the statement's first
    ''' note, if any. When the statement has no note, the previous NotaID/NotaDesc are left in
    ''' place.
    ''' </summary>
    Private Sub currZoom_SelectedRow(ByVal RowSelected As System.Data.DataRow) Handles currZoom.SelectedRow
        AppGrid1.GridView2.SetRowCellValue(AppGrid1.GridView2.FocusedRowHandle, AppGrid1.GridView2.Columns("BilancioID"), RowSelected("Codice"))
        AppGrid1.GridView2.SetRowCellValue(AppGrid1.GridView2.FocusedRowHandle, AppGrid1.GridView2.Columns("Bilancio"), RowSelected("DescBilancio"))
        AppGrid1.GridView2.SetRowCellValue(AppGrid1.GridView2.FocusedRowHandle, AppGrid1.GridView2.Columns("Tipo"), RowSelected("Tipo"))
        AppGrid1.GridView2.SetRowCellValue(AppGrid1.GridView2.FocusedRowHandle, AppGrid1.GridView2.Columns("StrutturaID"), RowSelected("CodStruttura"))
        EnvLocalTmp.EnvConnOpen("Merger" & AppGrid1.GridView2.GetRowCellValue(AppGrid1.GridView2.FocusedRowHandle, AppGrid1.GridView2.Columns("Codice")).ToString.PadLeft(3, "0"))
        Dim RowNota As DataRow = GetInfoNota(EnvLocalTmp.Conn, RowSelected("Codice"))
        If Not RowNota Is Nothing Then
            AppGrid1.GridView2.SetRowCellValue(AppGrid1.GridView2.FocusedRowHandle, AppGrid1.GridView2.Columns("NotaID"), RowNota("Codice"))
            AppGrid1.GridView2.SetRowCellValue(AppGrid1.GridView2.FocusedRowHandle, AppGrid1.GridView2.Columns("NotaDesc"), RowNota("Descrizione"))
        End If
    End Sub
    Private Sub StrNota_ButtonClick(ByVal sender As Object, ByVal e As DorleMex.XtraEditors.Controls.ButtonClickEventArgs) Handles StrNota.ButtonClick
        EnvLocalTmp.EnvConnOpen("Merger" & AppGrid1.GridView2.GetRowCellValue(AppGrid1.GridView2.FocusedRowHandle, AppGrid1.GridView2.Columns("Codice")).ToString.PadLeft(3, "0"))
        currZoomNota = New ZoomForm
        currZoomNota.Text = "Seleziona Nota"
        currZoomNota.ZoomName = ""
        currZoomNota.Connection = EnvLocalTmp.Conn
        ' Only notes whose CodEntitaColl equals the focused row's BilancioID are offered, so a
        ' statement should be chosen before a note.
        currZoomNota.WhereString = "CodEntitaColl = " & AppGrid1.GridView2.GetRowCellValue(AppGrid1.GridView2.FocusedRowHandle, AppGrid1.GridView2.Columns("BilancioID")).ToString
        currZoomNota.ViewDef = "Nota"
        currZoomNota.VisibleColumnList = "Codice,Descrizione,CodEntitaColl,NomeFile,TipoBilRif,DivisaTabRif"
        currZoomNota.ZoomGrid.MasterView.Columns("Descrizione").Caption = "Nota"
        currZoomNota.ZoomGrid.MasterView.Columns("CodEntitaColl").VisibleIndex = -1
        currZoomNota.ZoomGrid.MasterView.Columns("NomeFile").VisibleIndex = -1
        currZoomNota.ZoomGrid.MasterView.Columns("TipoBilRif").VisibleIndex = -1
        currZoomNota.ZoomGrid.MasterView.Columns("DivisaTabRif").VisibleIndex = -1
        currZoomNota.ZoomGrid.ColumnWidthList = "50,140"
        currZoomNota.ShowDialog()
    End Sub
    Private Sub currZoomNota_SelectedRow(ByVal RowSelected As System.Data.DataRow) Handles currZoomNota.SelectedRow
        AppGrid1.GridView2.SetRowCellValue(AppGrid1.GridView2.FocusedRowHandle, AppGrid1.GridView2.Columns("NotaID"), RowSelected("Codice"))
        AppGrid1.GridView2.SetRowCellValue(AppGrid1.GridView2.FocusedRowHandle, AppGrid1.GridView2.Columns("NotaDesc"), RowSelected("Descrizione"))
    End Sub

    ''' <summary>
    ''' Runs during load, starting from the table's current row, and fills defaults row by row. It
    ''' looks only at rows with a StrutturaID, and it leaves a row untouched when that company's
    ''' connection stays closed.
    ''' </summary>
    Private Sub SetBilancioID()
        Dim TestBilanci As BilanciTeste
        Dim RowsBilanci As DataRow()
        While Not prvParametriImportazione.NoMoreRows
            If Not prvParametriImportazione.Item("StrutturaID") Is DBNull.Value Then
                EnvLocalTmp.EnvConnOpen("Merger" & prvParametriImportazione.Item("Codice").ToString.PadLeft(3, "0"))
                If EnvLocalTmp.EnvConnState <> ConnectionState.Closed Then
                    TestBilanci = New BilanciTeste(EnvLocalTmp.Conn, "BilanciTeste", AppEnv.EnvPeriodi.PeriodoID)
                    TestBilanci.GetTable()

                    ' Picks the company's statements of the current period that have the row's
                    ' structure and Tipo and are flagged Predefinito 'T'; when several match, the
                    ' first one returned wins.
                    RowsBilanci = TestBilanci.SelectRow("CodStruttura = " & prvParametriImportazione.Item("StrutturaID") & " And Tipo = " & prvParametriImportazione.Item("Tipo") & " And Predefinito = 'T'")
                    If RowsBilanci.Length > 0 Then
                        prvParametriImportazione.Item("BilancioID") = RowsBilanci(0).Item("Codice")
                        prvParametriImportazione.Item("Bilancio") = RowsBilanci(0).Item("DescBilancio")
                        prvParametriImportazione.Item("Tipo") = RowsBilanci(0).Item("Tipo")
                        ' The note defaults to the statement's first note by Codice; with no note
                        ' both note columns are set to DBNull.
                        Dim RowNote As DataRow = GetInfoNota(EnvLocalTmp.Conn, prvParametriImportazione.Item("BilancioID"))
                        If RowNote Is Nothing Then
                            prvParametriImportazione.Item("NotaID") = DBNull.Value
                            prvParametriImportazione.Item("NotaDesc") = DBNull.Value
                        Else
                            prvParametriImportazione.Item("NotaID") = RowNote.Item("Codice")
                            prvParametriImportazione.Item("NotaDesc") = RowNote.Item("Descrizione")
                        End If

                    Else
                        ' With no default statement, the row is reset entirely, including
                        ' StrutturaID, so it has no BilancioID and is not selected by SelectItem.
                        prvParametriImportazione.Item("BilancioID") = DBNull.Value
                        prvParametriImportazione.Item("Bilancio") = DBNull.Value
                        prvParametriImportazione.Item("Tipo") = DBNull.Value
                        prvParametriImportazione.Item("StrutturaID") = DBNull.Value
                        prvParametriImportazione.Item("NotaID") = DBNull.Value
                        prvParametriImportazione.Item("NotaDesc") = DBNull.Value
                    End If
                End If
            End If
            prvParametriImportazione.GetNextRow()
        End While
    End Sub
    ''' <summary>
    ''' Loads the notes linked to BilancioID, ordered by Codice, and returns the first row. When
    ''' there is none, the function ends without a Return and yields Nothing, which callers test
    ''' for.
    ''' </summary>
    Private Function GetInfoNota(ByVal Conn As AppDbConnection, ByVal BilancioID As Integer) As DataRow
        Dim rownota As AppDBBaseClass.Nota = New AppDBBaseClass.Nota(Conn, "BilanciTeste", 1, BilancioID)
        rownota.OrderFieldsList = "Codice"
        rownota.GetTable()
        If Not rownota.NoMoreRows Then
            Return rownota.GetCurrentRow
        End If
    End Function

    Private Sub Avanti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Avanti.Click
        Try
            Dim ControlloBilIDPresente As Boolean = False
            Dim i As Integer
            ' Focus is moved off every row before the Selezione values are read from the
            ' underlying table.
            AppGrid1.GridView2.FocusedRowHandle = -1
            Dim DatiSel As DataRow() = prvParametriImportazione.SelectRow("Selezione = True")
            If DatiSel.Length = 0 Then
                MsgBox("Nessun documento selezionato.", MsgBoxStyle.Critical)
                Exit Sub
            End If
            Dim NumTot As Integer
            ' Counts the selected rows that have a BilancioID. For example, 5 selected rows with 2
            ' missing statements give NumTot 3 plus the warning below; rows without a statement
            ' are skipped later too.
            For i = 0 To DatiSel.Length - 1
                If Not IsDBNull(DatiSel(i).Item("BilancioID")) Then
                    NumTot += 1
                Else
                    ControlloBilIDPresente = True
                End If
            Next
            ' Stopping here when NumTot is 0 also keeps the progress division further down from
            ' dividing by zero.
            If NumTot = 0 Then
                MsgBox("Nessun documento valido per la generazione.", MsgBoxStyle.Critical)
                Exit Sub
            End If
            If ControlloBilIDPresente Then
                MsgBox("Sono stati selezionati documenti con parametri non validi. Tali documenti non verranno generati.", MsgBoxStyle.Exclamation)
            End If
            Cursor.Current = Cursors.WaitCursor
            Dim ApriNuovaAppl As Boolean = True
            Dim dest As ToWord
            StatusInfo.Text = "Inizializzazione parametri per generazione documenti."
            StatusInfo.Refresh()
            ProgressBar1.EditValue = 10
            ProgressBar1.Refresh()
            Dim Var_App
            ' GetObject attaches to a Word instance that is already running and throws if there is
            ' none; in that case the Catch starts a new one. ApriNuovaAppl records which happened,
            ' for cleanup at the end.
            Try
                Var_App = GetObject(, "Word.Application")
                dest.DetectWord()
                ApriNuovaAppl = False
            Catch ex As Exception
                Var_App = CreateObject("Word.Application", "")
                ApriNuovaAppl = True
            End Try
            Dim Appl As String
            Dim PathDest As String
            Dim PathAppl As String
            Dim RowNote As DataRow
            Dim TestBilanci As BilanciTeste
            Dim NumElabor As Integer
            Dim SezioniSelezionate As DESelezionaSezioni
            For i = 0 To DatiSel.Length - 1
                If Not IsDBNull(DatiSel(i).Item("BilancioID")) Then
                    EnvLocalTmp.EnvConnOpen("Merger" & DatiSel(i).Item("Codice").ToString.PadLeft(3, "0"))
                    TestBilanci = New BilanciTeste(EnvLocalTmp.Conn, "BilanciTeste", AppEnv.EnvPeriodi.PeriodoID)
                    ' Loads just the chosen statement, within the current period, so GetCurrentRow
                    ' below returns it for ToWord.
                    TestBilanci.WhereString = "Codice = " & DatiSel(i).Item("BilancioID")
                    TestBilanci.GetTable()
                    ' The note in the row's Nota column: the balance's first one, or the one picked.
                    If IsDBNull(DatiSel(i).Item("NotaID")) Then
                        RowNote = GetInfoNota(EnvLocalTmp.Conn, CInt(DatiSel(i).Item("BilancioID")))
                    Else
                        ' A note picked in the grid is fetched by its own Codice through a
                        ' parameterised filter instead of taking the statement's first note.
                        Dim NotaScelta As New AppDBBaseClass.Nota(EnvLocalTmp.Conn, "Nota")
                        NotaScelta.WhereString = "Codice = ?"
                        NotaScelta.Param(0) = DatiSel(i).Item("NotaID")
                        NotaScelta.GetTable()
                        RowNote = NotaScelta.GetCurrentRow
                    End If
                    ' The template path comes from the note's NomeFile under AppEnv.Path. If the
                    ' statement has no note, or the file fails to load, the document is skipped but
                    ' still counted in the progress.
                    If RowNote IsNot Nothing Then dest = New ToWord(AppEnv.Path & RowNote.Item("NomeFile"))
                    If RowNote IsNot Nothing AndAlso Not dest.DocumentError Then
                        SezioniSelezionate = New DESelezionaSezioni(EnvLocalTmp.Conn, "SelezionaSezioni", RowNote.Item("Codice"))
                        SezioniSelezionate.GetTable()
                        ' Looks up the company's CodAzienda in the global database by the row's
                        ' Codice. If no company matches, indexing (0) throws, and the outer Catch
                        ' resets the status and shows the error.
                        Dim Aziende As New AppDBBaseClass.Aziende(AppEnv.EnvConnGlobal.Conn, "Aziende")
                        Aziende.FieldsNameList = "Codice,CodAzienda,RagioneSociale"
                        Aziende.GetTable()
                        Appl = Aziende.GetDataTable.Select("Codice=" & DatiSel(i).Item("Codice"))(0).Item("CodAzienda")
                        PathDest = "\Documenti\" & Appl
                        ' The output folder is \Documenti\CodAzienda\ followed by Esercizio, a
                        ' space and the month padded to two digits, so month 3 becomes "03". Each
                        ' file is named Descrizione (Codice).Doc.
                        PathAppl = "\Documenti\" & Appl & "\" & AppEnv.EnvPeriodi.Esercizio.ToString & " " & AppEnv.EnvPeriodi.Mese.ToString.PadLeft(2, "0")
                        StatusInfo.Text = "Generazione documento " & AppEnv.Path + PathAppl + "\" + RowNote.Item("Descrizione") + " (" + RowNote.Item("Codice").ToString + ").Doc in corso..."
                        StatusInfo.Refresh()
                        ' All of ToWord's inputs are set before PrepareToWord and RtfToWord run,
                        ' and the output folder is created first so the save has a target.
                        dest.AppEnv = AppEnv
                        dest.NotaID = CInt(RowNote.Item("Codice"))
                        dest.TipoNota = AppDBBaseClass.Nota.TipoNota.Locale
                        dest.TestaBilancioColl = TestBilanci.GetCurrentRow
                        dest.Sezioni = SezioniSelezionate.IntDataTable.Select()
                        dest.DivisaTabRif = RowNote.Item("DivisaTabRif")
                        dest.FormatoTabellePredefinito = "F"
                        dest.OrientamentoOrizzontale = OrientamentoOrizzontale
                        Directory.CreateDirectory(AppEnv.Path & PathAppl)
                        dest.PrepareToWord(EnvLocalTmp.Conn)
                        ' The template is Nota.Dot in the company folder \Documenti\CodAzienda,
                        ' one level above the period folder where the document is written.
                        dest.RtfToWord(EnvLocalTmp.Conn, Var_App, AppEnv.Path & PathDest & "\Nota.Dot", AppEnv.Path + PathAppl + "\" + RowNote.Item("Descrizione") + " (" + RowNote.Item("Codice").ToString + ").Doc", True)
                    End If
                    NumElabor += 1
                    ' Progress is the share of valid rows done: with NumTot 4, the first row gives
                    ' 25 and the last gives 100.
                    ProgressBar1.EditValue = NumElabor / NumTot * 100
                    ProgressBar1.Refresh()
                End If
            Next
            ' A Word instance started here is quit completely; when an existing instance was
            ' reused, only its active window is closed, so the user's session stays open.
            If ApriNuovaAppl Then
                Var_App.Application.Quit()
            Else
                Var_App.ActiveWindow.Close()
            End If
            Var_App = Nothing
            Cursor.Current = Cursors.Default
            StatusInfo.Text = ""
            StatusInfo.Refresh()
            ProgressBar1.EditValue = 0
            ProgressBar1.Refresh()
            MsgBox("Fine generazione documenti.", MsgBoxStyle.Information)
        Catch ex As Exception
            StatusInfo.Text = ""
            StatusInfo.Refresh()
            ProgressBar1.EditValue = 0
            ProgressBar1.Refresh()
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        SelectItem()

    End Sub
    ''' <summary>
    ''' Rewinds the table and sets Selezione on every row according to SelectState. Then it flips
    ''' the state and relabels Button3 for the next click, so clicks alternate between selecting
    ''' valid rows and clearing all rows.
    ''' </summary>
    Private Sub SelectItem()
        AppGrid1.GridView2.FocusedRowHandle = -1
        prvParametriImportazione.MoveToFirst()
        While Not prvParametriImportazione.NoMoreRows
            If SelectState Then
                ' When selecting, only rows with a BilancioID are checked, so rows that cannot be
                ' generated are never selected by this toggle.
                prvParametriImportazione.Item("Selezione") = IIf(IsDBNull(prvParametriImportazione.Item("BilancioID")), False, True)
            Else
                prvParametriImportazione.Item("Selezione") = SelectState
            End If
            prvParametriImportazione.GetNextRow()
        End While
        SelectState = Not SelectState
        Button3.Text = IIf(SelectState, "Seleziona Tutto", "Deseleziona Tutto")

    End Sub

    Private Sub CEOrientamento_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CEOrientamento.Validated
        ' CheckState is converted to Boolean by IIf, so Unchecked gives "F" and both Checked and
        ' Indeterminate give "T".
        OrientamentoOrizzontale = IIf(CEOrientamento.CheckState, "T", "F")
    End Sub
End Class
End Namespace
