''' <summary>
''' The second-currency figures of the balance check: each sub-account converted at the period's
''' rate of its kind, the income statement's exchange difference posted to its row and the result
''' carried to equity, and the balance sheet brought back into balance on its exchange difference row.
''' </summary>
<Collection("Programma")>
Public Class QuadraturaTests
    Private ReadOnly Prg As Programma

    Public Sub New(ByVal Prg As Programma)
        Me.Prg = Prg
    End Sub

    ''' <summary>What the detail screen's Quadratura button sets before GeneraSD.</summary>
    Friend Shared Function Quadratura(ByVal Env As AppEnv, ByVal Codice As Integer) As Quadratura
        Dim Teste As New AppDBBaseClass.BilanciTeste(Env.EnvConnLocal.Conn, "BilanciTeste")
        Teste.WhereString = "Codice = " & Codice
        Teste.GetTable()
        Dim SottoConti As New DEBilanciSottoconti(Env.EnvConnLocal.Conn, "SottoConti", Codice, 1)
        SottoConti.GetTable()
        Dim Conti As New DEBilanciConti(Env.EnvConnLocal.Conn, "Conti", Codice, 1, SottoConti)
        Conti.GetTable()
        Dim q As New Quadratura
        q.AppEnv = Env
        q.PeriodoID = Teste.Item("Periodo")
        q.BilancioID = Codice
        q.CodTraduzione = 1
        q.StrutturaBilancioID = Teste.Item("CodStruttura")
        q.RigheConti = Conti
        q.RigheSottoConti = SottoConti
        q.ParametriRigheBilancio = New ParametriRigheBilancio(Env.EnvConnLocal.Conn, "BilanciRighe_Paramatro", Codice)
        q.CodPrimaDivisa = Teste.Item("CodPrimaDivisa")
        q.TipoArrotondamentoPD = Teste.Item("ArrotondaPD")
        q.CifreDecimaliCPD = Teste.Item("DecimaliContoPD")
        q.CifreDecimaliSCPD = Teste.Item("DecimaliSottoContoPD")
        q.CodSecondaDivisa = Teste.Item("CodSecondaDivisa")
        q.TipoArrotondamentoSD = Teste.Item("ArrotondaSD")
        q.CifreDecimaliCSD = Teste.Item("DecimaliContoSD")
        q.CifreDecimaliSCSD = Teste.Item("DecimaliSottoContoSD")
        Return q
    End Function

    <Fact>
    Public Sub GeneraSD_CambiPerTipoContoEDifferenzeCambio()
        Dim Db As String = Programma.Database(Programma.Azienda)
        Bilancio.Crea(Db, 8, TipoArrotondamento.Su_Conto, 0, "USD")
        Programma.Esegui(Programma.Catalogo, "DELETE FROM Cambi WHERE PeriodoID = 1",
                   "INSERT INTO Cambi (PeriodoID, DivisaID1, DivisaID2, Operatore, CambioAP, CambioN, CambioE, CambioO) VALUES (1, 'EUR', 'USD', '*', 1.1, 1, 1.2, 1)")
        Dim Env As AppEnv = Prg.NuovoAppEnv(Programma.Azienda)
        GeneraBilancioTests.Genera(Env, 8)
        Dim q As Quadratura = Quadratura(Env, 8)

        q.GeneraSD()

        Assert.Equal(1, q.EsitoGeneraSD)
        ' Assets and liabilities at 1.1, equity at 1, income and costs at 1.2.
        Assert.Equal("300.00 330.00", Bilancio.Importi(Db, 8, "10", "000"))
        Assert.Equal("180.00 198.00", Bilancio.Importi(Db, 8, "20", "000"))
        Assert.Equal("60.00 72.00", Bilancio.Importi(Db, 8, "40", "000"))
        ' The result at 1.2 is 24 against 97 - 72 - 1 of the converted rows: 1 goes to the debit
        ' exchange difference of the income statement, and 24 to the profit in equity.
        Assert.Equal("0.00 1.00", Bilancio.Importi(Db, 8, "46", "001"))
        Assert.Equal("20.00 24.00", Bilancio.Importi(Db, 8, "93", "000"))
        Assert.Equal("21.00 24.00", Bilancio.Importi(Db, 8, "30", "002"))
        ' The rounding rows count nothing in the second currency; the balance sheet is evened out
        ' on the credit exchange difference row: 330 against 322.
        Assert.Equal("1.00 0.00", Bilancio.Importi(Db, 8, "15", "001"))
        Assert.Equal("0.00 8.00", Bilancio.Importi(Db, 8, "26", "001"))
        Assert.Equal("301.00 330.00", Bilancio.Importi(Db, 8, "91", "000"))
        Assert.Equal("301.00 330.00", Bilancio.Importi(Db, 8, "92", "000"))
    End Sub

    ''' <summary>
    ''' A manual amount on an account makes the totals recomputed in the first currency, on that
    ''' currency's decimals even when the second currency keeps fewer.
    ''' </summary>
    <Fact>
    Public Sub GeneraSD_VariazioneContoTotaliCoiDecimaliDellaPrimaDivisa()
        Dim Db As String = Programma.Database(Programma.Azienda)
        Bilancio.Crea(Db, 10, TipoArrotondamento.Su_Conto, 2, "EUR")
        Programma.Esegui(Db, "UPDATE BilanciTeste SET DecimaliContoSD = 0, DecimaliSottocontoSD = 0 WHERE Codice = 10")
        Dim Env As AppEnv = Prg.NuovoAppEnv(Programma.Azienda)
        GeneraBilancioTests.Genera(Env, 10)
        Programma.Esegui(Db, "UPDATE BilanciRighe SET RettificaImporto = 181.25 WHERE BilancioID = 10 AND Conto = '20' AND Sottoconto = '000'")

        Quadratura(Env, 10).GeneraSD()

        Assert.Equal("300.80 300.00", Bilancio.Importi(Db, 10, "91", "000"))
    End Sub
End Class
