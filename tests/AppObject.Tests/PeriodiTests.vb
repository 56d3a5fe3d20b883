<Collection("Programma")>
Public Class PeriodiTests
    Private ReadOnly Prg As Programma

    Public Sub New(ByVal Prg As Programma)
        Me.Prg = Prg
    End Sub

    ''' <summary>
    ''' Periods set by month and year or by code are read back by slot letter, by slot index and
    ''' through the default property; a period not in Periodi and a letter outside A to E read -1.
    ''' </summary>
    <Fact>
    Public Sub PeriodiImpostatiERiletti()
        Programma.Esegui(Programma.Catalogo, "DELETE FROM Periodi", _
                 "INSERT INTO Periodi (Codice, TipoPeriodo, Mese, Esercizio) VALUES (101, 0, 12, 2023)", _
                 "INSERT INTO Periodi (Codice, TipoPeriodo, Mese, Esercizio) VALUES (102, 0, 12, 2024)")
        Dim Periodi As EnvPeriodi = Prg.NuovoAppEnv().EnvPeriodi

        Periodi.SetPeriodo(EnvPeriodo.PeriodoA, 12, 2024)
        Periodi.SetPeriodo(EnvPeriodo.PeriodoB, 101)
        Periodi.SetPeriodo(EnvPeriodo.PeriodoC, 6, 2024)

        Assert.Equal(102, Periodi("A"))
        Assert.Equal(102, Periodi.Periodo(0))
        Assert.Equal(101, Periodi("b"))
        Assert.Equal(12, Periodi.Mese("B"))
        Assert.Equal(2023, Periodi.Esercizio("B"))
        Assert.Equal(-1, Periodi("C"))
        Assert.Equal(6, Periodi.Mese("C"))
        Assert.Equal(-1, Periodi("F"))
        Periodi.GetPeriodo()
        Assert.Equal(102, Periodi.PeriodoID)
        Assert.Equal(2024, Periodi.Esercizio)
    End Sub

    ''' <summary>
    ''' A new period takes its code from counter 5 and ends on the last day of its month, 29
    ''' February in a leap year; one that already exists is not created again.
    ''' </summary>
    <Fact>
    Public Sub NuovoPeriodo_CodiceDalContatoreEFineMese()
        Programma.Esegui(Programma.Catalogo, "DELETE FROM Periodi", "DELETE FROM Contatori", _
                 "INSERT INTO Contatori (ID, Valore, Descrizione) VALUES (5, 200, 'Periodi')")
        Dim Periodi As EnvPeriodi = Prg.NuovoAppEnv().EnvPeriodi

        Assert.Equal(201, Periodi.CreatePeriodo(EnvPeriodo.PeriodoD, 2, 2024))
        Assert.Equal(201, Periodi("D"))
        Assert.Equal(New Date(2024, 2, 29), CDate(Programma.Valore(Programma.Catalogo, "SELECT DataFine FROM Periodi WHERE Codice = 201")))
        Assert.Equal(-1, Periodi.CreatePeriodo(EnvPeriodo.PeriodoE, 2, 2024))
        Assert.Equal(1, CInt(Programma.Valore(Programma.Catalogo, "SELECT COUNT(*) FROM Periodi")))
    End Sub
End Class
