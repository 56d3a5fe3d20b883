''' <summary>
''' The aggregated balance: each rule brings the figures of one company's balance in, weighted by
''' its factor, onto the accounts of the aggregated balance; balances kept in other currencies or
''' with other rounding are refused.
''' </summary>
<Collection("Programma")>
Public Class AggregazioneTests
    ''' <summary>
    ''' The shared Programma fixture, used to build an AppEnv for each of the two companies.
    ''' </summary>
    Private ReadOnly Prg As Programma

    Public Sub New(ByVal Prg As Programma)
        Me.Prg = Prg
    End Sub

    ''' <summary>What the balance screen's Genera button does for a balance of origin 1.</summary>
    Private Function Aggregatore(ByVal Env As AppEnv, ByVal Codice As Integer) As AggregatoreBilanci
        ' Reads the head of the aggregated balance. Its current row becomes BilancioAggregato
        ' below.
        Dim Teste As New AppDBBaseClass.BilanciTeste(Env.EnvConnLocal.Conn, "BilanciTeste")
        Teste.WhereString = "Codice = " & Codice
        Teste.GetTable()
        Dim Regole As New AppDBBaseClass.RegoleAggregazione(Env.EnvConnLocal.Conn, "RegoleAggregazione")
        ' The balance code is bound as parameter 0. CodBilancio > 0 leaves out rules that name no
        ' source balance.
        Regole.WhereString = "BilancioID=? AND CodBilancio>0"
        Regole.Param(0) = Codice
        Regole.GetTable()
        Dim Aggr As New AggregatoreBilanci(Env)
        ' The aggregator is tied to the current company of Env.
        Aggr.CodAzienda = Env.EnvAziende.AziendaCorrente
        Aggr.BilancioAggregato = Teste.GetCurrentRow
        ' Select() with no filter turns every loaded rule into an array of DataRows, in the order
        ' the table holds them.
        Aggr.RegoleAggregazione = Regole.GetDataTable.Select()
        Return Aggr
    End Function

    ''' <summary>Source balances 21 of this company and 22 of the other, generated; aggregated balance 20.</summary>
    Private Function Prepara(ByVal SecondaDivisaAltra As String) As AppEnv
        Dim Db As String = Programma.Database(Programma.Azienda)
        Dim Altro As String = Programma.Database(Programma.AltraAzienda)
        ' Origine is set to 1 only on balance 20, making it the aggregated one, while 21 and 22
        ' are its sources.
        Bilancio.Crea(Db, 20, TipoArrotondamento.Su_Conto, 0, "EUR")
        Programma.Esegui(Db, "UPDATE BilanciTeste SET Origine = 1 WHERE Codice = 20")
        Bilancio.Crea(Db, 21, TipoArrotondamento.Su_Conto, 0, "EUR")
        ' Balance 22 of the other company is the only place the second currency varies. The USD
        ' test relies on this to make exactly one balance incompatible.
        Bilancio.Crea(Altro, 22, TipoArrotondamento.Su_Conto, 0, SecondaDivisaAltra)
        Dim Env As AppEnv = Prg.NuovoAppEnv(Programma.Azienda)
        ' Each source is generated with an AppEnv of its own company, since 22 lives in the other
        ' company's database.
        GeneraBilancioTests.Genera(Env, 21)
        Dim AltroEnv As AppEnv = Prg.NuovoAppEnv(Programma.AltraAzienda)
        GeneraBilancioTests.Genera(AltroEnv, 22)
        ' Two rules for balance 20, with no filter (TipoFiltro 0, Filtro NULL): balance 21 with
        ' factor 1 and balance 22 with factor 0.5. The old rules are deleted first so repeated
        ' runs do not pile up.
        Programma.Esegui(Db, "DELETE FROM RegoleAggregazione WHERE BilancioID = 20",
                   "INSERT INTO RegoleAggregazione (BilancioID, CodAzienda, CodBilancio, TipoFiltro, Filtro, Fattore) VALUES (20, 771, 21, 0, NULL, 1)",
                   "INSERT INTO RegoleAggregazione (BilancioID, CodAzienda, CodBilancio, TipoFiltro, Filtro, Fattore) VALUES (20, 772, 22, 0, NULL, 0.5)")
        Return Env
    End Function

    <Fact>
    Public Sub Aggrega_SommaLeSocietaPesateDalFattore()
        Dim Env As AppEnv = Prepara("EUR")
        Dim Aggr As AggregatoreBilanci = Aggregatore(Env, 20)
        ' 0 leaves the amounts at full size; the second run below sets 3.
        Aggr.RiduzioneCifreImporti = 0

        ' The same flags and columns are used in both runs. Only the first column of the result is
        ' checked; the second stays at 0.00 in every assertion.
        Aggr.AggregaBilanci(True, False, AppDBBaseClass.BilanciTeste.ColonneBilancio.Prima, AppDBBaseClass.BilanciTeste.ColonneBilancio.Seconda, False)

        Dim Db As String = Programma.Database(Programma.Azienda)
        ' 100 + 100 * 0.5 on the sub-account, 300 + 300 * 0.5 on the account.
        Assert.Equal("150.00 0.00", Bilancio.Importi(Db, 20, "10", "001"))
        ' Account 10 000 holds 300 in each source, so 300 × 1 + 300 × 0.5 = 450.
        Assert.Equal("450.00 0.00", Bilancio.Importi(Db, 20, "10", "000"))
        ' 1.50 = x + 0.5x gives x = 1 on 45 001 in each source.
        Assert.Equal("1.50 0.00", Bilancio.Importi(Db, 20, "45", "001"))

        ' Three digits less: thousands.
        Aggr.RiduzioneCifreImporti = 3
        ' The same aggregation, run again on the already filled balance, replaces its amounts. 450
        ' / 1000 = 0.45: the result reflects only the reduction and is not added to the previous
        ' 450.
        Aggr.AggregaBilanci(True, False, AppDBBaseClass.BilanciTeste.ColonneBilancio.Prima, AppDBBaseClass.BilanciTeste.ColonneBilancio.Seconda, False)
        Assert.Equal("0.45 0.00", Bilancio.Importi(Db, 20, "10", "000"))
    End Sub

    <Fact>
    Public Sub Aggrega_RifiutaUnaSocietaInAltraDivisa()
        Dim Env As AppEnv = Prepara("USD")
        Dim Aggr As AggregatoreBilanci = Aggregatore(Env, 20)
        ' The first column alone agrees; that check does not let the second column through.
        Assert.True(Aggr.VerificaParametriBilanci(True, False, AppDBBaseClass.BilanciTeste.ColonneBilancio.Prima, AppDBBaseClass.BilanciTeste.ColonneBilancio.Seconda))
        Assert.Throws(Of ParametriBilanciNonValidiException)(Sub() Aggr.AggregaBilanci(True, True, AppDBBaseClass.BilanciTeste.ColonneBilancio.Prima, AppDBBaseClass.BilanciTeste.ColonneBilancio.Seconda, False))

        ' With both flags on, the check fails. Its reasons are left in Incompatibilita.
        Assert.False(Aggr.VerificaParametriBilanci(True, True, AppDBBaseClass.BilanciTeste.ColonneBilancio.Prima, AppDBBaseClass.BilanciTeste.ColonneBilancio.Seconda))
        Dim Info As InfoIncompatibilita = Aggr.Incompatibilita(0)
        Assert.Equal(InfoIncompatibilita.TipoIncompatibilita.Campo, Info.Tipo)
        Assert.Equal("CodSecondaDivisa", Info.NomeCampo)
        ' The incompatibility carries the head row of the offending source balance, here 22, the
        ' one created in USD.
        Assert.Equal(22, Info.Bilancio("Codice"))
        ' A failed check does not clear the way: aggregating still throws.
        Assert.Throws(Of ParametriBilanciNonValidiException)(Sub() Aggr.AggregaBilanci(True, True, AppDBBaseClass.BilanciTeste.ColonneBilancio.Prima, AppDBBaseClass.BilanciTeste.ColonneBilancio.Seconda, False))
    End Sub

    <Fact>
    Public Sub VerificaConti_RifiutaUnaSocietaConAltriDecimali()
        Dim Env As AppEnv = Prepara("EUR")
        ' Only balance 22 gets first-currency account decimals of 2. This gives it decimals that
        ' differ from the other balances.
        Programma.Esegui(Programma.Database(Programma.AltraAzienda), "UPDATE BilanciTeste SET DecimaliContoPD = 2 WHERE Codice = 22")
        ' VerificaContiBilanci signals the mismatch by throwing, not by returning False.
        Assert.Throws(Of ParametriBilanciNonValidiException)(Sub() Aggregatore(Env, 20).VerificaContiBilanci())
    End Sub

    ''' <summary>
    ''' The detail of an aggregated balance's account: the contribution of each company's balance,
    ''' as the detail screen's Dettaglio button shows it.
    ''' </summary>
    <Fact>
    Public Sub DettaglioAggregato_ContributoDiOgniSocieta()
        Dim Env As AppEnv = Prepara("EUR")
        Dim Aggr As AggregatoreBilanci = Aggregatore(Env, 20)
        ' The balance is aggregated first, so the detail has figures to break down.
        Aggr.AggregaBilanci(True, False, AppDBBaseClass.BilanciTeste.ColonneBilancio.Prima, AppDBBaseClass.BilanciTeste.ColonneBilancio.Seconda, False)
        Dim Main As Form = FinestraPrincipale()
        Dim f As DettaglioBilancio = DettaglioBilancioTests.Apri(Env, Main, 20)

        Dim Righe As New List(Of String)
        ' The handler is registered before the press because the preview opens while the button
        ' runs. Importo is formatted in the invariant culture so the decimal point is always '.'.
        QuandoAperta(Of AppWindows.PreviewForm)(Sub(p)
                                                     Assert.Equal("Conto 10 000 Crediti", p.Text)
                                                     Dim Vista As DevExpress.XtraGrid.Views.Grid.GridView = p.ZoomGrid.GridView2
                                                     For Riga As Integer = 0 To Vista.RowCount - 1
                                                         Righe.Add(Vista.GetRowCellDisplayText(Riga, Vista.Columns("DescBilancio")) & " " & Vista.GetRowCellDisplayText(Riga, Vista.Columns("DescPeriodo")) & " " &
                                                                   CDec(Vista.GetRowCellValue(Riga, Vista.Columns("Importo"))).ToString("0.00", Globalization.CultureInfo.InvariantCulture))
                                                     Next
                                                 End Sub)
        ' The first row is focused both in the view and through Focus, and its caption shows
        ' account 10 000.
        f.ListGrid.MasterView.FocusedRowHandle = 0
        Focus(f.ListGrid, 0)
        Premi(f, "CmdToolBar", Membro(f, "btnDettaglioAggregato"))

        ' There is one row per rule, in rule order. Balance 21 gives 300 × 1 and balance 22 gives
        ' 300 × 0.5 = 150.
        Assert.Equal({"Bilancio 21 2023 Dicembre 300.00", "Bilancio 22 2023 Dicembre 150.00"}, Righe)
        f.Close()
        Main.Close()
    End Sub

    ''' <summary>
    ''' The detail read again for an account that no company's balance has: each rule shows 0, not
    ''' the amount of the account read before.
    ''' </summary>
    <Fact>
    Public Sub DettaglioAggregato_AltroContoSenzaRighe()
        Dim Env As AppEnv = Prepara("EUR")
        ' The detail object is used without any screen and is read twice on the same instance.
        Dim Dettaglio As New DettaglioAggregato(Env, 20)
        Dettaglio.Conto = "10"
        Dettaglio.Sottoconto = "000"
        Dettaglio.SetDettaglio(False, False)
        ' Only the account changes; Sottoconto stays "000". The second read must not keep the 300
        ' and 150 of 10 000.
        Dettaglio.Conto = "99"
        Dettaglio.SetDettaglio(False, False)
        ' Both rules show 0 for account 99.
        Assert.Equal({0D, 0D}, Dettaglio.GetDataTable.Select().Select(Function(r) CDec(r("Importo"))))
    End Sub
End Class
