<Collection("Programma")>
Public Class LoginTests
    Private ReadOnly Prg As Programma

    Public Sub New(ByVal Prg As Programma)
        Me.Prg = Prg
    End Sub

    ''' <summary>
    ''' A user with an ACL row for Bilancio.NET logs in and gets the group and the menu of that
    ''' group; a wrong password is refused and clears what the earlier login gave; a user without
    ''' a group for this application logs in with no menu.
    ''' </summary>
    <Fact>
    Public Sub AccessoConcessoERifiutato()
        Programma.Esegui(Programma.Catalogo, "DELETE FROM Utenti", "DELETE FROM Utenti_ACL", "DELETE FROM GruppiMenu", _
                 "INSERT INTO Utenti (UserID, UserName, Password, EntitaLocale) VALUES (7, 'rossi', 'segreta', 'T')", _
                 "INSERT INTO Utenti (UserID, UserName, Password, EntitaLocale) VALUES (8, 'bianchi', 'altra', 'T')", _
                 "INSERT INTO Utenti_ACL (CodApp, UserId, GruppoID, Area) VALUES (27, 7, 2, 'T')", _
                 "INSERT INTO Utenti_ACL (CodApp, UserId, GruppoID, Area) VALUES (3, 8, 1, 'T')", _
                 "INSERT INTO GruppiMenu (CodApp, GruppoID, MenuID) VALUES (27, 2, 1)")
        Dim Env As AppEnv = Prg.NuovoAppEnv()

        Env.EnvLogin.UserName = "rossi"
        Env.EnvLogin.Password = "segreta"
        Env.EnvLogin.GetLogin(Env.EnvConnGlobal.Conn, Env.CodiceApplicazione)
        Assert.Equal(7, Env.EnvUser.UserID)
        Assert.Equal(UserGroup.Power_Users, Env.EnvUser.UserGroup)
        Assert.Equal(1, Env.EnvUser.UserMenu)
        Assert.True(Env.EnvUser.UserArea)

        Env.EnvLogin.Password = "sbagliata"
        Env.EnvLogin.GetLogin(Env.EnvConnGlobal.Conn, Env.CodiceApplicazione)
        Assert.Equal(EnvLoginState.AppClose, CType(Env.EnvLogin.LoginState, EnvLoginState))
        Assert.Equal(-1, Env.EnvLogin.UserMenu)
        Assert.Equal(-1, CInt(Env.EnvLogin.UserGroup))
        Assert.False(Env.EnvLogin.UserArea)

        Env.EnvLogin.UserName = "bianchi"
        Env.EnvLogin.Password = "altra"
        Env.EnvLogin.GetLogin(Env.EnvConnGlobal.Conn, Env.CodiceApplicazione)
        Assert.Equal(8, Env.EnvLogin.LoginState)
        Assert.Equal(-1, Env.EnvLogin.UserMenu)
    End Sub
End Class
