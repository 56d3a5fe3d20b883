''' <summary>
''' The program as the tests start it: its folder as the current directory (with Logo.ico), the
''' Connessione settings of
''' Bilancio.NET pointing at the SQL Server stand-in, and the global database made by the sections
''' of the program's ScriptMSSQL.Sql that Creazione Archivi Base runs. Companies made by the tests
''' get the codes from 951 on. The settings found before are put back at the end.
''' </summary>
Public Class Programma
    Inherits ProgrammaInProva

    Public Const Catalogo As String = "AppBaseTests"
    Public Shared ReadOnly Aziende() As String = {"Merger951", "Merger952"}
    Public Shared Shadows ReadOnly Cartella As String = Path.Combine(Path.GetTempPath, "AppBase.Tests")

    Public Sub New()
        MyBase.New(Cartella, Catalogo, "Connessione", "Settings", "Utente")
        File.Copy(Path.Combine(Origine, "Logo.ico"), Path.Combine(Cartella, "Logo.ico"), True)
        Crea(New String() {"Drop DB Azienda"}, Aziende)
        Crea(New String() {"Drop DB Azienda", "Crea DB Azienda", "Crea Tabelle", "Record Rettifiche", "Crea Tabelle Archivi Base", "Record Archivi Base"}, Catalogo)
        Esegui(Catalogo, "UPDATE Contatori SET Valore = 950 WHERE ID = 4", _
             "INSERT INTO Utenti (UserID, UserName, Password, EntitaLocale) VALUES (7, 'rossi', 'segreta', 'T')", _
             "INSERT INTO Utenti_ACL (CodApp, UserId, GruppoID, Area) VALUES (27, 7, 1, 'F')", _
             "UPDATE Contatori SET Valore = 7 WHERE ID = 12")
    End Sub

    ''' <summary>
    ''' A session as Bilancio.NET starts it: AppEnv with the licence read by the AppCore stand-in,
    ''' then the login window with the user's name and password.
    ''' </summary>
    Public Shared Function Accedi(ByVal Utente As String, ByVal Password As String) As AppEnv
        Dim Licenza As New AppCore.AppCore
        Dim Env As New AppEnv(EnvCodApp.APP_BILANCIO, Cartella)
        Env.NumeroDBGestiti = Licenza.GetNumeroDBGestiti
        Env.FonteDatiEsterna = Licenza.GetFonteDatiEsterna
        Dim Accesso As New AppBase.Login
        Accesso.AppEnv = Env
        Accesso.Show()
        Schermo.Testo(Accesso, "TextEdit1") = Utente
        Schermo.Testo(Accesso, "TextEdit2") = Password
        Accesso.AcceptButton.PerformClick()
        Application.DoEvents()
        Assert.False(Accesso.AppClose)
        Return Env
    End Function

    ''' <summary>
    ''' Runs the shared method Scenario of the test class Classe in a process of its own whose
    ''' program folder is this assembly's (see Ospite); fails with what it wrote when it fails.
    ''' </summary>
    Public Shared Sub InProprioProcesso(ByVal Classe As Type, ByVal Scenario As String)
        Dim Avvio As New Diagnostics.ProcessStartInfo("mono", """" & Path.Combine(Origine, "AppBase.Tests.Ospite.exe") & """ """ & _
            GetType(Programma).Assembly.Location & """ " & Classe.FullName & " " & Scenario & " """ & Cartella & """")
        Avvio.UseShellExecute = False
        Avvio.RedirectStandardError = True
        Dim Processo As Diagnostics.Process = Diagnostics.Process.Start(Avvio)
        Dim Errori As String = Processo.StandardError.ReadToEnd
        Processo.WaitForExit()
        Assert.True(Processo.ExitCode = 0, Errori)
    End Sub
End Class

<CollectionDefinition("Programma")>
Public Class ProgrammaCollection
    Implements ICollectionFixture(Of Programma)
End Class
