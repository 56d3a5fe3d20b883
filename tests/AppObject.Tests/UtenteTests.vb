''' <summary>
''' Checks that a user configuration saved by one AppEnv of the shared Programma fixture is read
''' back by a new AppEnv. The test first clears Periodi and UtentiConfigurazioni and seeds two
''' periods and a configuration row for user 7. A first session then picks company 5 and alternates
''' periods 102 and 101 over slots A to E before saving for users 7 and 8. A second session loads
''' each user in turn and checks the company, the period codes and the month and year taken from the
''' period rows.
''' </summary>
<Collection("Programma")>
Public Class UtenteTests
    Private ReadOnly Prg As Programma

    Public Sub New(ByVal Prg As Programma)
        Me.Prg = Prg
    End Sub

    ''' <summary>
    ''' The company and the five periods chosen in one session are saved in the user's
    ''' configuration and restored by the next session; a user with no saved configuration gets
    ''' no company and no periods.
    ''' </summary>
    <Fact>
    Public Sub ConfigurazioneSalvataERiletta()
        ' The seeded row for user 7 has AziendaID 0, so the company 5 read back later can only
        ' come from the save in the first session; periods 101 and 102 carry the month and year
        ' the later assertions expect.
        Programma.Esegui(Programma.Catalogo, "DELETE FROM Periodi", "DELETE FROM UtentiConfigurazioni", _
                 "INSERT INTO Periodi (Codice, TipoPeriodo, Mese, Esercizio) VALUES (101, 0, 12, 2023)", _
                 "INSERT INTO Periodi (Codice, TipoPeriodo, Mese, Esercizio) VALUES (102, 0, 6, 2024)", _
                 "INSERT INTO UtentiConfigurazioni (CodApp, UserID, AziendaID) VALUES (27, 7, 0)")

        Dim Sessione As AppEnv = Prg.NuovoAppEnv()
        ' Company and periods are chosen before SetUserConfig, so they are what it writes.
        Sessione.EnvAziende.SetAzienda(5)
        Sessione.EnvPeriodi.SetPeriodo(EnvPeriodo.PeriodoA, 102)
        Sessione.EnvPeriodi.SetPeriodo(EnvPeriodo.PeriodoB, 101)
        Sessione.EnvPeriodi.SetPeriodo(EnvPeriodo.PeriodoC, 102)
        Sessione.EnvPeriodi.SetPeriodo(EnvPeriodo.PeriodoD, 101)
        Sessione.EnvPeriodi.SetPeriodo(EnvPeriodo.PeriodoE, 102)
        Sessione.EnvUser.SetUserConfig(EnvCodApp.APP_BILANCIO, 7)
        Sessione.EnvUser.SetUserConfig(EnvCodApp.APP_BILANCIO, 8)

        Dim Seguente As AppEnv = Prg.NuovoAppEnv()
        Seguente.EnvUser.GetUserConfig(EnvCodApp.APP_BILANCIO, 7)
        Assert.Equal(5, Seguente.EnvAziende.AziendaCorrente)
        ' The slots come back in the order they were set: A=102, B=101, C=102, D=101, E=102.
        Assert.Equal(New Integer() {102, 101, 102, 101, 102}, _
                     New Integer() {Seguente.EnvPeriodi("A"), Seguente.EnvPeriodi("B"), Seguente.EnvPeriodi("C"), Seguente.EnvPeriodi("D"), Seguente.EnvPeriodi("E")})
        ' Slot A holds period 102, seeded as month 6 of 2024; slot B holds 101, month 12 of 2023.
        Assert.Equal(6, Seguente.EnvUser.MeseConfig("A"))
        Assert.Equal(2024, Seguente.EnvUser.EsercizioConfig("A"))
        Assert.Equal(12, Seguente.EnvUser.MeseConfig("B"))
        ' The default property of EnvUser is checked against the year of slot B.
        Assert.Equal(2023, Seguente.EnvUser("B"))

        ' Loading user 8 replaces what was loaded for user 7: -1 stands for no company, no period
        ' and no month.
        Seguente.EnvUser.GetUserConfig(EnvCodApp.APP_BILANCIO, 8)
        Assert.Equal(-1, Seguente.EnvAziende.AziendaCorrente)
        Assert.Equal(-1, Seguente.EnvPeriodi("A"))
        Assert.Equal(-1, Seguente.EnvUser.MeseConfig("C"))
        Assert.Equal(0, CInt(Programma.Valore(Programma.Catalogo, "SELECT COUNT(*) FROM UtentiConfigurazioni WHERE UserID = 8")))
    End Sub
End Class
