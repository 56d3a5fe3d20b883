' Exports a balance sheet to a spreadsheet, with one row per account or subaccount showing its
' amount, its enabled adjustments (Dare and Avere) and its adjusted amount. The constructor loads
' everything once: adjusted balance rows, adjustment totals per account and subaccount, the
' balance formulas, and working copies of the account and subaccount rows. Esporta rebuilds
' TempTable on each call and fills it in a fixed order: copy the balance rows, place the profit
' effect, load adjustments and roll them up to accounts, then evaluate the formulas.
' CalcolaFormule feeds each adjustment column into the working tables so the shared
' AnalizzatoreBilancio can compute formula rows from adjustments instead of balance amounts.
Imports ImpExpData

Namespace AppBase
Public Class ExpDettRett
    Private intCodiceBilancio As Integer
    Private intBilancioCorrente As DEBilanciRigheRettificate
    Private intRettifiche As RettifichePerConto
    ''' <summary>
    ''' Working table that Esporta fills and exports; it is reset on every call, so no results carry
    ''' over between exports.
    ''' </summary>
    Private TempTable As New DataTable
    Private TotaliBilancio As AnalizzatoreBilancio
    Private BilanciFormule As AppDBBaseClass.BilanciFormule
    Private KeyFieldsValue(1) As Object
    ''' <summary>
    ''' Working copies whose Importo column CalcolaFormule overwrites with adjustment values before
    ''' each formula pass.
    ''' </summary>
    Private tempRigheConti As DEBilanciConti
    Private tempRigheSConti As DEBilanciSottoconti
    Private intDecimali As Integer
    Private intCodiceTraduzione As Integer
    Private intAziende As AppDBBaseClass.Aziende
    Private intCurrentEnv As AppObject.AppEnv
    Private intDescrizioneBilancio As String
    Public EsportaSottoconti As Boolean = True
    Public EsportaSottocontiValorizzati As Boolean = False
    Public EsportaContiValorizzati As Boolean = False

    ''' <summary>
    ''' All source tables are read here, so later Esporta calls export data as it was at
    ''' construction time.
    ''' </summary>
    Public Sub New(ByRef CurrentEnv As AppObject.AppEnv, ByVal CodiceBilancio As Integer, ByVal CodiceTraduzione As String, ByVal Decimali As Integer, ByVal DescrizioneBilancio As String)

        intCodiceBilancio = CodiceBilancio
        intBilancioCorrente = New DEBilanciRigheRettificate(CurrentEnv.EnvConnLocal.Conn, "CurrentBilancio", CodiceBilancio, CodiceTraduzione)
        intBilancioCorrente.FieldsNameList = "BR.BilancioID AS BilancioID, BR.Conto AS Conto, BR.Sottoconto AS Sottoconto, BT.Descrizione AS Descrizione, BT.CodTraduzione, BR.TipoConto,BR.Parametro, BR.Importo AS Importo, BRR.Importo AS ImportoRett, BR.Decimali As Decimali, BR.Somma"
        intBilancioCorrente.GetTable()
        intRettifiche = New RettifichePerConto(CurrentEnv.EnvConnLocal.Conn, CodiceBilancio)
        intRettifiche.GetTable()
        TotaliBilancio = New AnalizzatoreBilancio(CurrentEnv)

        BilanciFormule = New AppDBBaseClass.BilanciFormule(CurrentEnv.EnvConnLocal.Conn, "FormuleRettifiche", CodiceBilancio, AppDBBaseClass.BilanciFormule.TipoFormula.Conto)
        BilanciFormule.GetTable()

        tempRigheSConti = New DEBilanciSottoconti(CurrentEnv.EnvConnLocal.Conn, "tempSottoConti", CodiceBilancio, CodiceTraduzione)
        tempRigheSConti.GetTable()
        tempRigheConti = New DEBilanciConti(CurrentEnv.EnvConnLocal.Conn, "tempConti", CodiceBilancio, CodiceTraduzione, tempRigheSConti)
        tempRigheConti.GetTable()

        intDecimali = Decimali
        intCodiceTraduzione = CodiceTraduzione
        intCurrentEnv = CurrentEnv
        ' The description is cut to 30 characters and passed to the exporter as the title
        ' argument.
        If DescrizioneBilancio.Length > 30 Then
            intDescrizioneBilancio = DescrizioneBilancio.Substring(0, 30)
        Else
            intDescrizioneBilancio = DescrizioneBilancio
        End If
    End Sub

    Public Sub Esporta(ByVal NomeFile As String)
        Dim NonCreareDoc As Boolean
        Dim FileName As String = ""
        NonCreareDoc = True
        ' Reset drops both columns and rows; without it CostruisciTabellaTemp would try to add the
        ' same columns again on a second export.
        TempTable.Reset()
        CostruisciTabellaTemp()
        PopulateTempTable()
        ' The profit effect is placed before the adjustments are loaded, so it is replaced if its
        ' row matches an adjustment, is an account row ('000') that gets a roll-up, or is the
        ' target of a formula.
        CalcolaEffettoSuUtile()
        CaricaImportiRettifiche()
        ' Subaccounts are removed only after every total is computed, so account roll-ups and
        ' formulas still include them.
        If Not (EsportaSottoconti) Then
            Dim rows As DataRow() = TempTable.Select("Sottoconto<>'000'")
            Dim r As DataRow
            For Each r In rows
                r.Delete()
            Next
            TempTable.AcceptChanges()
        End If

        If Me.EsportaContiValorizzati Then
            ' Account rows are dropped only when all four amounts are zero; a nonzero value in any
            ' one column keeps the row.
            Dim rows As DataRow() = TempTable.Select("Sottoconto='000' AND Importo=0 AND ImportoRett=0 AND RettificheDare=0 AND RettificheAvere=0")
            Dim r As DataRow
            For Each r In rows
                r.Delete()
            Next
            TempTable.AcceptChanges()
        End If

        If Me.EsportaSottocontiValorizzati Then
            Dim rows As DataRow() = TempTable.Select("Sottoconto<>'000' AND Importo=0 AND ImportoRett=0 AND RettificheDare=0 AND RettificheAvere=0")
            Dim r As DataRow
            For Each r In rows
                r.Delete()
            Next
            TempTable.AcceptChanges()
        End If

        Dim Exporter As New ToExcelFile

        ' Only the listed columns are written; the signed working columns intRettificheDare and
        ' intRettificheAvere are left out.
        Exporter.ExportDataTable(TempTable, "Conto,Sottoconto,Descrizione,Importo,RettificheDare,RettificheAvere,ImportoRett", intDescrizioneBilancio, NomeFile, "Conto,Sottoconto,Descrizione,Importo,Rettifiche Dare,Rettifiche Avere,Importo Rettificato")

    End Sub
    Private Sub CostruisciTabellaTemp()
        TempTable.Columns.Add(New DataColumn("Conto", GetType(System.String)))
        TempTable.Columns.Add(New DataColumn("SottoConto", GetType(System.String)))
        TempTable.Columns.Add(New DataColumn("Descrizione", GetType(System.String)))
        TempTable.Columns.Add(New DataColumn("Somma", GetType(System.String)))
        TempTable.Columns.Add(New DataColumn("Parametro", GetType(System.Int32)))
        TempTable.Columns.Add(New DataColumn("Importo", GetType(System.Decimal)))
        TempTable.Columns.Add(New DataColumn("RettificheDare", GetType(System.Decimal)))
        TempTable.Columns.Add(New DataColumn("RettificheAvere", GetType(System.Decimal)))
        ' Signed copies of the adjustments, used only to sum subaccounts into their account row.
        TempTable.Columns.Add(New DataColumn("intRettificheDare", GetType(System.Decimal)))
        TempTable.Columns.Add(New DataColumn("intRettificheAvere", GetType(System.Decimal)))
        TempTable.Columns.Add(New DataColumn("ImportoRett", GetType(System.Decimal)))

    End Sub
    Private Sub PopulateTempTable()
        Dim row As DataRow
        For Each r As DataRow In intBilancioCorrente.GetDataTable.Rows
            row = TempTable.NewRow
            row("Conto") = r("Conto")
            row("SottoConto") = r("SottoConto")
            row("Descrizione") = r("Descrizione")
            row("Somma") = r("Somma")
            row("Parametro") = r("Parametro")
            row("Importo") = r("Importo")
            row("ImportoRett") = r("ImportoRett")
            ' Every adjustment column starts at zero so sums and the zero filters in Esporta
            ' compare numbers rather than DBNull.
            row("intRettificheDare") = 0
            row("intRettificheAvere") = 0
            row("RettificheDare") = 0
            row("RettificheAvere") = 0

            TempTable.Rows.Add(row)
        Next
    End Sub

    ''' <summary>
    ''' Only the first row with Parametro=3 receives the effect, and nothing is written if there is
    ''' none. A value of 150 goes to RettificheAvere; -150 goes to RettificheDare and stays
    ''' negative.
    ''' </summary>
    Private Sub CalcolaEffettoSuUtile()
        Dim EffettoUtile As Decimal = intRettifiche.CalcolaEffettoUtile
        Dim Righe As DataRow()
        Righe = TempTable.Select("Parametro=3")
        If Righe.Length > 0 Then
            If EffettoUtile >= 0 Then
                Righe(0)("RettificheAvere") = EffettoUtile
            Else
                Righe(0)("RettificheDare") = EffettoUtile
            End If
        End If
    End Sub

    Private Sub CaricaImportiRettifiche()
        Dim r As DataRow
        For Each r In intRettifiche.GetDataTable.Rows
            Dim rows As DataRow()
            ' Only the first matching row is updated; an adjustment whose account and subaccount
            ' are not in the balance is ignored.
            rows = TempTable.Select("Conto='" & r("Conto") & "' AND Sottoconto='" & r("Sottoconto") & "'")

            If rows.Length > 0 Then
                rows(0)("RettificheDare") = r("Dare")
                rows(0)("RettificheAvere") = r("Avere")
                ' The sign comes from the row's Somma code. For example, Dare 200 with Somma "-"
                ' gives intRettificheDare -200, while RettificheDare keeps 200.
                rows(0)("intRettificheDare") = r("Dare") * ValoreSegno(rows(0)("Somma"))
                rows(0)("intRettificheAvere") = r("Avere") * ValoreSegno(rows(0)("Somma"))
            End If
        Next
        Dim R1 As DataRow
        Dim RR1() As DataRow
        RR1 = TempTable.Select("Sottoconto='000'")

        If RR1.Length > 0 Then

            For Each R1 In RR1
                ' Each account row is overwritten with the signed sum of its subaccounts,
                ' replacing any value set above. For example, subaccount 001 with Dare 100 and "+"
                ' plus 002 with Dare 40 and "-" give 60. Compute returns DBNull when nothing
                ' matches, so the next line sets 0.
                R1("RettificheDare") = TempTable.Compute("SUM(intRettificheDare)", "Conto='" & R1("Conto") & "' AND Sottoconto<>'000'")
                If IsDBNull(R1("RettificheDare")) Then R1("RettificheDare") = 0

                R1("RettificheAvere") = TempTable.Compute("SUM(intRettificheAvere)", "Conto='" & R1("Conto") & "' AND Sottoconto<>'000'")
                If IsDBNull(R1("RettificheAvere")) Then R1("RettificheAvere") = 0
            Next
        End If
        ' Formulas are evaluated separately for each column, Dare first and then Avere.
        CalcolaFormule("RettificheDare")
        CalcolaFormule("RettificheAvere")

    End Sub


    ''' <summary>
    ''' Any code other than "+", "-" or "0", including an empty string, counts as addition.
    ''' </summary>
    Private Function ValoreSegno(ByVal Segno As String) As Integer
        Select Case Segno
            Case "+" : Return 1
            Case "-" : Return -1
            Case "0" : Return 0
            Case Else : Return 1
        End Select

    End Function
    Private Sub CalcolaFormule(ByVal NomeColonna As String)
        Dim wRigaConto As DataTable
        Dim r As DataRow

        ' The current column value is copied into Importo of the matching account row (Sottoconto
        ' '000') or subaccount row. The analyzer reads FieldName "Importo", so it sees the
        ' adjustments.
        For Each r In TempTable.Rows
            If r("Sottoconto") = "000" Then
                wRigaConto = tempRigheConti.GetDataTable
            Else
                wRigaConto = tempRigheSConti.GetDataTable
            End If
            Dim rows As DataRow()
            rows = wRigaConto.Select("Conto='" & r("Conto") & "' AND Sottoconto='" & r("Sottoconto") & "'")
            If rows.Length > 0 Then
                rows(0)("Importo") = r(NomeColonna)
            End If
        Next


        TotaliBilancio.CodiceBilancio = intCodiceBilancio
        TotaliBilancio.BilanciFormule = BilanciFormule
        TotaliBilancio.RigheConti = tempRigheConti
        TotaliBilancio.RigheSottoConti = tempRigheSConti
        TotaliBilancio.FieldName = "Importo"
        TotaliBilancio.TipoImporto = AppObject.Analizzatore.TipiImporto.PRIMA_DIVISA
        Dim Formula As String
        Dim Conto As String
        Dim Sottoconto As String
        Dim Valore As Decimal

        ' The same formula cursor is walked once per column; without rewinding, the second pass
        ' would find NoMoreRows at once and compute nothing.
        BilanciFormule.MoveToFirst()

        Do While Not BilanciFormule.NoMoreRows
            Formula = BilanciFormule("Formula")
            Conto = BilanciFormule("Conto")
            Sottoconto = BilanciFormule("Sottoconto")
            TotaliBilancio.Analizza(Formula)

            Valore = Risultato()
            Dim rows As DataRow()
            ' A result whose target row is missing from TempTable is discarded. Results are
            ' written only to TempTable, never back to the working tables.
            rows = TempTable.Select("Conto='" & Conto & "' AND Sottoconto='" & Sottoconto & "'")
            If rows.Length > 0 Then
                Dim rr() As DataRow
                ' Decimali is looked up only among the account rows, so subaccount targets, a null
                ' value or a negative value fall back to intDecimali. For example, Decimali -1
                ' rounds to intDecimali places.
                rr = tempRigheConti.GetDataTable.Select("Conto='" & Conto & "' AND Sottoconto='" & Sottoconto & "'")

                If rr.Length > 0 Then
                    rows(0)(NomeColonna) = intCurrentEnv.Arrotonda(intCurrentEnv.EnvCriterioArrotondamento, Valore, IIf((Not CBool(IsDBNull(rr(0)("Decimali")))) AndAlso rr(0)("Decimali") >= 0, rr(0)("Decimali"), intDecimali))
                Else
                    rows(0)(NomeColonna) = intCurrentEnv.Arrotonda(intCurrentEnv.EnvCriterioArrotondamento, Valore, intDecimali)
                End If
            End If
            BilanciFormule.GetNextRow()

        Loop

    End Sub
    ''' <summary>
    ''' Every path returns 0 except a successful conversion when Errore is 0. An error code not
    ''' listed below leaves the function without a Return, which yields the Decimal default of 0.
    ''' </summary>
    Private Function Risultato() As Decimal
        If TotaliBilancio.Errore = 0 Then
            Try
                Return CDec(TotaliBilancio.Risultato)
            Catch
                Return 0
            End Try
        Else
            Select Case TotaliBilancio.Errore
                Case AppObject.Analizzatore.ErrorType.DIVIDE_BY_ZERO
                    'Indica divisione per zero
                    Return 0
                Case AppObject.Analizzatore.ErrorType.OBJECT_NOT_FOUND
                    'Indica che non viene raggiunto un fondo
                    Return 0
                Case AppObject.Analizzatore.ErrorType.TYPE_MISMATCH
                    'Indica che il numero dei decimali viene oversato
                    Return 0
            End Select
        End If
    End Function


    Private Class RettifichePerConto
        Inherits AppDb.AppDbTable
        Private wSelectCmd As AppDb.AppDbCommand
        Private wCalcSQl As AppDb.AppDbCommand
        Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal BilancioID As Integer)
            MyBase.New(DataAdapterConn, "RettifichePerConto")
            wSelectCmd = New AppDb.AppDbCommand(DataAdapterConn.ProviderType)
            wSelectCmd.Connection = DataAdapterConn
            ' Sums Dare and Avere per account and subaccount over this balance's enabled headers
            ' (Abilita='T') whose type belongs to group 5.
            wSelectCmd.CommandText = "SELECT Conto,Sottoconto,SUM(Dare) AS Dare,SUM(Avere) AS Avere FROM (RettificheTeste RT LEFT OUTER JOIN RettificheRighe RR ON RT.BilancioID=RR.BilancioID AND RT.Numero=RR.Numero) INNER JOIN RettificheGruppi RG ON RT.Tipo=RG.Tipo WHERE RT.BilancioID=" & BilancioID & " AND RG.Gruppo=5 AND RT.Abilita='T' GROUP BY Conto,Sottoconto"
            ' Registers the query as the SELECT command that GetTable runs.
            MyBase.SetExternalCommand(AppDb.AppDbTable.AvaiableOperationType.DB_SELECT) = wSelectCmd

            wCalcSQl = New AppDb.AppDbCommand(DataAdapterConn.ProviderType)
            wCalcSQl.Connection = DataAdapterConn
            ' Unlike the query above, this total has no group filter, so it covers every enabled
            ' header of the balance.
            wCalcSQl.CommandText = "SELECT SUM(EffettoSuU) AS TotEffettoUtile FROM RettificheTeste WHERE BilancioID=" & BilancioID & " AND Abilita='T'"
        End Sub
        Public Function GetDataTable() As DataTable
            Return MyBase.GetIntDataTable
        End Function

        Public Function CalcolaEffettoUtile() As Decimal
            Dim Valore As Object
            Valore = wCalcSQl.ExecuteScalar
            ' With no enabled headers, SUM yields DBNull, and the result is 0.
            Return IIf(IsDBNull(Valore), 0, Valore)
        End Function
    End Class

End Class
End Namespace
