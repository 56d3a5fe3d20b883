' Exports a side-by-side comparison of adjusted balance amounts from four balances to an Excel
' file. For each of four period ids, the constructor finds the default balance header that shares
' the given header's type, structure, holding and consolidation flag. It then loads that header's
' adjusted rows. Esporta rebuilds a working table whose rows are the accounts of the first
' balance, fills one amount column per balance, sorts it and passes the chosen columns to
' ToExcelFile. Set SezioneSP, SezioneCE and descrPeriodi before calling Esporta; slots 0 and 1
' feed the SP columns and slots 2 and 3 the CE columns.
Imports AppDBBaseClass
Imports AppDb
Imports AppObject
Imports System.Data.SqlClient
Imports ImpExpData

Namespace AppBase
Public Class ExpDettRett2Periodi
    Private prvTesteBilancio As BilanciTeste
    ''' <summary>
    ''' A bound of 3 gives four elements, indices 0 to 3, one loaded balance per period slot.
    ''' </summary>
    Private Bilancio(3) As DEBilanciRigheRettificate
    Public codPeriodo(3) As Integer
    Public SezioneSP As Boolean
    Public SezioneCE As Boolean
    ''' <summary>
    ''' Column-header labels read by Esporta: indices 0 and 1 label the SP pair and indices 2 and 3
    ''' label the CE pair.
    ''' </summary>
    Public descrPeriodi(3) As String
    Private TempTable As New System.Data.DataTable
    Private intDescrizioneBilancio As String
    Private filtroBilancio As String
    Private CodiceBilancio As Integer
    Private CodiceTraduzione As Integer
    Private CodiceHolding As Integer
    Private TipoBilancio As Integer
    Private CodiceStruttura As Integer
    Private PerConsolidare As String
    Public EsportaSottoconti As Boolean = True
    Public EsportaSottocontiValorizzati As Boolean = False
    Public EsportaContiValorizzati As Boolean = False

    ''' <summary>
    ''' PeriodoId must hold at least four entries because the loop reads indices 0 to 3. The
    ''' header's own Codice is read here and then overwritten in the loop.
    ''' </summary>
    Public Sub New(ByRef CurrentEnv As AppEnv, ByVal TestaBilancio As BilanciRettificatiTeste, ByVal PeriodoId() As Integer)
        CodiceBilancio = TestaBilancio.Item("Codice")
        CodiceTraduzione = TestaBilancio.Item("CodTradDef")
        TipoBilancio = TestaBilancio.Item("Tipo")
        CodiceHolding = TestaBilancio.Item("CodHolding")
        CodiceStruttura = CType(TestaBilancio.Item("CodStruttura"), Integer)
        PerConsolidare = CType(TestaBilancio.Item("PerConsolidare"), String)
        intDescrizioneBilancio = CType(TestaBilancio.Item("DescBilancio"), String)
        ' Keeps at most 30 characters of the description, which Esporta passes to the exporter
        ' together with the data.
        If intDescrizioneBilancio.Length > 30 Then
            intDescrizioneBilancio = intDescrizioneBilancio.Substring(0, 30)
        End If
        prvTesteBilancio = New BilanciTeste(CurrentEnv.EnvConnLocal.Conn, "BilanciTeste")

        For i As Integer = 0 To 3
            ' Selects this period's default header (Predefinito 'T', Ambito 0); single quotes in
            ' PerConsolidare are doubled so that the value stays one SQL literal.
            filtroBilancio = "Tipo = " & TipoBilancio.ToString() & " AND Periodo = " &
                PeriodoId(i).ToString() & " AND CodStruttura = " & CodiceStruttura.ToString() &
                " AND Ambito = 0 AND Predefinito = 'T' AND CodHolding = " & CodiceHolding.ToString() &
                " AND PerConsolidare = '" & Replace(PerConsolidare, "'", "''") & "'"
            prvTesteBilancio.WhereString = filtroBilancio
            prvTesteBilancio.GetTable()
            ' -1 stays when no header matches, and this slot's balance is still built with that
            ' code.
            CodiceBilancio = -1
            If Not prvTesteBilancio.NoMoreRows Then
                CodiceBilancio = CType(prvTesteBilancio.Item("Codice"), Integer)
            End If

            ' All four balances use the translation code of the header passed in, not a code from
            ' each found header.
            Bilancio(i) = New DEBilanciRigheRettificate(CurrentEnv.EnvConnLocal.Conn, "CurrentBilancio", CodiceBilancio, CodiceTraduzione)
            ' ImportoRett, taken from the BRR alias, is the only amount copied into the export,
            ' and TipoConto drives the section filters.
            Bilancio(i).FieldsNameList = "BR.BilancioID AS BilancioID, BR.Conto AS Conto, BR.Sottoconto AS Sottoconto, " & _
                "BT.Descrizione AS Descrizione, BT.CodTraduzione, BR.TipoConto,BR.Parametro, BR.Importo AS Importo, " & _
                "BRR.Importo AS ImportoRett, BR.Decimali As Decimali, BR.Somma"
            Bilancio(i).GetTable()
        Next
    End Sub

    Public Sub Esporta(ByVal NomeFile As String)
        Dim NomeTabella As String = ""
        Dim Esito As Boolean = True
        ' Reset drops both rows and columns, so a repeated Esporta rebuilds the table instead of
        ' adding the same columns twice.
        TempTable.Reset()

        CostruisciTabellaTemp()
        PopulateTempTable()

        'Imposto l'ordine dal campo Conto al campo Tipo
        Dim myView As New System.Data.DataView(TempTable, "", "Conto,SottoConto,Tipo", System.Data.DataViewRowState.CurrentRows)

        Dim ColList As String

        ' ColList and strIntestazioni must stay in step, with one label per listed column; with
        ' neither section set, only the three text columns are exported.
        ColList = "Conto,Sottoconto,Descrizione"
        Dim strIntestazioni = "Conto,Sottoconto,Descrizione"
        If SezioneSP Then
            ColList += ",ImportoRettSP1,ImportoRettSP2"
            strIntestazioni &= ",Importo SP - " & descrPeriodi(0) & ", Importo SP - " & descrPeriodi(1)
        End If
        If SezioneCE Then
            ColList += ",ImportoRettCE1,ImportoRettCE2"
            strIntestazioni &= ",Importo CE - " & descrPeriodi(2) & ", Importo CE - " & descrPeriodi(3)
        End If


        Dim etfe As New ToExcelFile()
        ' ToTable copies the rows in the view's sort order.
        etfe.ExportDataTable(myView.ToTable(), ColList,
                                    intDescrizioneBilancio, NomeFile, strIntestazioni)
    End Sub

    ''' <summary>
    ''' These names must match the ones written in PopulateTempTable and listed in Esporta; all four
    ''' amount columns exist whichever sections are chosen.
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
        NewColumn = New System.Data.DataColumn("ImportoRettCE1", GetType(System.Decimal))
        TempTable.Columns.Add(NewColumn)
        NewColumn = New System.Data.DataColumn("ImportoRettCE2", GetType(System.Decimal))
        TempTable.Columns.Add(NewColumn)


    End Sub

    Private Sub PopulateTempTable()
        ' Slot-indexed maps: balance n is matched only on its own section's TipoConto values and
        ' writes into its own amount column.
        Dim sezFiltro() As String = New String(3) {}
        Dim importoFilterField() As String = New String(3) {}
        sezFiltro(0) = "A,P,N,O"
        sezFiltro(1) = "A,P,N,O"
        sezFiltro(2) = "R,C"
        sezFiltro(3) = "R,C"

        importoFilterField(0) = "ImportoRettSP1"
        importoFilterField(1) = "ImportoRettSP2"
        importoFilterField(2) = "ImportoRettCE1"
        importoFilterField(3) = "ImportoRettCE2"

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

        ' Only the first balance decides which accounts appear, so an account that exists only in
        ' other periods is not exported.
        Dim dataRows As DataRow() = Bilancio(0).GetDataTable.Select(aFiltroSezione)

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
            ' Amounts start at zero, so a slot with no matching row shows 0 rather than a blank.
            newRow.Item("ImportoRettSP1") = 0
            newRow.Item("ImportoRettSP2") = 0
            newRow.Item("ImportoRettCE1") = 0
            newRow.Item("ImportoRettCE2") = 0


            TempTable.Rows.Add(newRow)
        Next

        Dim nPeriodo As Integer
        ' For each slot and output row, ImportoRett comes from the first row of that balance with
        ' the same Conto and Sottoconto and a TipoConto in the slot's section; any further matches
        ' are ignored. Example: slot 2 appends (TipoConto='R' OR TipoConto='C'), so a row with
        ' TipoConto A in balance 2 never fills ImportoRettCE1.
        For nPeriodo = 0 To 3
            Dim sourceRow As DataRow
            For Each sourceRow In TempTable.Rows
                Dim filteredRows() As DataRow = Bilancio(nPeriodo).GetDataTable.Select("Conto='" & sourceRow.Item("Conto") & "' AND Sottoconto='" & sourceRow.Item("Sottoconto") & "' AND " & CostruisciFiltroSezioni(sezFiltro(nPeriodo)))
                If filteredRows.Length > 0 Then
                    sourceRow.Item(importoFilterField(nPeriodo)) = filteredRows(0).Item("ImportoRett")
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Turns a comma list into a DataTable filter: "R,C" builds " OR TipoConto='R' OR
    ''' TipoConto='C'" (appending to the unassigned Nothing yields just the right side), and
    ''' Substring(4) strips the leading " OR ", giving (TipoConto='R' OR TipoConto='C'). An empty
    ''' list returns an empty filter.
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
