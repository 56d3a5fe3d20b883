' Builds a spreadsheet export of a balance that shows, for each account and subaccount, the
' original amount, the debit and credit adjustments and the adjusted amount, followed by the
' transcoding and adjustment detail lines. The constructor loads every source table once, and
' Esporta then rebuilds an in-memory DataTable in a fixed order: balance rows, effect on profit,
' adjustment totals with formula recalculation, then detail rows. Each row carries a Tipo of "B"
' (balance), "D" (transcoding detail) or "R" (adjustment detail). The final sort on Conto,
' SottoConto, Tipo places each balance row before its detail lines because "B" < "D" < "R".
' Formula accounts are recomputed by pushing the adjustment columns into the temporary account
' tables and evaluating each formula with the balance analyzer.
Imports AppDb
Imports AppDBBaseClass
Imports AppObject
Imports ImpExpData

Namespace AppBase
Public Class ExpDettRettTrasc

    Private intCodiceBilancio As Integer
    Private intBilancioCorrente As DEBilanciRigheRettificate
    Private intRettifiche As RettifichePerConto
    ''' <summary>
    ''' Working table that Esporta rebuilds on each call; it is the only data handed to the
    ''' spreadsheet writer.
    ''' </summary>
    Private TempTable As New DataTable
    Private TotaliBilancio As AnalizzatoreBilancio
    Private BilanciFormule As BilanciFormule
    Private KeyFieldsValue(1) As Object
    Private tempRigheConti As DEBilanciConti
    Private tempRigheSConti As DEBilanciSottoconti
    Private intDecimali As Integer
    Private intCodiceTraduzione As Integer
    Private intAziende As Aziende
    Private intCurrentEnv As AppEnv
    Private intDescrizioneBilancio As String
    Private intTrascodifica As TrascodificaValorizzata
    Private intDettaglioRettifiche As DettaglioRettifiche

    Public EsportaSottoconti As Boolean = True
    Public EsportaSottocontiValorizzati As Boolean = False
    Public EsportaContiValorizzati As Boolean = False

    ''' <summary>
    ''' CodiceTraduzione arrives as a string and is converted with CType several times, so a
    ''' non-numeric value makes construction throw before any table is loaded.
    ''' </summary>
    Public Sub New(ByRef CurrentEnv As AppEnv, ByVal CodiceBilancio As Integer, _
                   ByVal CodiceTraduzione As String, ByVal Decimali As Integer, _
                   ByVal DescrizioneBilancio As String)

        intCodiceBilancio = CodiceBilancio

        intBilancioCorrente = New DEBilanciRigheRettificate _
            (CurrentEnv.EnvConnLocal.Conn, "CurrentBilancio", _
             CodiceBilancio, CType(CodiceTraduzione, Integer))
        intBilancioCorrente.FieldsNameList = "BR.BilancioID AS BilancioID, BR.Conto AS Conto, " & _
                                                     "BR.Sottoconto AS Sottoconto, BT.Descrizione AS Descrizione, BT.CodTraduzione, " & _
                                                     "BR.TipoConto,BR.Parametro, BR.Importo AS Importo, BRR.Importo AS ImportoRett, " & _
                                                     "BR.Decimali As Decimali, " & _
                                                     "BR.Somma"
        intBilancioCorrente.GetTable()

        intRettifiche = New RettifichePerConto(CurrentEnv.EnvConnLocal.Conn, CodiceBilancio)
        intRettifiche.GetTable()


        TotaliBilancio = New AnalizzatoreBilancio(CurrentEnv)
        BilanciFormule = New BilanciFormule _
                (CurrentEnv.EnvConnLocal.Conn, _
                 "FormuleRettifiche", CodiceBilancio, BilanciFormule.TipoFormula.Conto)
        BilanciFormule.GetTable()

        ' The subaccount table is built before the account table because the account table's
        ' constructor receives it.
        tempRigheSConti = New DEBilanciSottoconti(CurrentEnv.EnvConnLocal.Conn, "tempSottoConti", CodiceBilancio, CType(CodiceTraduzione, Integer))
        tempRigheSConti.GetTable()

        tempRigheConti = New DEBilanciConti(CurrentEnv.EnvConnLocal.Conn, "tempConti", CodiceBilancio, CType(CodiceTraduzione, Integer), tempRigheSConti)
        tempRigheConti.GetTable()

        intTrascodifica = New TrascodificaValorizzata(CurrentEnv.EnvConnLocal.Conn, "Trascodifica", CodiceBilancio)
        intTrascodifica.GetTable()

        intDettaglioRettifiche = New DettaglioRettifiche(CurrentEnv.EnvConnLocal.Conn, CodiceBilancio)
        intDettaglioRettifiche.GetTable()

        intDecimali = Decimali
        intCodiceTraduzione = CType(CodiceTraduzione, Integer)
        intCurrentEnv = CurrentEnv

        ' The description becomes the sheet title and is cut to its first 30 characters; a shorter
        ' string is kept unchanged.
        If DescrizioneBilancio.Length > 30 Then
            intDescrizioneBilancio = DescrizioneBilancio.Substring(0, 30)
        Else
            intDescrizioneBilancio = DescrizioneBilancio
        End If
    End Sub

    Public Sub Esporta(ByVal NomeFile As String)
        Dim StringaTip As String = ""
        Dim ContoModificato As Boolean = True
        Dim ContoCorrente As String


        ' Reset drops both rows and columns, so CostruisciTabellaTemp can add its columns again
        ' without a duplicate-column error on a second export.
        TempTable.Reset()

        CostruisciTabellaTemp()

        PopulateTempTable()

        ' Order matters: each later step may overwrite values set by an earlier one on the same
        ' row, and the "D" and "R" rows are added only after the subtotals and formulas, so those
        ' never include detail lines.
        CalcolaEffettoSuUtile()

        CaricaImportiRettifiche()

        CaricaDettaglioTrascodifica()

        CaricaDettaglioRettifiche()

        ' Sorting on Tipo within each account/subaccount puts the "B" row first, then the "D"
        ' transcoding lines, then the "R" adjustment lines.
        Dim SortedView As New DataView(TempTable, "", "Conto,SottoConto,Tipo", DataViewRowState.CurrentRows)

        Dim ToExcel As New ToExcelFile
        ' Only the listed columns are written, so Tipo, Somma, Parametro and the signed helper
        ' columns stay internal; the second list gives the matching headers in the same order.
        ToExcel.ExportDataTable(SortedView.ToTable, "Conto,Sottoconto,Codice,Descrizione,Importo,RettificheDare,RettificheAvere,ImportoRett" _
                                , intDescrizioneBilancio, NomeFile, "Conto,Sottoconto,Codice / N°,Descrizione,Importo,Rettifiche Dare,Rettifiche Avere,Importo Rettificato")
    End Sub
    ''' <summary>
    ''' Columns prefixed "int" hold adjustment amounts multiplied by the row's Somma sign and are
    ''' used only to build account subtotals.
    ''' </summary>
    Private Sub CostruisciTabellaTemp()

        TempTable.Columns.Add(New DataColumn("Tipo", GetType(System.String)))
        TempTable.Columns.Add(New DataColumn("Conto", GetType(System.String)))
        TempTable.Columns.Add(New DataColumn("SottoConto", GetType(System.String)))
        TempTable.Columns.Add(New DataColumn("Codice", GetType(System.String)))
        TempTable.Columns.Add(New DataColumn("Descrizione", GetType(System.String)))
        TempTable.Columns.Add(New DataColumn("Somma", GetType(System.String)))
        TempTable.Columns.Add(New DataColumn("Parametro", GetType(System.Int32)))
        TempTable.Columns.Add(New DataColumn("Importo", GetType(System.Decimal)))
        TempTable.Columns.Add(New DataColumn("RettificheDare", GetType(System.Decimal)))
        TempTable.Columns.Add(New DataColumn("RettificheAvere", GetType(System.Decimal)))
        TempTable.Columns.Add(New DataColumn("intRettificheDare", GetType(System.Decimal)))
        TempTable.Columns.Add(New DataColumn("intRettificheAvere", GetType(System.Decimal)))
        TempTable.Columns.Add(New DataColumn("ImportoRett", GetType(System.Decimal)))

    End Sub

    Private Sub PopulateTempTable()
        Dim NewRow As DataRow
        Dim RowCursor As DataRow


        ' One "B" row per balance line; all adjustment columns start at zero so later sums and
        ' formulas never meet DBNull for these rows.
        For Each RowCursor In intBilancioCorrente.GetDataTable().Rows

            NewRow = TempTable.NewRow

            NewRow("Tipo") = "B"
            NewRow("Conto") = RowCursor("Conto")
            NewRow("SottoConto") = RowCursor("SottoConto")
            NewRow("Descrizione") = RowCursor("Descrizione")
            NewRow("Somma") = RowCursor("Somma")
            NewRow("Parametro") = RowCursor("Parametro")
            NewRow("Importo") = RowCursor("Importo")
            NewRow("ImportoRett") = RowCursor("ImportoRett")
            NewRow("intRettificheDare") = 0
            NewRow("intRettificheAvere") = 0
            NewRow("RettificheDare") = 0
            NewRow("RettificheAvere") = 0

            TempTable.Rows.Add(NewRow)


        Next
    End Sub

    ''' <summary>
    ''' Only the first row whose Parametro is 3 receives the effect on profit: a value of zero or
    ''' more goes to RettificheAvere, a negative value goes to RettificheDare keeping its minus sign
    ''' (e.g. -250 is stored as -250 in Dare). Nothing happens if no such row exists.
    ''' </summary>
    Private Sub CalcolaEffettoSuUtile()
        Dim ValoreEffetto As Decimal = intRettifiche.CalcolaEffettoUtile()
        Dim RowsUtile() As DataRow


        RowsUtile = TempTable.Select("Parametro=3")

        If RowsUtile.Length > 0 Then
            If ValoreEffetto >= 0 Then
                RowsUtile(0)("RettificheAvere") = ValoreEffetto
            Else
                RowsUtile(0)("RettificheDare") = ValoreEffetto
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills the adjustment columns of balance rows, derives each account's subtotal from its
    ''' subaccounts, then recalculates formula rows for Dare and Avere separately.
    ''' </summary>
    Private Sub CaricaImportiRettifiche()
        Dim RigaRettifiche As DataRow
        Dim RowsBox() As DataRow

        For Each RigaRettifiche In intRettifiche.GetDataTable().Rows

            ' Only the first matching row is updated; an adjustment for an account/subaccount with
            ' no balance row is ignored.
            RowsBox = TempTable.Select("Conto='" & RigaRettifiche("Conto") & "' AND Sottoconto='" & RigaRettifiche("Sottoconto") & "'")

            If RowsBox.Length > 0 Then
                RowsBox(0)("RettificheDare") = RigaRettifiche("Dare")
                RowsBox(0)("RettificheAvere") = RigaRettifiche("Avere")
                ' The signed copy follows Somma: "+" keeps the value, "-" negates it, "0" drops
                ' it. E.g. Dare 100 on a "-" subaccount becomes -100 here while RettificheDare
                ' still shows 100.
                RowsBox(0)("intRettificheDare") = RigaRettifiche("Dare") * ValoreSegno(RowsBox(0)("Somma"))
                RowsBox(0)("intRettificheAvere") = RigaRettifiche("Avere") * ValoreSegno(RowsBox(0)("Somma"))
            End If
        Next

        ' Rows with subaccount "000" are account headers; their adjustments are replaced by the
        ' signed sum of the account's other subaccounts, overwriting any value assigned above.
        RowsBox = TempTable.Select("Sottoconto='000'")
        If RowsBox.Length > 0 Then
            For Each RigaRettifiche In RowsBox
                ' Example: subaccounts with signed Dare 100 and -30 give the header 70. With no
                ' subaccounts Compute returns DBNull, which the next check turns into 0.
                RigaRettifiche("RettificheDare") = TempTable.Compute("SUM(intRettificheDare)", "Conto='" & RigaRettifiche("Conto") & "' AND Sottoconto<>'000'")
                If IsDBNull(RigaRettifiche("RettificheDare")) Then
                    RigaRettifiche("RettificheDare") = 0
                End If
                RigaRettifiche("RettificheAvere") = TempTable.Compute("SUM(intRettificheAvere)", "Conto='" & RigaRettifiche("Conto") & "' AND Sottoconto<>'000'")
                If IsDBNull(RigaRettifiche("RettificheAvere")) Then
                    RigaRettifiche("RettificheAvere") = 0
                End If

            Next
        End If
        CalcolaFormule("RettificheDare")
        CalcolaFormule("RettificheAvere")
    End Sub

    ''' <summary>
    ''' Adds one "D" row per transcoding line; these rows carry their own Importo but zero
    ''' adjustments and adjusted amount.
    ''' </summary>
    Private Sub CaricaDettaglioTrascodifica()
        Dim RigaTrascodifica As DataRow
        Dim NewRow As DataRow

        For Each RigaTrascodifica In intTrascodifica.GetDataTable().Rows

            NewRow = TempTable.NewRow

            NewRow("Tipo") = "D"
            NewRow("Conto") = RigaTrascodifica("Conto")
            NewRow("SottoConto") = RigaTrascodifica("SottoConto")
            NewRow("Codice") = RigaTrascodifica("ContoDatiBil")
            ' Lines flagged "T" are headed accounts and are labelled with the code itself instead
            ' of a looked-up description.
            If RigaTrascodifica("CapoConto") = "T" Then
                NewRow("Descrizione") = "Capo Conto: " & RigaTrascodifica("ContoDatiBil")
            Else
                NewRow("Descrizione") = intTrascodifica.GetDescrizioneDatiBilalancio(RigaTrascodifica("ContoDatiBil"))
            End If
            NewRow("Importo") = RigaTrascodifica("Importo")
            NewRow("ImportoRett") = 0
            NewRow("intRettificheDare") = 0
            NewRow("intRettificheAvere") = 0
            NewRow("RettificheDare") = 0
            NewRow("RettificheAvere") = 0

            TempTable.Rows.Add(NewRow)


        Next

    End Sub
    ''' <summary>
    ''' Adds one "R" row per individual adjustment line, showing its number in Codice and its
    ''' Dare/Avere in the visible adjustment columns; amounts are zero so the line reads as
    ''' adjustment only.
    ''' </summary>
    Private Sub CaricaDettaglioRettifiche()
        Dim RigaTrascodifica As DataRow
        Dim NewRow As DataRow


        For Each RigaTrascodifica In intDettaglioRettifiche.GetDataTable.Rows

            NewRow = TempTable.NewRow

            NewRow("Tipo") = "R"
            NewRow("Conto") = RigaTrascodifica("Conto")
            NewRow("SottoConto") = RigaTrascodifica("SottoConto")
            NewRow("Codice") = "n° " & RigaTrascodifica("Numero")
            NewRow("Descrizione") = RigaTrascodifica("Descrizione")
            NewRow("RettificheDare") = RigaTrascodifica("Dare")
            NewRow("RettificheAvere") = RigaTrascodifica("Avere")
            NewRow("Importo") = 0
            NewRow("ImportoRett") = 0
            NewRow("intRettificheDare") = 0
            NewRow("intRettificheAvere") = 0

            TempTable.Rows.Add(NewRow)

        Next
    End Sub

    ''' <summary>
    ''' Maps a Somma flag to a multiplier; any value other than "+", "-" or "0" counts as positive.
    ''' </summary>
    Private Function ValoreSegno(ByVal Segno As String) As Integer
        Select Case Segno
            Case "+"
                Return 1
            Case "-"
                Return -1
            Case "0"
                Return 0
            Case Else
                Return 1
        End Select
    End Function

    ''' <summary>
    ''' Recomputes formula rows for one adjustment column. The column's values are first copied into
    ''' the "Importo" field of the temporary account/subaccount tables, the analyzer is pointed at
    ''' that field, and each formula's result is rounded and written back into the same column of
    ''' TempTable.
    ''' </summary>
    Private Sub CalcolaFormule(ByVal NomeColonna As String)
        Dim wDataTable As DataTable
        Dim wRigaBilancio As DataRow
        Dim wFormula As String
        Dim wConto As String
        Dim wSottoConto As String
        Dim wValoreTemp As Decimal
        Dim RowsBox As DataRow()
        Dim RowsConto As DataRow()

        For Each wRigaBilancio In TempTable.Rows

            ' Headers ("000") map to the account table, everything else to the subaccount table,
            ' matching how the analyzer keeps the two levels apart.
            If wRigaBilancio("Sottoconto") = "000" Then
                wDataTable = tempRigheConti.GetDataTable
            Else
                wDataTable = tempRigheSConti.GetDataTable
            End If

            'PRIMO UPDATE SU CAMPO IMPORTO DEL DATATABLE ORIGIALE
            RowsBox = wDataTable.Select("Conto='" & wRigaBilancio("Conto") & "' AND Sottoconto='" & wRigaBilancio("Sottoconto") & "'")
            If RowsBox.Length > 0 Then
                ' This overwrites the temporary table's own Importo, which is what lets the
                ' analyzer evaluate formulas over adjustments instead of balance amounts.
                RowsBox(0)("Importo") = wRigaBilancio(NomeColonna)
            End If
        Next 'wRigaBilancio

        With TotaliBilancio

            .CodiceBilancio = intCodiceBilancio
            .BilanciFormule = BilanciFormule
            .RigheConti = tempRigheConti
            .RigheSottoConti = tempRigheSConti
            .FieldName = "Importo"
            .TipoImporto = Analizzatore.TipiImporto.PRIMA_DIVISA

        End With

        ' Formulas run in the order the formula table returns them; every formula row is
        ' evaluated, even when no TempTable row matches it.
        BilanciFormule.MoveToFirst()

        Do Until BilanciFormule.NoMoreRows

            wFormula = BilanciFormule("Formula")
            wConto = BilanciFormule("Conto")
            wSottoConto = BilanciFormule("Sottoconto")

            TotaliBilancio.Analizza(wFormula)

            ' Any analyzer error or failure reading the result yields 0, so a broken formula
            ' writes a zero instead of stopping the export.
            wValoreTemp = Risultato()

            RowsBox = TempTable.Select("Conto='" & wConto & "' AND Sottoconto='" & wSottoConto & "'")
            If RowsBox.Length > 0 Then

                ' Decimals are always looked up in the account table, even for a subaccount
                ' formula; without a match the default precision is used.
                wDataTable = tempRigheConti.GetDataTable()

                RowsConto = wDataTable.Select("Conto='" & wConto & "' AND Sottoconto='" & wSottoConto & "'")
                If RowsConto.Length > 0 Then
                    ' The row's Decimali is used unless it is DBNull or negative; e.g. Decimali 2
                    ' rounds to two places, -1 falls back to the precision passed to the
                    ' constructor. OrElse stops the comparison from touching a DBNull value.
                    RowsBox(0)(NomeColonna) = intCurrentEnv.Arrotonda(intCurrentEnv.EnvCriterioArrotondamento, wValoreTemp, IIf(IsDBNull(RowsConto(0)("Decimali")) OrElse RowsConto(0)("Decimali") < 0, intDecimali, RowsConto(0)("Decimali")))
                Else
                    RowsBox(0)(NomeColonna) = intCurrentEnv.Arrotonda(intCurrentEnv.EnvCriterioArrotondamento, wValoreTemp, intDecimali)
                End If
            End If

            BilanciFormule.GetNextRow()

        Loop

    End Sub

    ''' <summary>
    ''' Every error type returns 0, as does an exception while reading the result, so callers cannot
    ''' tell a failed formula from a true zero.
    ''' </summary>
    Private Function Risultato() As Decimal
        If TotaliBilancio.Errore = Analizzatore.ErrorType.NO_ERROR Then
            Try
                Return (TotaliBilancio.Risultato)
            Catch
                Return (0)
            End Try
        Else
            Select Case TotaliBilancio.Errore
                Case Analizzatore.ErrorType.FUNCTION_NOT_AVAIBLE
                    Return (0)
                Case Analizzatore.ErrorType.OBJECT_NOT_FOUND
                    Return (0)
                Case Else
                    Return (0)
            End Select
        End If
    End Function

    ''' <summary>
    ''' Loads adjustment totals per account/subaccount and separately computes the total effect of
    ''' adjustments on profit for one balance.
    ''' </summary>
    Private Class RettifichePerConto
        Inherits AppDb.AppDbTable

        Private wSelectCmd As AppDb.AppDbCommand
        Private wCalcSQl As AppDb.AppDbCommand

        Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal BilancioID As Integer)
            MyBase.New(DataAdapterConn, "RettifichePerConto")

            wSelectCmd = New AppDb.AppDbCommand(DataAdapterConn.ProviderType)
            wSelectCmd.Connection = DataAdapterConn
            ' Totals Dare and Avere per account/subaccount over enabled adjustment headers of this
            ' balance, excluding types 100 and 101 and keeping only types in group 5.
            wSelectCmd.CommandText = _
                "SELECT RR.Conto, RR.Sottoconto, SUM(RR.Dare) AS Dare, SUM(RR.Avere) AS Avere " & _
                "FROM RettificheTeste AS RT LEFT OUTER JOIN RettificheRighe AS RR ON " & _
                "RT.BilancioID = RR.BilancioID AND RT.Numero = RR.Numero " & _
                "INNER JOIN RettificheGruppi AS RG ON RT.Tipo = RG.Tipo " & _
                "WHERE (RT.BilancioID = " & CStr(BilancioID) & ") AND (RT.Tipo <> 100) AND (RT.Tipo <> 101) AND (RG.Gruppo = 5) AND (RT.Abilita = 'T') " & _
                "GROUP BY RR.Conto, RR.Sottoconto"
            SetExternalCommand(AppDb.AppDbTable.AvaiableOperationType.DB_SELECT) = wSelectCmd

            wCalcSQl = New AppDb.AppDbCommand(DataAdapterConn.ProviderType)
            wCalcSQl.Connection = DataAdapterConn
            ' Unlike the select, this sum applies only the balance and enabled filters, so every
            ' enabled adjustment header contributes regardless of type or group.
            wCalcSQl.CommandText = _
                "SELECT SUM(EffettoSuU) AS TotEffettoUtile FROM RettificheTeste " & _
                "WHERE BilancioID=" & CStr(BilancioID) & " AND Abilita='T'"

        End Sub

        Public Function GetDataTable() As DataTable
            GetDataTable = MyBase.GetIntDataTable()
        End Function

        ''' <summary>
        ''' A SUM over no rows gives DBNull, which is returned as 0.
        ''' </summary>
        Public Function CalcolaEffettoUtile() As Decimal
            Dim UtileValue As Object = wCalcSQl.ExecuteScalar
            Return IIf(IsDBNull(UtileValue), 0, UtileValue)
        End Function

    End Class

    ''' <summary>
    ''' Loads the same adjustment lines as RettifichePerConto without grouping, one row per
    ''' adjustment line, ordered by account, subaccount and adjustment number.
    ''' </summary>
    Private Class DettaglioRettifiche
        Inherits AppDb.AppDbTable

        Private wSelectCmd As AppDb.AppDbCommand
        Private wCalcSQl As AppDb.AppDbCommand

        Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal BilancioID As Integer)
            MyBase.New(DataAdapterConn, "DettaglioRettifiche")

            wSelectCmd = New AppDb.AppDbCommand(DataAdapterConn.ProviderType)
            wSelectCmd.Connection = DataAdapterConn
            ' The filters must stay identical to RettifichePerConto's select so the detail lines
            ' add up to the totals shown on the balance rows.
            wSelectCmd.CommandText = _
                "SELECT RR.Conto, RR.Sottoconto, RR.Numero,  RT.Descrizione, RR.Dare, RR.Avere " & _
                "FROM RettificheTeste AS RT LEFT OUTER JOIN RettificheRighe AS RR ON " & _
                "RT.BilancioID = RR.BilancioID AND RT.Numero = RR.Numero " & _
                "INNER JOIN RettificheGruppi AS RG ON RT.Tipo = RG.Tipo " & _
                "WHERE (RT.BilancioID = " & CStr(BilancioID) & ") AND (RT.Tipo <> 100) AND (RT.Tipo <> 101) AND (RG.Gruppo = 5) AND (RT.Abilita = 'T') " & _
                "ORDER BY RR.Conto, RR.Sottoconto, RR.Numero"

            SetExternalCommand(AppDb.AppDbTable.AvaiableOperationType.DB_SELECT) = wSelectCmd

        End Sub

        Public Function GetDataTable() As DataTable
            GetDataTable = MyBase.GetIntDataTable()
        End Function

    End Class

End Class
End Namespace
