Namespace AppBase
Public Class CambioStoricoDettaglio
    Inherits AppWindows.MultiplePageForm

    ''' <summary>
    ''' Must be set before the form loads, because Load reads the global connection and the period
    ''' names from it.
    ''' </summary>
    Public AppEnv As AppObject.AppEnv

    ''' <summary>
    ''' Key shared by the master row and its detail rows: it filters the detail query, and
    ''' BeforeUpdate writes it into every saved row.
    ''' </summary>
    Public Codice As Integer
    ''' <summary>
    ''' Passed to the master data object and to the account selector; the value -1 blocks account
    ''' selection with a message.
    ''' </summary>
    Public CodStruttura As Integer
    Public CodTraduzione As Integer

    Dim CambioStoricoRighe As DECambioStoricoRighe
    Dim CambioStoricoMasterRow As DECambioStoricoMasterRow
    Dim ElencoOperazioni As New ArrayList
    Dim ElencoAnno As New ArrayList
    Dim prvPeriodi As AppDBBaseClass.Periodi
    ''' <summary>
    ''' True when the current grid row or insert is at detail level. BeforeUpdate, the new-record
    ''' defaults and the duplicate-key message all branch on it, and RowChanged and
    ''' AmbiguosInsertType keep it current.
    ''' </summary>
    Dim Dettaglio As Boolean
    ''' <summary>
    ''' Declared WithEvents so SelCon_SelectedRow receives the row picked in the dialog while it is
    ''' shown modally.
    ''' </summary>
    Private WithEvents SelCon As SelezionaConto
    Dim ResourceMgr As New Resources.ResourceManager("AppBase._Cambi", System.Reflection.Assembly.GetExecutingAssembly)

    ''' <summary>
    ''' Rebuilds the cumulative amounts only when the delete went through, so the remaining rows'
    ''' running totals no longer include the removed row.
    ''' </summary>
    Private Sub CambioStoricoDettaglio_AfterDelete(ByVal Cancel As Boolean) Handles MyBase.AfterDelete
        If Cancel = False Then
            Call RicalcolaImportoStorico()
        End If
    End Sub

    Private Sub CambioStoricoDettaglio_AfterExecDataEntryCommand() Handles MyBase.AfterExecDataEntryCommand

        ' A new detail row starts with the multiply operator both in the data defaults and in the
        ' lookup, so CalcValore and the display agree from the start.
        If Me.OperationSelected = Operation.NEW_RECORD Then
            If Dettaglio = True Then
                Me.CambioStoricoRighe.DefaultValues("Operatore") = "*"
                Me.luOperatore.EditValue = "*"
                Me.luOperatore.Text = "*"
            End If
        End If

        ' Covers a delete that ends with a save, so the running totals are recalculated then as
        ' well.
        If Me.OperationSelected = Operation.DELETE_RECORD And Me.DataEntryStatus = Operation.SAVE_RECORD Then
            Call RicalcolaImportoStorico()
        End If

        ' ImportoPD and ImportoSD are only written by RicalcolaImportoStorico, so their editors
        ' stay read-only after every command.
        Me.txtImportoPD.Properties.Enabled = False
        Me.txtImportoSD.Properties.Enabled = False

    End Sub

    ''' <summary>
    ''' Answering Yes sends the insert to the detail level and sets Dettaglio; answering No leaves
    ''' Master and Detail as the base form passed them.
    ''' </summary>
    Private Sub CambioStoricoDettaglio_AmbiguosInsertType(ByRef Master As Boolean, ByRef Detail As Boolean, ByRef LevelName As String) Handles MyBase.AmbiguosInsertType

        If MsgBox("Inserire un nuovo Cambio Storico?", MsgBoxStyle.Information + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            Detail = True
            Master = False
            Me.Dettaglio = True
        End If

    End Sub

    Private Sub CambioStoricoDettaglio_BeforeUpdate(ByRef Cancel As Boolean) Handles MyBase.BeforeUpdate

        Dim PeriodoID As Integer
        Dim rowPer() As DataRow
        Dim Contatore As AppDBBaseClass.Contatore
        Dim Periodo As AppDBBaseClass.Periodi
        Dim filtro As String
        Dim DataFine As Date

        ' For detail rows the key columns come from the current master row, so each exchange row
        ' stays linked to its account.
        If Dettaglio = True Then
            Me.CambioStoricoRighe("Codice") = Codice
            Me.CambioStoricoRighe("Conto") = Me.CambioStoricoMasterRow("Conto")
            Me.CambioStoricoRighe("Sottoconto") = Me.CambioStoricoMasterRow("Sottoconto")

            If (Me.CambioStoricoRighe("Mese") & "") = "" Or (Me.CambioStoricoRighe("Esercizio") & "") = "" Then
                MsgBox("Periodo non valido.", MsgBoxStyle.Critical, "Avviso")
                Cancel = True
                Exit Sub
            End If

            ' Period lookup uses type 0 with the row's month and year; a negative result means no
            ' such period exists.
            PeriodoID = Me.prvPeriodi.GetPeriodoID(0, Me.CambioStoricoRighe("Mese"), Me.CambioStoricoRighe("Esercizio"))

            If PeriodoID >= 0 Then
                filtro = "Codice = " & PeriodoID.ToString
                rowPer = Me.prvPeriodi.SelectRow(filtro)
                Me.CambioStoricoRighe("PeriodoID") = PeriodoID
                ' DataFine is kept as a zero-padded "YYYYMM" string, for example year 2023 and
                ' month 3 give "202303". The padding makes string order match date order, which
                ' the DataFine <= filter in RicalcolaImportoStorico depends on.
                Me.CambioStoricoRighe("DataFine") = rowPer(0)("Esercizio").ToString & rowPer(0)("Mese").ToString.PadLeft(2, "0"c)
            Else
                If MsgBox("Periodo non definito. Creare un nuovo Periodo?", MsgBoxStyle.Information + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                    ' Creates the missing period: a new code comes from the shared counter table,
                    ' and the period ends on the last day of the month.
                    Contatore = New AppDBBaseClass.Contatore(Me.AppEnv.EnvConnGlobal.Conn, "Contatori")
                    Contatore.GetCounter(5)
                    Periodo = New AppDBBaseClass.Periodi(Me.AppEnv.EnvConnGlobal.Conn, "Periodi")
                    Periodo.GetNewRow()
                    PeriodoID = Contatore.GetCounterValue(1)

                    Periodo.Item("Codice") = PeriodoID
                    ' 0 is the monthly period type, the one AppDBBaseClass.Periodi itself writes.
                    Periodo.Item("TipoPeriodo") = 0
                    Periodo.Item("Mese") = Me.CambioStoricoRighe("Mese")
                    Periodo.Item("Esercizio") = Me.CambioStoricoRighe("Esercizio")
                    ' LastDayOfMonth takes a zero-based month, hence Mese - 1. For example, Mese 2
                    ' of 2024 passes 1 and gets 29.
                    Periodo.Item("DataFine") = New Date(Me.CambioStoricoRighe("Esercizio"), Me.CambioStoricoRighe("Mese"), LastDayOfMonth(Me.CambioStoricoRighe("Mese") - 1, Me.CambioStoricoRighe("Esercizio")))
                    Periodo.Insert()
                    Periodo.Update()
                    Me.CambioStoricoRighe("PeriodoID") = PeriodoID
                    Me.CambioStoricoRighe("DataFine") = Me.CambioStoricoRighe("Esercizio").ToString & Me.CambioStoricoRighe("Mese").ToString.PadLeft(2, "0"c)
                Else
                    ' Declining to create the period cancels the save, so no row points at a
                    ' period that does not exist.
                    Cancel = True
                End If
            End If

        Else
            ' A master row needs both an account and a sub-account, and a sub-account of "000" is
            ' refused too.
            If Me.beConto.EditValue & "" = "" Or Me.beSottoconto.EditValue & "" = "" Or Me.beSottoconto.EditValue & "" = "000" Then
                MsgBox("Sottoconto non valido.", MsgBoxStyle.Critical, "Avviso")
                Cancel = True
                Exit Sub
            End If
            Me.CambioStoricoMasterRow("Codice") = Codice
        End If

    End Sub

    ''' <summary>
    ''' Month is zero-based (0 to 11) and indexes the day table directly. Only index 1 in a leap
    ''' year is changed to 29, and an index outside 0 to 11 raises an exception.
    ''' </summary>
    Private Function LastDayOfMonth(ByVal Month As Integer, ByVal Year As Integer) As Byte
        Dim DayMonth As Byte() = New Byte(11) {31, 28, 31, 30, 31, 30, 31, 31, 30, 31, 30, 31}
        If Month = 1 AndAlso Date.IsLeapYear(Year) Then Return 29
        Return DayMonth(Month)
    End Function

    Private Sub CambioStoricoDettaglio_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.StatusBarVisible = False

        ' Both data panels are sized and placed over the search panel, so each one fills the same
        ' area.
        Me.DatiCambioStorico.Size = Me.RicercaPanel.Size
        Me.DatiSottoconto.Size = Me.RicercaPanel.Size
        Me.DatiCambioStorico.Left = Me.RicercaPanel.Left
        Me.DatiCambioStorico.Top = Me.RicercaPanel.Top
        Me.DatiSottoconto.Left = Me.RicercaPanel.Left
        Me.DatiSottoconto.Top = Me.RicercaPanel.Top


        Me.prvPeriodi = New AppDBBaseClass.Periodi(Me.AppEnv.EnvConnGlobal.Conn, "Periodi")
        Me.prvPeriodi.GetTable()
        Me.Connection = Me.AppEnv.EnvConnGlobal.Conn

        ' The master object is scoped by the code, structure and translation. Detail rows are
        ' filtered on CSR.Codice using the form's code as the only parameter.
        Me.CambioStoricoMasterRow = New DECambioStoricoMasterRow(Me.AppEnv.EnvConnGlobal.Conn, "CambioStoricoMasterRow", CInt(Me.Codice), CInt(Me.CodStruttura), CInt(Me.CodTraduzione))
        Me.CambioStoricoRighe = New DECambioStoricoRighe(Me.AppEnv.EnvConnGlobal.Conn, "CambioStoricoRighe")
        Me.CambioStoricoRighe.WhereString = "CSR.Codice = ?"
        Me.CambioStoricoRighe.Param(0) = Codice
        Me.DataSource = Me.CambioStoricoMasterRow

        ' Master and detail are joined on Codice, Conto and Sottoconto, the same three columns
        ' RicalcolaImportoStorico filters on.
        Me.MasterFieldsList = "Codice,Conto,Sottoconto"
        Me.DetailFieldsList = "Codice,Conto,Sottoconto"

        Me.DetailDataSource("Sottoconti_CambioStoricoRighe", 1) = Me.CambioStoricoRighe
        Me.HideListGridColumnList("Codice")
        Me.HideDetailListGridColumnList("Codice,Conto,Sottoconto,PeriodoID,DataFine")

        ' Panel 0 edits the account (master) and panel 1 edits a historical rate row (detail).
        Me.BindPanel("Sottoconto", Me.DatiSottoconto, 0)
        Me.BindPanel("Dettaglio", Me.DatiCambioStorico, 1)
        Me.BindComponent(Me.beConto, "EditValue", "Conto", True)
        Me.BindComponent(Me.beSottoconto, "EditValue", "Sottoconto", True)
        Me.BindComponent(Me.txtDescrizione, "Text", "Descrizione", True)
        Me.BindDetailComponent(Me.luAnno, "EditValue", "Esercizio")
        Me.BindDetailComponent(Me.luMese, "EditValue", "Mese")
        Me.BindDetailComponent(Me.txtImporto, "Text", "Importo")
        Me.BindDetailComponent(Me.luOperatore, "EditValue", "Operatore")
        Me.BindDetailComponent(Me.txtCambio, "Text", "Cambio")
        Me.BindDetailComponent(Me.txtValore, "Text", "Valore")
        Me.BindDetailComponent(Me.txtImportoPD, "Text", "ImportoPD")
        Me.BindDetailComponent(Me.txtImportoSD, "Text", "ImportoSD")

        ' Operator lookup stores "*" or "/", the only values CalcValore distinguishes, and shows
        ' captions read from the form's resources.
        Me.ElencoOperazioni.Add(New AppObject.ValueDescriptionItem("*", ResourceMgr.GetObject("ElencoOperazioni1")))
        Me.ElencoOperazioni.Add(New AppObject.ValueDescriptionItem("/", ResourceMgr.GetObject("ElencoOperazioni2")))
        Me.luOperatore.Properties.LookUpData.DataSource = Me.ElencoOperazioni
        Me.luOperatore.Properties.PopulateColumns()
        Me.luOperatore.Properties.LookUpData.DisplayField = "Description"
        Me.luOperatore.Properties.LookUpData.KeyField = "StoreValue"
        Me.luOperatore.Properties.LookUpData.ListFields("StoreValue").Visible = False
        Me.luOperatore.Properties.LookUpData.ListFields("Description").Caption = ResourceMgr.GetObject("LookUpOperatore1")

        Me.luMese.Properties.LookUpData.DataSource = Me.AppEnv.EnvPeriodi.NomeMesi(Me.AppEnv.EnvLanguage)
        Me.luMese.Properties.PopulateColumns()
        Me.luMese.Properties.LookUpData.DisplayField = "Description"
        Me.luMese.Properties.LookUpData.KeyField = "StoreValue"
        Me.luMese.Properties.LookUpData.ListFields("StoreValue").Visible = False
        Me.luMese.Properties.LookUpData.ListFields("Description").Caption = "Mese"
        Me.luMese.Properties.NullString = ""

        Dim i As Integer
        ' Year choices are stored as Short values from 1988 to 2028, so the year lookup accepts
        ' only those years.
        For i = 1988 To 2028
            Me.ElencoAnno.Add(New AppObject.ValueDescriptionItem(CShort(i), i.ToString))
        Next
        Me.luAnno.Properties.LookUpData.DataSource = Me.ElencoAnno
        Me.luAnno.Properties.PopulateColumns()
        Me.luAnno.Properties.LookUpData.DisplayField = "Description"
        Me.luAnno.Properties.LookUpData.KeyField = "StoreValue"
        Me.luAnno.Properties.LookUpData.ListFields("StoreValue").Visible = False
        Me.luAnno.Properties.LookUpData.ListFields("Description").Caption = "Anno"
        Me.luAnno.Properties.NullString = ""

        Me.ListGrid.GridView2.BestFitColumns()

    End Sub

    Private Sub CambioStoricoDettaglio_RowChanged(ByRef sender As Object, ByVal rowtype As AppWindows.MultiplePageForm.RowType) Handles MyBase.RowChanged

        Dim grid As DevExpress.XtraGrid.Views.Grid.GridView = sender

        ' Level 0 is the master grid. There the detail panel is locked and Dettaglio is cleared,
        ' so later saves and errors follow the master path.
        If grid.DetailLevel = 0 Then
            Me.Dettaglio = False
            Me.PanelAccessStatus(Me.DatiCambioStorico, False)
        Else
            Me.Dettaglio = True
            Me.PanelAccessStatus(Me.DatiCambioStorico, True)
        End If

        Me.PanelAccessStatus(Me.DatiSottoconto, True)

        ' The header label is rebuilt from the master row on every row change, as account,
        ' sub-account and description.
        Me.LSDescConto.Text = CambioStoricoMasterRow("Conto") & " " & CambioStoricoMasterRow("Sottoconto") & " - " & CambioStoricoMasterRow("Descrizione")

    End Sub

    Private Sub beConto_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles beConto.Click

        ' Accounts can be chosen only while a new record is being entered; clicks at other times
        ' do nothing.
        If Me.DataEntryStatus = Operation.NEW_RECORD Then

            If Me.CodStruttura = -1 Then
                MsgBox("Struttura di bilancio non selezionata.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly)
                Exit Sub
            Else
                SelCon = New SelezionaConto
                SelCon.AppEnv = AppEnv
                SelCon.CodiceStruttura = Me.CodStruttura
                SelCon.CodiceTraduzione = Me.CodTraduzione
                SelCon.Selezione = SelezionaConto.TipoSelezione.Tutti
                ' SelCon_SelectedRow fills the fields while the dialog is open, and the dialog is
                ' disposed as soon as it closes.
                SelCon.ShowDialog()
                SelCon.Dispose()
            End If

        End If

    End Sub

    Private Sub SelCon_SelectedRow(ByRef Row As System.Data.DataRow) Handles SelCon.SelectedRow
        ' Fills the account editors from the chosen row; the binding set up in Load then carries
        ' the values to the master row.
        Me.beConto.EditValue = Row("Conto")
        Me.beSottoconto.EditValue = Row("SottoConto")
        Me.txtDescrizione.Text = Row("Descrizione")
    End Sub

    ''' <summary>
    ''' Same account selection as beConto_Click, so clicking either field opens the selector.
    ''' </summary>
    Private Sub beSottoconto_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles beSottoconto.Click

        If Me.DataEntryStatus = Operation.NEW_RECORD Then

            If Me.CodStruttura = -1 Then
                MsgBox("Struttura di bilancio non selezionata.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly)
                Exit Sub
            Else
                SelCon = New SelezionaConto
                SelCon.AppEnv = AppEnv
                SelCon.CodiceStruttura = Me.CodStruttura
                SelCon.CodiceTraduzione = Me.CodTraduzione
                SelCon.Selezione = SelezionaConto.TipoSelezione.Tutti
                SelCon.ShowDialog()
                SelCon.Dispose()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Importo, Operatore and Cambio each recompute Valore on validation, so Valore always reflects
    ''' the last of the three fields edited.
    ''' </summary>
    Private Sub txtImporto_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtImporto.Validated
        Me.CambioStoricoRighe("Valore") = CalcValore()
        Me.txtValore.Text = Me.CambioStoricoRighe("Valore")
    End Sub

    Private Sub luOperatore_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles luOperatore.Validated
        Me.CambioStoricoRighe("Valore") = CalcValore()
        Me.txtValore.Text = Me.CambioStoricoRighe("Valore")
    End Sub

    Private Sub txtCambio_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCambio.Validated
        Me.CambioStoricoRighe("Valore") = CalcValore()
        Me.txtValore.Text = Me.CambioStoricoRighe("Valore")
    End Sub

    ''' <summary>
    ''' Works on the current detail row. An empty operator is first set to "*". Missing Importo or
    ''' Cambio gives 0. Otherwise Importo is multiplied or divided by Cambio, for example 100 and 2
    ''' give 200 with "*" and 50 with "/". With "/", a Cambio of 0 raises DivideByZeroException.
    ''' </summary>
    Private Function CalcValore() As Decimal

        If (Me.CambioStoricoRighe("Operatore") & "") = "" Then
            Me.CambioStoricoRighe("Operatore") = "*"
        End If

        If (Me.CambioStoricoRighe("Importo") & "") = "" Then
            Return 0
        End If

        If (Me.CambioStoricoRighe("Cambio") & "") = "" Then
            Return 0
        End If

        If Me.CambioStoricoRighe("Operatore").ToString = "*" Then
            Return CDec(CambioStoricoRighe("Importo")) * CDec(CambioStoricoRighe("Cambio"))
        Else
            Return CDec(CambioStoricoRighe("Importo")) / CDec(CambioStoricoRighe("Cambio"))
        End If

    End Function

    ''' <summary>
    ''' For every detail row of the master row, ImportoPD is set to the sum of Importo and ImportoSD
    ''' to the sum of Valore over all rows of the same account up to its own DataFine. Each result
    ''' is written to the database and to the in-memory row.
    ''' </summary>
    Private Sub RicalcolaImportoStorico()

        Dim Filter As String
        Dim Rows() As DataRow
        Dim RowsDetail() As DataRow
        Dim RowKey As DataRow
        Dim RowsPeriod As DataRow
        Dim ImportoPD As Object
        Dim ImportoSD As Object


        Rows = Me.CambioStoricoMasterRow.SelectRow("Codice = " & Me.Codice.ToString)

        For Each RowKey In Rows
            Filter = "Codice = " & RowKey("Codice").ToString & " and Conto = '" & RowKey("Conto") + "' and Sottoconto = '" + RowKey("Sottoconto") + "'"
            RowsDetail = CambioStoricoRighe.SelectRow(Filter)
            For Each RowsPeriod In RowsDetail
                With RowsPeriod

                    ' Running-total filter. For example, rows "202301" with Importo 100 and
                    ' "202302" with Importo 50 give 100 for January and 150 for February.
                    Filter = "Codice = " & .Item("Codice").ToString & " and Conto = '" & .Item("Conto").ToString & "' and Sottoconto = '" & .Item("Sottoconto").ToString & "' and DataFine <= '" & .Item("DataFine").ToString & "'"

                    ImportoPD = CambioStoricoRighe.GetDataTable.Compute("SUM(Importo)", Filter)
                    ' When Compute finds no matching rows it returns DBNull, and the row's own
                    ' amount is used instead.
                    If ImportoPD Is System.DBNull.Value Then
                        ImportoPD = .Item("Importo")
                    End If

                    Me.CambioStoricoRighe.SetImportoStorico(.Item("Codice"), .Item("Conto").ToString, .Item("Sottoconto").ToString, .Item("PeriodoID"), "ImportoPD", ImportoPD)

                    .Item("ImportoPD") = ImportoPD

                    ImportoSD = CambioStoricoRighe.GetDataTable.Compute("SUM(Valore)", Filter)
                    If ImportoSD Is System.DBNull.Value Then
                        ImportoSD = .Item("Valore")
                    End If

                    Me.CambioStoricoRighe.SetImportoStorico(.Item("Codice"), .Item("Conto").ToString, .Item("Sottoconto").ToString, .Item("PeriodoID"), "ImportoSD", ImportoSD)

                    .Item("ImportoSD") = ImportoSD

                    ' The row is committed in memory because the database was already updated by
                    ' SetImportoStorico, so these two columns are not seen as pending edits.
                    .AcceptChanges()
                End With

            Next
        Next


    End Sub

    ''' <summary>
    ''' The duplicate-key error is explained from the current level: a repeated period at detail
    ''' level, or a repeated sub-account at master level.
    ''' </summary>
    Private Sub CambioStoricoDettaglio_RowIndexViolatedError() Handles MyBase.RowIndexViolatedError

        If Me.Dettaglio = True Then
            MsgBox("Periodo già inserito.", MsgBoxStyle.Critical, "Avviso")
        Else
            MsgBox("Sottoconto già inserito.", MsgBoxStyle.Critical, "Avviso")
        End If

    End Sub

End Class
End Namespace
