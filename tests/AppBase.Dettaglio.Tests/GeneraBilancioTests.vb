''' <summary>
''' Generation of a company balance's figures, as the Genera button of the balance screen runs it:
''' the transcoded source figures onto the sub-accounts, the rounding with the balance's criterion,
''' the totals by formula.
''' </summary>
<Collection("Programma")>
Public Class GeneraBilancioTests
    Private ReadOnly Prg As Programma

    Public Sub New(ByVal Prg As Programma)
        Me.Prg = Prg
    End Sub

    ''' <summary>What the balance screen's Genera button does for a balance of origin 0.</summary>
    Friend Shared Sub Genera(ByVal Env As AppEnv, ByVal Codice As Integer)
        Dim Teste As New AppDBBaseClass.BilanciTeste(Env.EnvConnLocal.Conn, "BilanciTeste")
        Teste.WhereString = "Codice = " & Codice
        Teste.GetTable()
        Dim BilSocieta As New BilancioSocietà
        BilSocieta.AppEnv = Env
        BilSocieta.BilancioID = Teste.Item("Codice")
        BilSocieta.CodiceTraduzione = Teste.Item("CodTradDef")
        BilSocieta.TipoArrotondamento = Teste.Item("ArrotondaPD")
        BilSocieta.CifreDecimaliC = Teste.Item("DecimaliContoPD")
        BilSocieta.CifreDecimaliSC = Teste.Item("DecimaliSottocontoPD")
        BilSocieta.AzzeraImporti = False
        BilSocieta.PrelevaIntercompany = IIf(Teste.Item("Intercompany") & "" = "T", True, False)
        BilSocieta.SommaIntercompany = IIf(Teste.Item("SommaIntercompany") & "" = "T", True, False)
        BilSocieta.GeneraPD()
    End Sub

    <Fact>
    Public Sub GeneraPD_ArrotondaSulContoEPareggiaLoStatoPatrimoniale()
        Dim Db As String = Programma.Database(Programma.Azienda)
        Bilancio.Crea(Prg, Db, 1, TipoArrotondamento.Su_Conto, 0, "EUR")
        Dim Env As AppEnv = Prg.NuovoAppEnv(Programma.Azienda)

        Genera(Env, 1)

        ' Sub-accounts rounded to units (half up), accounts as the signed sum of their sub-accounts.
        Assert.Equal("100.00 0.00", Bilancio.Importi(Prg, Db, 1, "10", "001"))
        Assert.Equal("300.00 0.00", Bilancio.Importi(Prg, Db, 1, "10", "000"))
        Assert.Equal("21.00 0.00", Bilancio.Importi(Prg, Db, 1, "30", "002"))
        ' Assets 300 against liabilities 301: the difference of the roundings goes to the debit
        ' rounding row of the balance sheet, the one of the income statement to its credit row.
        Assert.Equal("1.00 0.00", Bilancio.Importi(Prg, Db, 1, "15", "001"))
        Assert.Equal("-1.00 0.00", Bilancio.Importi(Prg, Db, 1, "55", "001"))
        Assert.Equal("301.00 0.00", Bilancio.Importi(Prg, Db, 1, "91", "000"))
        Assert.Equal("301.00 0.00", Bilancio.Importi(Prg, Db, 1, "92", "000"))
        Assert.Equal("20.00 0.00", Bilancio.Importi(Prg, Db, 1, "93", "000"))
    End Sub
End Class
