' Exports adjusted amounts of six balances, picked directly by header code, as side-by-side
' columns in an Excel file. The constructor reads each header for its translation code and then
' loads that balance's adjusted rows. Esporta rebuilds a working table keyed on the first
' balance's accounts, fills one amount column per balance, sorts it and passes the chosen columns
' to ToExcelFile. Slots 0 to 2 feed the SP columns and slots 3 to 5 the CE columns, and
' DescrizionePeriodi labels them in the same order.
Imports AppDBBaseClass
Imports AppDb
Imports AppObject
Imports System.Data.SqlClient
Imports ImpExpData

Namespace AppBase
Public Class ExpDettRett3Periodi
    Private prvTesteBilancio As BilanciTeste
    ''' <summary>
    ''' A bound of 6 gives seven elements, of which only indices 0 to 5 are filled and read.
    ''' </summary>
    Private bilancio(6) As DEBilanciRigheRettificate
    ''' <summary>
    ''' The constructor replaces this with the caller's array, and Esporta reads its indices 0 to 5
    ''' as column labels.
    ''' </summary>
    Private periodi(6) As String
    Public SezioneSP As Boolean
    Public SezioneCE As Boolean
    Private TempTable As New System.Data.DataTable
    Private intDescrizioneBilancio As String
    Private filtroBilancio As String
    Private CodiceBilancio As Integer
    Private CodiceTraduzione As Integer
    Public EsportaSottoconti As Boolean = True
    Public EsportaSottocontiValorizzati As Boolean = False
    Public EsportaContiValorizzati As Boolean = False

    ''' <summary>
    ''' BilancioId needs at least six entries; each balance uses the translation code of its own
    ''' header.
    ''' </summary>
    Public Sub New(ByRef CurrentEnv As AppEnv, ByVal BilancioId() As Integer, ByVal DescrizionePeriodi() As String)
        periodi = DescrizionePeriodi
        ' Fixed title that Esporta passes to the exporter with the data.
        intDescrizioneBilancio = "Bilancio rettificato"
        prvTesteBilancio = New BilanciTeste(CurrentEnv.EnvConnLocal.Conn, "BilanciTeste")

        For i As Integer = 0 To 5
            filtroBilancio = "Codice = " & BilancioId(i).ToString()
            prvTesteBilancio.WhereString = filtroBilancio
            prvTesteBilancio.GetTable()
            ' Both codes fall back to -1 when no header has the requested code, and the balance is
            ' still built with them.
            CodiceBilancio = -1
            CodiceTraduzione = -1
            If Not prvTesteBilancio.NoMoreRows Then
                CodiceBilancio = CType(prvTesteBilancio.Item("Codice"), Integer)
                CodiceTraduzione = CType(prvTesteBilancio.Item("CodTradDef"), Integer)
            End If

            bilancio(i) = New DEBilanciRigheRettificate(CurrentEnv.EnvConnLocal.Conn, "CurrentBilancio", CodiceBilancio, CodiceTraduzione)
            ' ImportoRett is the value copied into the export, and TipoConto feeds the section
            ' filters.
            bilancio(i).FieldsNameList = "BR.BilancioID AS BilancioID, BR.Conto AS Conto, BR.Sottoconto AS Sottoconto, " & _
                "BT.Descrizione AS Descrizione, BT.CodTraduzione, BR.TipoConto,BR.Parametro, BR.Importo AS Importo, " & _
                "BRR.Importo AS ImportoRett, BR.Decimali As Decimali, BR.Somma"
            bilancio(i).GetTable()
        Next
    End Sub

    Public Sub Esporta(ByVal NomeFile As String)
        Dim NomeTabella As String = ""
        Dim Esito As Boolean = True
        ' Reset clears columns as well as rows, so calling Esporta again does not add the same
        ' columns twice.
        TempTable.Reset()

        CostruisciTabellaTemp()
        PopulateTempTable()

        'Imposto l'ordine dal campo Conto al campo Tipo
        Dim myView As New System.Data.DataView(TempTable, "", "Conto,SottoConto,Tipo", System.Data.DataViewRowState.CurrentRows)

        Dim ColList As String

        ' Each column added to ColList needs a matching label in strIntestazioni, in the same
        ' order.
        ColList = "Conto,Sottoconto,Descrizione"
        Dim strIntestazioni = "Conto,Sottoconto,Descrizione"
        If SezioneSP Then
            ColList += ",ImportoRettSP1,ImportoRettSP2,ImportoRettSP3"
            strIntestazioni &= ",Importo SP - " & periodi(0) & ", Importo SP - " & periodi(1) & ", Importo SP - " & periodi(2)
        End If
        If SezioneCE Then
            ColList += ",ImportoRettCE1,ImportoRettCE2,ImportoRettCE3"
            strIntestazioni &= ",Importo CE - " & periodi(3) & ", Importo CE - " & periodi(4) & ", Importo CE - " & periodi(5)
        End If

        Dim etfe As New ToExcelFile()
        etfe.ExportDataTable(myView.ToTable(), ColList,
                                    intDescrizioneBilancio, NomeFile, strIntestazioni)
    End Sub

    ''' <summary>
    ''' Names must match those used in PopulateTempTable and Esporta; all six amount columns are
    ''' created regardless of the section flags.
    ''' </summary>
    Private Sub CostruisciTabellaTemp()
        Dim NewColumn As System.Data.DataColumn
        NewColumn = New System.Data.DataColumn("Tipo", GetType(System.String))
        TempTable.Columns.Add(NewColumn)
        NewColumn = New System.Data.DataColumn("Conto", GetType(System.String))
        TempTable.Columns.Add(NewColumn)
        NewColumn = New System.Data.DataColumn("SottoConto", GetType(System.String))
        TempTable.Columns.Add(NewColumn)
        NewColumn = New System.Data.DataColumn("Descrizione", GetType(System.String))
        TempTable.Columns.Add(NewColumn)

        NewColumn = New System.Data.DataColumn("ImportoRettSP1", GetType(System.Decimal))
        TempTable.Columns.Add(NewColumn)
        NewColumn = New System.Data.DataColumn("ImportoRettSP2", GetType(System.Decimal))
        TempTable.Columns.Add(NewColumn)
        NewColumn = New System.Data.DataColumn("ImportoRettSP3", GetType(System.Decimal))
        TempTable.Columns.Add(NewColumn)

        NewColumn = New System.Data.DataColumn("ImportoRettCE1", GetType(System.Decimal))
        TempTable.Columns.Add(NewColumn)
        NewColumn = New System.Data.DataColumn("ImportoRettCE2", GetType(System.Decimal))
        TempTable.Columns.Add(NewColumn)
        NewColumn = New System.Data.DataColumn("ImportoRettCE3", GetType(System.Decimal))
        TempTable.Columns.Add(NewColumn)

    End Sub

    Private Sub PopulateTempTable()
        ' Arrays of seven elements, of which slots 0 to 5 are used; slot n pairs balance n with
        ' its section list and its amount column.
        Dim sezFiltro() As String = New String(6) {}
        Dim importoFilterField() As String = New String(6) {}
        sezFiltro(0) = "A,P,N,O"
        sezFiltro(1) = "A,P,N,O"
        sezFiltro(2) = "A,P,N,O"
        sezFiltro(3) = "R,C"
        sezFiltro(4) = "R,C"
        sezFiltro(5) = "R,C"

        importoFilterField(0) = "ImportoRettSP1"
        importoFilterField(1) = "ImportoRettSP2"
        importoFilterField(2) = "ImportoRettSP3"
        importoFilterField(3) = "ImportoRettCE1"
        importoFilterField(4) = "ImportoRettCE2"
        importoFilterField(5) = "ImportoRettCE3"

        Dim aFiltroSezione As String = ""
        'Imposto il filtro per le sezioni richieste
        If SezioneSP Then
            aFiltroSezione = CostruisciFiltroSezioni("A,P,N,O")
        End If

        If SezioneCE Then
            aFiltroSezione = CostruisciFiltroSezioni("R,C")
        End If

        If SezioneSP And SezioneCE Then
            aFiltroSezione = CostruisciFiltroSezioni("A,P,N,O,R,C")
        End If

        ' Rows come only from the first balance, so an account that is missing there is absent
        ' from the export even when later balances contain it.
        Dim dataRows As DataRow() = bilancio(0).GetDataTable.Select(aFiltroSezione)

        Dim i As Integer
        For i = 0 To dataRows.Length - 1
            Dim sourceRow As DataRow
            Dim newRow As DataRow
            sourceRow = dataRows(i)
            newRow = TempTable.NewRow
            newRow.Item("Tipo") = "B"
            newRow.Item("Conto") = sourceRow.Item("Conto")
            newRow.Item("SottoConto") = sourceRow.Item("SottoConto")
            newRow.Item("Descrizione") = sourceRow.Item("Descrizione")
            ' Zero is the default shown for any slot whose balance has no matching account.
            newRow.Item("ImportoRettSP1") = 0
            newRow.Item("ImportoRettSP2") = 0
            newRow.Item("ImportoRettSP3") = 0
            newRow.Item("ImportoRettCE1") = 0
            newRow.Item("ImportoRettCE2") = 0
            newRow.Item("ImportoRettCE3") = 0


            TempTable.Rows.Add(newRow)
        Next

        Dim nTraduzione As Integer
        ' For each slot and row, only the first matching row's ImportoRett is taken. Example: slot
        ' 4 matches Conto and Sottoconto with TipoConto R or C in balance 4 and writes
        ' ImportoRettCE2.
        For nTraduzione = 0 To 5
            Dim sourceRow As DataRow
            For Each sourceRow In TempTable.Rows
                Dim filteredRows() As DataRow = bilancio(nTraduzione).GetDataTable.Select("Conto='" & sourceRow.Item("Conto") & "' AND Sottoconto='" & sourceRow.Item("Sottoconto") & "' AND " & CostruisciFiltroSezioni(sezFiltro(nTraduzione)))
                If filteredRows.Length > 0 Then
                    sourceRow.Item(importoFilterField(nTraduzione)) = filteredRows(0).Item("ImportoRett")
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' "A,P,N,O" yields (TipoConto='A' OR TipoConto='P' OR TipoConto='N' OR TipoConto='O'): each
    ''' type adds " OR TipoConto='x'" and Substring(4) removes the first " OR ". An empty list
    ''' returns an empty filter.
    ''' </summary>
    Private Function CostruisciFiltroSezioni(ByVal ElencoSezioni As String) As String
        Dim TipoConto As String
        Dim filtroApp As String
        If Not ElencoSezioni = "" Then
            For Each TipoConto In ElencoSezioni.Split(",")
                filtroApp = filtroApp & " OR TipoConto='" & TipoConto & "'"
            Next
            filtroApp = "(" & filtroApp.Substring(4) & ")"
        Else
            filtroApp = ""
        End If

        Return filtroApp
    End Function
End Class
End Namespace
