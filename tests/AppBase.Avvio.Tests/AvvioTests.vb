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

    Private Shared Function FinestraPrincipale(ByVal Env As AppEnv) As Principale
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
            Dim Env As New AppEnv(EnvCodApp.APP_BILANCIO, Programma.Cartella)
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
    ''' The program of version 1.10 logs in on a database that asks for version 1.9 or later.
    ''' </summary>
    <Fact>
    Public Sub Accesso_VersioneSuccessivaAQuellaRichiesta()
        SaveSetting(Programma.Applicazione, "Settings", "Versione", "1.10.0.0")
        Programma.Esegui(Programma.Catalogo, "UPDATE Configurazione SET VersionePRG = '1.9.0.0' WHERE CodApp = 27")
        Try
            Using Risposte As New Schermo
                Programma.Accedi("admin", "admin")
                Assert.Empty(Risposte.Messaggi)
            End Using
        Finally
            Programma.Esegui(Programma.Catalogo, "UPDATE Configurazione SET VersionePRG = NULL WHERE CodApp = 27")
        End Try
    End Sub

    ''' <summary>
    ''' Configurazione writes changed connection parameters to the Connessione settings.
    ''' </summary>
    <Fact>
    Public Sub Configurazione_ScriveLeImpostazioni()
        Using Risposte As New Schermo
            Dim Principale As Principale = FinestraPrincipale(Programma.Accedi("admin", "admin"))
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

    ''' <summary>
    ''' With the licence of the AppCore stand-in (no databases) the companies window offers no New.
    ''' Behind the check, a new company gets its database MergerNNN made by the program's script
    ''' and its documents folder, and the main window can open it; once the licensed number is
    ''' reached the next one is refused.
    ''' </summary>
    <Fact>
    Public Sub Aziende_NuovaAziendaEIlLimiteDellaLicenza()
        Programma.InProprioProcesso(GetType(AvvioTests), "NuovaAzienda")
    End Sub

    Public Shared Sub NuovaAzienda()
        Using Risposte As New Schermo
            Dim Env As AppEnv = Programma.Accedi("admin", "admin")
            Dim Principale As Principale = FinestraPrincipale(Env)
            Try
                Principale.Comando(8)
                Dim Anagrafica As Form = Principale.Figlia("Aziende")
                Assert.False(DirectCast(Schermo.Controllo(Anagrafica, "CmdToolBar"), ToolBar).Buttons(0).Enabled)
                Anagrafica.Close()

                Env.NumeroDBGestiti = 1
                Principale.Comando(8)
                Anagrafica = Principale.Figlia("Aziende")
                Assert.True(DirectCast(Schermo.Controllo(Anagrafica, "CmdToolBar"), ToolBar).Buttons(0).Enabled)
                Schermo.Premi(Anagrafica, "CmdToolBar", 0)
                Assert.Equal("951", Schermo.Testo(Anagrafica, "txtCodAzienda"))
                Schermo.Testo(Anagrafica, "txtRagioneSociale") = "Prova S.p.A."
                Schermo.Premi(Anagrafica, "ConfToolBar", 0)
                Assert.Empty(Risposte.Messaggi)
                Assert.Equal("Prova S.p.A.", Programma.Valore(Programma.Catalogo, "SELECT RagioneSociale FROM Aziende WHERE Codice = 951"))
                Assert.True(CInt(Programma.Valore("Merger951", "SELECT COUNT(*) FROM RettificheTipi")) > 0)
                Assert.True(Directory.Exists(Path.Combine(Path.Combine(Programma.Cartella, "Documenti"), "951")))

                ' The main window offers the new company and choosing it opens its database.
                Principale.Azienda.EditValue = 951
                Schermo.Convalida(Principale.Azienda)
                Assert.Equal(951, Env.EnvAziende.AziendaCorrente)
                Assert.Equal("951", Env.EnvAziende.CodAzienda)
                Assert.Equal(ConnectionState.Open, Env.EnvConnLocal.Conn.State)
                Assert.True(Principale.NewBilancio.Enabled)

                Schermo.Premi(Anagrafica, "CmdToolBar", 0)
                Schermo.Testo(Anagrafica, "txtRagioneSociale") = "Seconda S.r.l."
                Schermo.Premi(Anagrafica, "ConfToolBar", 0)
                Assert.Equal("Il numero di aziende gestite dalla licenza è stato raggiunto: non è possibile crearne altre.", Risposte.Messaggi.Single)
                Assert.Equal(1, CInt(Programma.Valore(Programma.Catalogo, "SELECT COUNT(*) FROM Aziende")))
                Assert.Equal(0, CInt(Programma.Valore("", "SELECT COUNT(*) FROM INFORMATION_SCHEMA.SCHEMATA WHERE SCHEMA_NAME = 'Merger952'")))
            Finally
                Principale.Close()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' A user of the Users group gets the companies window with its commands off.
    ''' </summary>
    <Fact>
    Public Sub Aziende_ComandiSpentiPerGliUtenti()
        Programma.Esegui(Programma.Catalogo, "INSERT INTO Aziende (Codice, CodAzienda, RagioneSociale) VALUES (963, '963', 'Gamma S.p.A.')")
        Using Risposte As New Schermo
            Dim Principale As Principale = FinestraPrincipale(Programma.Accedi("rossi", "segreta"))
            Try
                Principale.Comando(8)
                For Each Pulsante As ToolBarButton In DirectCast(Schermo.Controllo(Principale.Figlia("Aziende"), "CmdToolBar"), ToolBar).Buttons
                    Assert.False(Pulsante.Enabled)
                Next
            Finally
                Principale.Close()
                Programma.Esegui(Programma.Catalogo, "DELETE FROM Aziende WHERE Codice = 963")
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' In the main window, the month and year of period A set those of B and C (a year and two
    ''' earlier) and find the period recorded in Periodi, which the Periodi screen then shows.
    ''' </summary>
    <Fact>
    Public Sub Periodi_MeseEAnnoDelPeriodoA()
        Programma.Esegui(Programma.Catalogo, "DELETE FROM Periodi WHERE Codice = 501", _
                       "INSERT INTO Periodi (Codice, TipoPeriodo, Mese, Esercizio, DataFine) VALUES (501, 0, 12, 2023, '2023-12-31')")
        Using Risposte As New Schermo
            Dim Env As AppEnv = Programma.Accedi("admin", "admin")
            Dim Principale As Principale = FinestraPrincipale(Env)
            Try
                Dim Elenco As Object = Principale.MeseA.Edit.Properties
                Principale.MeseA.EditValue = 12
                Elenco.RaiseCloseUp(Nothing, 12)
                Elenco = Principale.PeriodoA.Edit.Properties
                Principale.PeriodoA.EditValue = 2023
                Elenco.RaiseCloseUp(Nothing, 2023)
                Assert.Equal(2022, CInt(Principale.PeriodoB.EditValue))
                Assert.Equal(2021, CInt(Principale.PeriodoC.EditValue))
                Assert.Equal(501, Env.EnvPeriodi.PeriodoID("A"))
                Assert.Equal(2022, Env.EnvPeriodi.Esercizio("B"))
                Assert.Equal(12, Env.EnvPeriodi.Mese("C"))

                Principale.Comando(14)
                Assert.Equal("2023", Schermo.Testo(Principale.Figlia("Periodi"), "Anno"))
                Assert.Empty(Risposte.Messaggi)
            Finally
                Principale.Close()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' A user added on the Utenti screen takes the next code, goes in its group for this program
    ''' and can log in.
    ''' </summary>
    <Fact>
    Public Sub Utenti_NuovoUtente()
        Using Risposte As New Schermo
            Dim Principale As Principale = FinestraPrincipale(Programma.Accedi("admin", "admin"))
            Try
                Principale.Comando(10)
                Dim Schermata As Form = Principale.Figlia("Utenti")
                Schermo.Premi(Schermata, "CmdToolBar", 0)
                Schermo.Testo(Schermata, "txtUtente") = "bianchi"
                Schermo.Testo(Schermata, "txtPwd") = "nuova"
                Schermo.Scegli(Schermata, "Gruppo", CInt(UserGroup.Users))
                Schermo.Premi(Schermata, "ConfToolBar", 0)
                Assert.Empty(Risposte.Messaggi)
            Finally
                Principale.Close()
            End Try
            Dim Env As AppEnv = Programma.Accedi("bianchi", "nuova")
            Assert.Equal(8, Env.EnvLogin.LoginState)
            Assert.Equal(UserGroup.Users, Env.EnvLogin.UserGroup)
            Assert.Equal(1, CInt(Programma.Valore(Programma.Catalogo, "SELECT COUNT(*) FROM UtentiConfigurazioni WHERE UserID = 8 AND CodApp = 27")))
        End Using
    End Sub

    ''' <summary>
    ''' Every setting-up command of the menu opens its screen.
    ''' </summary>
    <Fact>
    Public Sub Comandi_ApronoLeLoroSchermate()
        Using Risposte As New Schermo
            Dim Principale As Principale = FinestraPrincipale(Programma.Accedi("admin", "admin"))
            Try
                For Each Comando As Integer In New Integer() {2, 5, 7, 9, 13, 15, 16, 28, 99, 100}
                    Principale.Comando(Comando)
                Next
                Dim Aperte As New List(Of String)
                For Each Finestra As Form In Principale.MdiChildren
                    Aperte.Add(Finestra.Name)
                Next
                Aperte.Sort()
                Assert.Equal("AbautBox,AnagraficaDivise,Attributi,Cambi,CambioStorico,InitRestore,ParametriImportazione,SelezionaBackupDB,Stili,TracciatiTeste", Join(Aperte.ToArray, ","))
                Assert.Empty(Risposte.Messaggi)
            Finally
                Principale.Close()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Attributi: Dettaglio on one table attribute and then on another opens the values of each.
    ''' </summary>
    <Fact>
    Public Sub Attributi_ValoriDiDueAttributi()
        Programma.Esegui(Programma.Catalogo, "INSERT INTO Attributi (Codice, CodInterno, Descrizione, Tipo) VALUES (1, 'C', 'Colore', 20)", _
                         "INSERT INTO Attributi (Codice, CodInterno, Descrizione, Tipo) VALUES (2, 'T', 'Taglia', 20)")
        Using Risposte As New Schermo
            Dim Principale As Principale = FinestraPrincipale(Programma.Accedi("admin", "admin"))
            Try
                Principale.Comando(100)
                Dim Attributi As Object = Principale.Figlia("Attributi")
                For Riga As Integer = 0 To 1
                    Attributi.ListGrid.GridView2.FocusedRowHandle = Riga
                    Application.DoEvents()
                    Schermo.Premi(Attributi, "CmdToolBar", DirectCast(Schermo.Controllo(Attributi, "CmdToolBar"), ToolBar).Buttons.Count - 1)
                Next
                Assert.Equal({1, 2}, Principale.MdiChildren.OfType(Of AppBase.AttributiValori).Select(Function(f) f.CodiceAttributo).OrderBy(Function(c) c))
            Finally
                Principale.Close()
                Programma.Esegui(Programma.Catalogo, "DELETE FROM Attributi")
            End Try
        End Using
    End Sub
End Class
