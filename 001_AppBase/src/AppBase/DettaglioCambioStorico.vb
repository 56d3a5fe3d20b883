' A form that lists, for each account and sub-account of a currency pair's historical-rate setup,
' the current amount beside the latest historical amounts in both currencies. The caller must set
' AppEnv, CodStruttura, CodTraduzione, the two currency codes and RigheSottoConti before the form
' loads. The Load handler first resolves the rate-table code, then loads the master rows, then
' adds three amount columns, and only then calls LoadCambioStoricoDT to fill those columns. After
' that it binds the grid and shows six formatted columns.
Imports AppObject
Imports AppDb
Imports AppDBBaseClass
Imports AppWindows
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Base

Namespace AppBase
Public Class DettaglioCambioStorico
    Public AppEnv As AppEnv
    Public PeriodoID As Integer
    Public CodStruttura As Integer
    Public CodTraduzione As Integer
    Public CodPrimaDivisa As String
    Public CodSecondaDivisa As String
    ''' <summary>
    ''' Used late-bound through SelectRow with a filter expression, so whatever is assigned must
    ''' offer that method and return rows that have an Importo column.
    ''' </summary>
    Public RigheSottoConti As Object
    Private CambioStoricoTeste As AppDBBaseClass.CambioStoricoTeste
    Private CambioStoricoRighe As DECambioStoricoRighe
    Private CambioStoricoMasterRow As DECambioStoricoMasterRow
    Private CambioStoricoID As Integer
    Private Sub DettaglioCelle_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ColList() As String
        Dim ii As Integer

        CambioStoricoTeste = New AppDBBaseClass.CambioStoricoTeste(AppEnv.EnvConnGlobal.Conn, "CambioStoricoTeste")
        ' The code comes from the current company, the structure and the currency pair, and it
        ' drives both the master rows and the filter on the history rows.
        CambioStoricoID = CambioStoricoTeste.GetCodice(AppEnv.EnvAziende.AziendaCorrente, CodStruttura, CodPrimaDivisa, CodSecondaDivisa)

        CambioStoricoMasterRow = New DECambioStoricoMasterRow(AppEnv.EnvConnGlobal.Conn, "CambioStoricoMasterRow", _
                                                                             CambioStoricoID, _
                                                                             CodStruttura, CodTraduzione)
        CambioStoricoMasterRow.GetTable()

        Dim Importo As New DataColumn("Importo", GetType(Decimal))
        Dim ImportoPD As New DataColumn("ImportoPD", GetType(Decimal))
        Dim ImportoSD As New DataColumn("ImportoSD", GetType(Decimal))

        Importo.Caption = "Importo PD"
        ' Rows get this default when the column is added, so accounts with no match show 0 instead
        ' of an empty cell.
        Importo.DefaultValue = 0
        ImportoPD.Caption = "Storico PD"
        ImportoPD.DefaultValue = 0
        ImportoSD.Caption = "Storico SD"
        ImportoSD.DefaultValue = 0

        ' The columns have to exist before LoadCambioStoricoDT writes Importo, ImportoPD and
        ' ImportoSD into each master row.
        CambioStoricoMasterRow.GetDataTable.Columns.Add(Importo)
        CambioStoricoMasterRow.GetDataTable.Columns.Add(ImportoPD)
        CambioStoricoMasterRow.GetDataTable.Columns.Add(ImportoSD)

        Me.gridTabelle.DataSource = LoadCambioStoricoDT()
        ' Every column is hidden first, so only the six listed below show, in the listed order.
        For ii = 0 To gridTabelle.GridView2.Columns.Count - 1
            gridTabelle.GridView2.Columns(ii).VisibleIndex = -1
        Next

        ColList = Split( _
                         "Conto,Sottoconto,Descrizione,Importo,ImportoPD,ImportoSD", _
                         ",")
        For ii = ColList.GetLowerBound(0) To ColList.GetUpperBound(0)
            gridTabelle.GridView2.Columns(ColList(ii)).VisibleIndex = ii
        Next
        gridTabelle.GridView2.Columns("Importo").FormatType = FormatTypeEnum.Numeric
        gridTabelle.GridView2.Columns("Importo").FormatString = AppEnv.FormatoValuta
        gridTabelle.GridView2.Columns("ImportoPD").FormatType = FormatTypeEnum.Numeric
        gridTabelle.GridView2.Columns("ImportoPD").FormatString = AppEnv.FormatoValuta
        gridTabelle.GridView2.Columns("ImportoSD").FormatType = FormatTypeEnum.Numeric
        gridTabelle.GridView2.Columns("ImportoSD").FormatString = AppEnv.FormatoValuta

        gridTabelle.GridView2.BestFitColumns()

    End Sub
    Private Function LoadCambioStoricoDT() As DataTable
        Dim PeriodoControllo As Object
        Dim MastRow As DataRow()
        Dim StoricoRow As DataRow()

        ' The key is the year followed by a zero-padded month, so month 7 becomes "07" and keys of
        ' the same length order correctly as text.
        PeriodoControllo = AppEnv.EnvPeriodi.Esercizio.ToString & _
        (AppEnv.EnvPeriodi.Mese.ToString).PadLeft(2, "0"c)
        CambioStoricoRighe = New DECambioStoricoRighe(AppEnv.EnvConnGlobal.Conn, "CambioStoricoRighe")
        CambioStoricoRighe.WhereString = "CSR.Codice = ?"
        CambioStoricoRighe.Param(0) = CambioStoricoID
        CambioStoricoRighe.GetTable()

        ' This walks the master table through its cursor, and GetNextRow at the end of the body is
        ' what moves the loop forward.
        CambioStoricoMasterRow.MoveToFirst()
        While Not CambioStoricoMasterRow.NoMoreRows
            ' Only the first matching sub-account row supplies the current amount, and rows with
            ' no match keep their default.
            MastRow = RigheSottoConti.SelectRow("Conto = '" + CambioStoricoMasterRow("Conto").ToString + "' and Sottoconto = '" + CambioStoricoMasterRow("Sottoconto").ToString + "'")
            If MastRow.Length > 0 Then
                CambioStoricoMasterRow("Importo") = MastRow(0)("Importo")
            End If
            ' The descending sort on DataFine puts the newest history entry that does not fall
            ' after the period first, so row 0 holds the rates that were in force.
            StoricoRow = CambioStoricoRighe.GetDataTable.Select("Conto = '" + CType(CambioStoricoMasterRow("Conto"), String).ToString _
            + "' and Sottoconto = '" + CType(CambioStoricoMasterRow("Sottoconto"), String).ToString + "' AND DataFine <= '" + PeriodoControllo + "'", "DataFine desc")
            If StoricoRow.Length > 0 Then
                CambioStoricoMasterRow("ImportoPD") = StoricoRow(0)("ImportoPD")
                CambioStoricoMasterRow("ImportoSD") = StoricoRow(0)("ImportoSD")
            End If
            CambioStoricoMasterRow.GetNextRow()
        End While
        ' This is the same table that got the extra columns, now filled row by row.
        Return CambioStoricoMasterRow.GetDataTable
    End Function

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
End Class
End Namespace
