Imports DorleMex.XtraBars

''' <summary>
''' The start of Bilancio.NET on the SQL Server stand-in: login, the main window and its menu, and
''' the screens of File and Impostazioni that set the program up (settings, companies, periods,
''' users).
''' </summary>
<Collection("Programma")>
Public Class AvvioTests
    Private ReadOnly Prg As Programma

    Public Sub New(ByVal Prg As Programma)
        Me.Prg = Prg
    End Sub

    Private Function FinestraPrincipale(ByVal Env As AppEnv) As Principale
        Dim Principale As New Principale
        Env.ApplContainer = Principale
        Principale.AppEnv = Env
        Principale.Show()
        Application.DoEvents()
        Return Principale
    End Function

    ''' <summary>
    ''' A wrong password is refused and the window stays; the right one opens the main window with
    ''' the bar menu of the user's group (MenuDefs rows of MenuID 1), with the balance commands off
    ''' until a company is chosen.
    ''' </summary>
    <Fact>
    Public Sub Accesso_FinestraPrincipaleConIlMenuDelDatabase()
        Using Risposte As New Schermo
            Dim Licenza As New AppCore.AppCore
            Dim Env As New AppEnv(EnvCodApp.APP_BILANCIO, Prg.Cartella)
            Env.NumeroDBGestiti = Licenza.GetNumeroDBGestiti
            Dim Accesso As New AppBase.Login
            Accesso.AppEnv = Env
            Accesso.Show()
            Schermo.Testo(Accesso, "TextEdit1") = "admin"
            Schermo.Testo(Accesso, "TextEdit2") = "sbagliata"
            Accesso.AcceptButton.PerformClick()
            Application.DoEvents()
            Assert.Equal("Utente o password non validi.", Risposte.Messaggi(0))
            Assert.True(Accesso.Visible)
            Schermo.Testo(Accesso, "TextEdit2") = "admin"
            Accesso.AcceptButton.PerformClick()
            Application.DoEvents()
            Assert.False(Accesso.AppClose)
            Assert.Equal(1, Env.EnvLogin.LoginState)

            Dim Principale As Principale = FinestraPrincipale(Env)
            Try
                Dim Voci As New List(Of String)
                For Each Collegamento As BarItemLink In Principale.BarManager1.Bars(0).ItemLinks
                    Voci.Add(Collegamento.Caption)
                Next
                Assert.Equal("File,Modifica,Bilancio,Impostazioni,?", Join(Voci.ToArray, ","))
                Assert.False(Principale.NewBilancio.Enabled)
                Assert.True(Principale.Stili.Enabled)
            Finally
                Principale.Close()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Configurazione writes changed connection parameters to the Connessione settings.
    ''' </summary>
    <Fact>
    Public Sub Configurazione_ScriveLeImpostazioni()
        Using Risposte As New Schermo
            Dim Principale As Principale = FinestraPrincipale(Prg.Accedi("admin", "admin"))
            Try
                Principale.Comando(6)
                Dim Impostazioni As Form = Application.OpenForms("Configurazione")
                Assert.Equal(Programma.Catalogo, Schermo.Testo(Impostazioni, "TextEdit4"))
                Schermo.Testo(Impostazioni, "TextEdit4") = "AltroArchivio"
                DirectCast(Schermo.Controllo(Impostazioni, "Button1"), Button).PerformClick()
                Application.DoEvents()
                Assert.Equal("AltroArchivio", GetSetting(Programma.Applicazione, "Connessione", "Initial Catalog", ""))
                Assert.Equal(Programma.Server, GetSetting(Programma.Applicazione, "Connessione", "Data Source", ""))
                Assert.Single(Risposte.Messaggi)
            Finally
                SaveSetting(Programma.Applicazione, "Connessione", "Initial Catalog", Programma.Catalogo)
                Principale.Close()
            End Try
        End Using
    End Sub
End Class
