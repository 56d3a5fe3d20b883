''' <summary>
''' The balance detail screen, opened as the balance screen's Dettaglio button opens it: accounts
''' with their sub-accounts, and the balance check of its Quadratura button.
''' </summary>
<Collection("Programma")>
Public Class DettaglioBilancioTests
    ''' <summary>
    ''' The shared Programma fixture, used to build the company's AppEnv.
    ''' </summary>
    Private ReadOnly Prg As Programma

    Public Sub New(ByVal Prg As Programma)
        Me.Prg = Prg
    End Sub

    ''' <summary>What OpenFormDettaglioBilancio of the balance screen sets before Show.</summary>
    Friend Shared Function Apri(ByVal Env As AppEnv, ByVal Main As Form, ByVal Codice As Integer) As DettaglioBilancio
        ' The detail form takes its setup from the balance head, read by code.
        Dim Teste As New AppDBBaseClass.BilanciTeste(Env.EnvConnLocal.Conn, "BilanciTeste")
        Teste.WhereString = "Codice = " & Codice
        Teste.GetTable()
        Dim f As New DettaglioBilancio(Env.EnvLanguage)
        f.AppEnv = Env
        ' Every head field is copied onto the form before Show, since the form reads them while
        ' loading.
        f.PeriodoID = Teste.Item("Periodo")
        f.BilancioID = Teste.Item("Codice")
        f.StrutturaBilancioID = Teste.Item("CodStruttura")
        f.CodiceTraduzione = Teste.Item("CodTradDef")
        f.OrigineBilancio = Teste.Item("Origine")
        f.Ambito = Teste.Item("Ambito")
        f.CodPrimaDivisa = Teste.Item("CodPrimaDivisa")
        f.TipoArrotondamentoPD = Teste.Item("ArrotondaPD")
        f.CifreDecimaliCPD = Teste.Item("DecimaliContoPD")
        f.CifreDecimaliSCPD = Teste.Item("DecimaliSottoContoPD")
        f.CodSecondaDivisa = Teste.Item("CodSecondaDivisa")
        f.TipoArrotondamentoSD = Teste.Item("ArrotondaSD")
        f.CifreDecimaliCSD = Teste.Item("DecimaliContoSD")
        f.CifreDecimaliSCSD = Teste.Item("DecimaliSottoContoSD")
        f.DivisaPercRif = Teste.Item("DivisaPercRif")
        f.DecimaliPerc = Teste.Item("DecimaliPerc")
        ' Appending "" turns a DBNull into an empty string, so a null BloccaBilancio reads as not
        ' locked. Only "T" locks the balance.
        f.BloccaBilancio = (Teste.Item("BloccaBilancio") & "" = "T")
        f.DescBilancio = Teste.Item("DescBilancio")
        f.MdiParent = Main
        ' Attendi lets the form finish loading before the caller touches its grid.
        f.Show()
        Attendi()
        Return f
    End Function

    <Fact>
    Public Sub Quadratura_GeneraLaSecondaDivisaEMostraLaVerifica()
        Dim Db As String = Programma.Database(Programma.Azienda)
        Bilancio.Crea(Db, 2, TipoArrotondamento.Su_Conto, 0, "EUR")
        Dim Env As AppEnv = Prg.NuovoAppEnv(Programma.Azienda)
        GeneraBilancioTests.Genera(Env, 2)
        Dim Main As Form = FinestraPrincipale()
        Dim f As DettaglioBilancio = Apri(Env, Main, 2)

        ' The master view holds one row per account, Bilancio.Conti in all.
        Assert.Equal(Bilancio.Conti, f.ListGrid.MasterView.RowCount)
        Dim Totali As String = ""
        ' The handler is registered before the press because QuadraturaLayout opens during it. It
        ' reads the totals and whether the congruence field is visible.
        QuandoAperta(Of QuadraturaLayout)(Sub(q)
                                               Totali = Membro(q, "txtTotaleAttivitàPD").Text & " " & Membro(q, "txtTotalePassivitàPD").Text & " " &
                                                        Membro(q, "txtTotaleAttivitàSD").Text & " " & CStr(Membro(q, "txtCongrSPPD").Visible)
                                           End Sub)
        Premi(f, "CmdToolBar", Membro(f, "btnQuadratura"))

        ' Assets and liabilities both 301 in the first currency, assets 301 in the second, and the
        ' congruence field hidden.
        Assert.Equal("301 301 301 False", Totali)
        ' Same currency and rounding in both columns: the second one is a copy of the first.
        Assert.Equal("301.00 301.00", Bilancio.Importi(Db, 2, "91", "000"))
        f.Close()
        Main.Close()
    End Sub

    <Fact>
    Public Sub Percentuali_CalcolateConLeFormuleDelBilancio()
        ' Balance 6 is generated with the same setup as balance 2 of the test above.
        Dim Db As String = Programma.Database(Programma.Azienda)
        Bilancio.Crea(Db, 6, TipoArrotondamento.Su_Conto, 0, "EUR")
        ' Costs as a percentage of revenues.
        Programma.Esegui(Db, "INSERT INTO BilanciFormule (BilancioID, Conto, SottoConto, Tipo, Formula) VALUES (6, '40', '000', 2, 'CONTO(''40'')/CONTO(''50'')*100')")
        Dim Env As AppEnv = Prg.NuovoAppEnv(Programma.Azienda)
        GeneraBilancioTests.Genera(Env, 6)
        Dim Main As Form = FinestraPrincipale()
        Dim f As DettaglioBilancio = Apri(Env, Main, 6)

        ' The parameters window is answered with 2 decimals and OK as soon as it opens.
        QuandoAperta(Of ParametriPercentuale)(Sub(p)
                                                   p.Decimali = 2
                                                   CType(Membro(p, "btnOK"), Button).PerformClick()
                                               End Sub)
        Premi(f, "CmdToolBar", Membro(f, "btnPercentuale"))

        ' 60 / 81 * 100, rounded to the two decimals chosen.
        Assert.Equal({"74.07"}, Programma.Righe(Db, "SELECT CAST(Percentuale AS DECIMAL(19,2)) FROM BilanciRighe WHERE BilancioID = 6 AND Conto = '40' AND Sottoconto = '000'"))
        f.Close()
        Main.Close()
    End Sub

    ''' <summary>
    ''' A manual amount given to an account in the account changes window replaces the one worked
    ''' out, and the totals the check recomputes take it in.
    ''' </summary>
    <Fact>
    Public Sub VariazioneConto_EntraNellaQuadratura()
        Dim Db As String = Programma.Database(Programma.Azienda)
        Bilancio.Crea(Db, 7, TipoArrotondamento.Su_Conto, 0, "EUR")
        Dim Env As AppEnv = Prg.NuovoAppEnv(Programma.Azienda)
        GeneraBilancioTests.Genera(Env, 7)
        Dim Main As Form = FinestraPrincipale()
        Dim f As DettaglioBilancio = Apri(Env, Main, 7)

        ' Handle 3 is the fourth account row. The changes window then opens on account 20, as its
        ' caption shows.
        f.ListGrid.MasterView.FocusedRowHandle = 3
        Clicca(Membro(f, "MenuItem1"))
        ' Single requires the menu item to have opened exactly one changes window among the MDI
        ' children.
        Dim v As VariazioniConto = Main.MdiChildren.OfType(Of VariazioniConto).Single
        Assert.Equal("Variazioni Conto 20", v.Text)
        Dim Conti As DataTable = CType(Membro(v, "prvVariazioni"), DEVariazioneConti).GetDataTable
        Assert.Equal({"20"}, From r As DataRow In Conti.Rows Select CStr(r("Conto")))
        ' The manual amount goes into RettificaImporto and is written to the database only by
        ' Salva.
        Conti.Rows(0)("RettificaImporto") = 181
        CType(Membro(v, "btnSalva"), Button).PerformClick()
        v.Close()
        Assert.Equal({"181.00"}, Programma.Righe(Db, "SELECT CAST(RettificaImporto AS DECIMAL(19,2)) FROM BilanciRighe WHERE BilancioID = 7 AND Conto = '20' AND Sottoconto = '000'"))

        ' An empty handler: only the totals recomputed by the check are asserted, not the window.
        QuandoAperta(Of QuadraturaLayout)(Sub(q) Return)
        Premi(f, "CmdToolBar", Membro(f, "btnQuadratura"))
        ' The manual 181 now stands in both columns of 20 000.
        Assert.Equal("181.00 181.00", Bilancio.Importi(Db, 7, "20", "000"))
        ' The liabilities total is 302, one more than the 301 of the same balance untouched in the
        ' Quadratura test. So 20 000 had been worked out at 180, and the +1 of the change flows
        ' into the total.
        Assert.Equal("302.00 302.00", Bilancio.Importi(Db, 7, "92", "000"))
        f.Close()
        Main.Close()
    End Sub
End Class
