' Runs formula strings through Analizzatore under the it-IT culture and checks each result and the
' Errore code left behind. Errore describes only the latest Analizza call, so a correct formula
' after failing ones reads NO_ERROR again. xUnit builds a new instance for each test and calls
' Dispose after it. The constructor therefore switches the thread's culture for every test, and
' Dispose puts back the culture captured when the fields were initialised. Funzioni writes Periodi
' rows to the catalogue shared through the Programma collection.
Imports System.Globalization
Imports System.Threading

''' <summary>
''' The formula evaluator behind the balance calculations, in the Italian culture the programs run
''' in (decimal comma, ";" between arguments).
''' </summary>
<Collection("Programma")>
Public Class AnalizzatoreTests
    Implements IDisposable

    Private ReadOnly Prg As Programma
    ''' <summary>
    ''' Field initialisers run before the constructor body, so these hold the culture that was in
    ''' force before the switch to it-IT.
    ''' </summary>
    Private ReadOnly Cultura As CultureInfo = Thread.CurrentThread.CurrentCulture
    Private ReadOnly CulturaUI As CultureInfo = Thread.CurrentThread.CurrentUICulture
    Private ReadOnly Env As AppEnv
    Private ReadOnly Formule As Analizzatore

    Public Sub New(ByVal Prg As Programma)
        Me.Prg = Prg
        Thread.CurrentThread.CurrentCulture = New CultureInfo("it-IT")
        Thread.CurrentThread.CurrentUICulture = New CultureInfo("it-IT")
        Env = Prg.NuovoAppEnv()
        ' The evaluator reads periods and the rounding criterion from this Env, so the tests
        ' change Env to steer it.
        Formule = New Analizzatore(Env)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Thread.CurrentThread.CurrentCulture = Cultura
        Thread.CurrentThread.CurrentUICulture = CulturaUI
    End Sub

    Private Function Calcola(ByVal Formula As String) As Object
        Return Formule.Analizza(Formula)
    End Function

    ''' <summary>
    ''' Worked cases: "2^3^2" is (2^3)^2 = 64, not 2^9 = 512, so ^ groups from the left. "-2^2" is
    ''' (-2)^2 = 4, so unary minus binds tighter than ^. "12,5" parses as 12.5 only because of the
    ''' it-IT culture.
    ''' </summary>
    <Theory>
    <InlineData("1+2*3", 7)>
    <InlineData("10-4-3", 3)>
    <InlineData("2^3^2", 64)>
    <InlineData("-2^2", 4)>
    <InlineData("(1+2)*3", 9)>
    <InlineData("--5", 5)>
    <InlineData("7/2", 3.5)>
    <InlineData("12,5*2", 25)>
    Public Sub Operatori_PrecedenzaEAssociativita(ByVal Formula As String, ByVal Atteso As Double)
        ' InlineData cannot hold Decimal values, so both sides are converted to Decimal before
        ' they are compared.
        Assert.Equal(CDec(Atteso), CDec(Calcola(Formula)))
        Assert.Equal(Analizzatore.ErrorType.NO_ERROR, Formule.Errore)
    End Sub

    <Fact>
    Public Sub Funzioni()
        ' PERIODO('A') and ESERCIZIO('A') need slot A set to a period that exists, here code 102
        ' for December 2024.
        Programma.Esegui(Programma.Catalogo, "DELETE FROM Periodi", "INSERT INTO Periodi (Codice, TipoPeriodo, Mese, Esercizio) VALUES (102, 0, 12, 2024)")
        Env.EnvPeriodi.SetPeriodo(EnvPeriodo.PeriodoA, 12, 2024)

        Assert.Equal(5D, CDec(Calcola("SOMMA(2;3)")))
        Assert.Equal(4D, CDec(Calcola("SEPOSITIVO(4)")))
        Assert.Equal(0D, CDec(Calcola("SEPOSITIVO(-4)")))
        Assert.Equal(-4D, CDec(Calcola("SENEGATIVO(2-6)")))
        Assert.Equal("abcd", Calcola("CONCATENA('ab';'cd')"))
        Assert.Equal(102, CInt(Calcola("PERIODO('A')")))
        Assert.Equal(2024, CInt(Calcola("ESERCIZIO('A')")))

        ' MaggioreUguale05 rounds a half away from zero: 2,5 becomes 3, -2,5 becomes -3, and 1,235
        ' becomes 1,24.
        Env.EnvCriterioArrotondamento = CriterioArrotondamento.MaggioreUguale05
        Assert.Equal(3D, CDec(Calcola("ARROTONDA(2,5;0)")))
        Assert.Equal(-3D, CDec(Calcola("ARROTONDA(-2,5;0)")))
        Assert.Equal(1.24D, CDec(Calcola("ARROTONDA(1,235;2)")))
        ' Maggiore05 rounds up only above one half: 2,5 becomes 2, but 2,51 becomes 3.
        Env.EnvCriterioArrotondamento = CriterioArrotondamento.Maggiore05
        Assert.Equal(2D, CDec(Calcola("ARROTONDA(2,5;0)")))
        Assert.Equal(3D, CDec(Calcola("ARROTONDA(2,51;0)")))
    End Sub

    <Fact>
    Public Sub Errori()
        ' Division by zero returns Nothing, while the argument errors below return 0.
        Assert.Null(Calcola("5/0"))
        Assert.Equal(Analizzatore.ErrorType.DIVIDE_BY_ZERO, Formule.Errore)
        Calcola("PIPPO(1)")
        Assert.Equal(Analizzatore.ErrorType.FUNCTION_NOT_AVAIBLE, Formule.Errore)
        Assert.Equal(0, CInt(Calcola("SEPOSITIVO('x')")))
        Assert.Equal(Analizzatore.ErrorType.TYPE_MISMATCH, Formule.Errore)
        Calcola("CONCATENA('a')")
        Assert.Equal(Analizzatore.ErrorType.TYPE_MISMATCH, Formule.Errore)
        Assert.Equal(0, CInt(Calcola("ARROTONDA(5)")))
        Assert.Equal(Analizzatore.ErrorType.OBJECT_NOT_FOUND, Formule.Errore)
        Assert.Equal(2D, CDec(Calcola("1+1")))
        Assert.Equal(Analizzatore.ErrorType.NO_ERROR, Formule.Errore)
    End Sub

    <Fact>
    Public Sub TotaleCapoConto_ZeroSenzaConti()
        Dim Dati As New DataTable
        Dati.Columns.Add("CodConto", GetType(String))
        Dati.Columns.Add("Importo", GetType(Decimal))
        Dati.Rows.Add("0101", 5D)
        ' The row coded 0101 counts toward account 01, giving 5. Account 02 has no rows, so its
        ' total is 0 rather than Nothing.
        Assert.Equal(5D, BalanceCalculator.TotaleCapoConto(Dati, "Importo", "01", True))
        Assert.Equal(0D, BalanceCalculator.TotaleCapoConto(Dati, "Importo", "02", True))
    End Sub
End Class
