''' <summary>
''' The rounding the balance generation applies: the program's criterion on a halfway amount, and
''' a balance without rounding.
''' </summary>
<Collection("Programma")>
Public Class ArrotondamentoTests
    Private ReadOnly Prg As Programma

    Public Sub New(ByVal Prg As Programma)
        Me.Prg = Prg
    End Sub

    <Fact>
    Public Sub Criteri_MezzoPerEccessoOPerDifetto()
        Dim PiuDiMezzo As CriterioArrotondamento = CriterioArrotondamento.Maggiore05
        Dim DaMezzo As CriterioArrotondamento = CriterioArrotondamento.MaggioreUguale05
        Assert.Equal(3D, ArrotondaBilanci.Arrotonda(DaMezzo, 2.5D, 0))
        Assert.Equal(2D, ArrotondaBilanci.Arrotonda(PiuDiMezzo, 2.5D, 0))
        Assert.Equal(3D, ArrotondaBilanci.Arrotonda(PiuDiMezzo, 2.6D, 0))
        Assert.Equal(-3D, ArrotondaBilanci.Arrotonda(DaMezzo, -2.5D, 0))
        Assert.Equal(-2D, ArrotondaBilanci.Arrotonda(PiuDiMezzo, -2.5D, 0))
        Assert.Equal(12.35D, ArrotondaBilanci.Arrotonda(DaMezzo, 12.345D, 2))
        Assert.Equal(12.34D, ArrotondaBilanci.Arrotonda(PiuDiMezzo, 12.345D, 2))
        Assert.Equal(1230D, ArrotondaBilanci.Arrotonda(DaMezzo, 1234D, -1))
    End Sub

    ''' <summary>
    ''' Without rounding the figures stay as transcoded, only the totals by formula take the
    ''' balance's decimals.
    ''' </summary>
    <Fact>
    Public Sub TipiDiArrotondamento_Nessuno()
        Dim Db As String = Programma.Database(Programma.Azienda)
        Dim Env As AppEnv = Prg.NuovoAppEnv(Programma.Azienda)

        Bilancio.Crea(Db, 30, TipoArrotondamento.Nessuno, 0, "EUR")
        GeneraBilancioTests.Genera(Env, 30)
        Assert.Equal("100.40 0.00", Bilancio.Importi(Db, 30, "10", "001"))
        Assert.Equal("300.80 0.00", Bilancio.Importi(Db, 30, "10", "000"))
        Assert.Equal("301.00 0.00", Bilancio.Importi(Db, 30, "91", "000"))
        Assert.Equal("0.00 0.00", Bilancio.Importi(Db, 30, "15", "001"))
    End Sub
End Class
