Imports System.Reflection

''' <summary>
''' The program as the tests start it: its folder as the current directory (with the program file
''' NotaUE.NET.exe, whose version AppEnv reads, and Logo.ico), the Connessione settings of
''' Bilancio.NET pointing at the SQL Server stand-in, and the global database made by the sections
''' of the program's ScriptMSSQL.Sql that Creazione Archivi Base runs. Companies made by the tests
''' get the codes from 951 on. The settings found before are put back at the end.
''' </summary>
Public Class Programma
    Implements IDisposable

    Public Shared ReadOnly Server As String = "127.0.0.1" & IIf(Environ("SQLSERVER_PORT") = "" OrElse Environ("SQLSERVER_PORT") = "1433", "", "," & Environ("SQLSERVER_PORT"))
    Public Const Catalogo As String = "AppBaseTests"
    Public Shared ReadOnly Applicazione As String = AppEnv.GetAppName(EnvCodApp.APP_BILANCIO)
    Public Shared ReadOnly Aziende() As String = {"Merger951", "Merger952"}

    Private ReadOnly Sezioni() As String = {"Connessione", "Settings", "Utente"}
    Private ReadOnly Salvate As New Hashtable
    Private ReadOnly CartellaPrecedente As String
    Public Shared ReadOnly Cartella As String = Path.Combine(Path.GetTempPath, "AppBase.Tests")

    Public Sub New()
        For Each Sezione As String In Sezioni
            Salvate(Sezione) = GetAllSettings(Applicazione, Sezione)
        Next
        Dim Origine As String = Path.GetDirectoryName(GetType(Programma).Assembly.Location)
        If Directory.Exists(Cartella) Then Directory.Delete(Cartella, True)
        Directory.CreateDirectory(Cartella)
        File.Copy(GetType(Programma).Assembly.Location, Path.Combine(Cartella, AppEnv.GetExecName(EnvCodApp.APP_BILANCIO)), True)
        File.Copy(Path.Combine(Origine, "Logo.ico"), Path.Combine(Cartella, "Logo.ico"), True)
        CartellaPrecedente = Environment.CurrentDirectory
        Environment.CurrentDirectory = Cartella

        SaveSetting(Applicazione, "Connessione", "Provider", "1")
        SaveSetting(Applicazione, "Connessione", "Data Source", Server)
        SaveSetting(Applicazione, "Connessione", "User ID", "sa")
        SaveSetting(Applicazione, "Connessione", "Password", "sa")
        SaveSetting(Applicazione, "Connessione", "Initial Catalog", Catalogo)
        SaveSetting(Applicazione, "Settings", "EncryptedPwd", "0")

        Dim Script As String = Path.Combine(Origine, "ScriptMSSQL.Sql")
        Dim Conn As AppDbConnection = Apri("")
        Dim Esecutore As New ScriptSQL(Cartella)
        For Each Db As String In Aziende
            Esecutore.ParamSQL(0, 1) = Db
            Esecutore.ExecuteScriptSQL(Conn, Script, "Drop DB Azienda")
        Next
        Esecutore.ParamSQL(0, 1) = Catalogo
        For Each Sezione As String In New String() {"Drop DB Azienda", "Crea DB Azienda", "Crea Tabelle", "Record Rettifiche", "Crea Tabelle Archivi Base", "Record Archivi Base"}
            Esecutore.ExecuteScriptSQL(Conn, Script, Sezione)
        Next
        Conn.Close()
        Dati("UPDATE Contatori SET Valore = 950 WHERE ID = 4", _
             "INSERT INTO Utenti (UserID, UserName, Password, EntitaLocale) VALUES (7, 'rossi', 'segreta', 'T')", _
             "INSERT INTO Utenti_ACL (CodApp, UserId, GruppoID, Area) VALUES (27, 7, 1, 'F')", _
             "INSERT INTO UtentiAziende (UserID, AziendaID) VALUES (7, 951)", _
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
    ''' Runs the statements on the global database.
    ''' </summary>
    Public Shared Sub Dati(ByVal ParamArray Sql() As String)
        Dim Conn As AppDbConnection = Apri(Catalogo)
        Dim Cmd As New AppDbCommand(Conn.ProviderType)
        Cmd.Connection = Conn
        For Each Testo As String In Sql
            Cmd.CommandText = Testo
            Cmd.ExecuteNonQuery()
        Next
        Conn.Close()
    End Sub

    ''' <summary>
    ''' The first value the query returns on the database Db.
    ''' </summary>
    Public Shared Function Valore(ByVal Db As String, ByVal Sql As String) As Object
        Dim Conn As AppDbConnection = Apri(Db)
        Dim Cmd As New AppDbCommand(Conn.ProviderType)
        Cmd.Connection = Conn
        Cmd.CommandText = Sql
        Valore = Cmd.ExecuteScalar
        Conn.Close()
    End Function

    Private Shared Function Apri(ByVal Db As String) As AppDbConnection
        Dim Conn As New AppDbConnection(ProviderSupported.MSSQL)
        Conn.ConnectionString = "Data Source=" & Server & ";User ID=sa;Password=sa;Pooling=false" & IIf(Db = "", "", ";Initial Catalog=" & Db)
        Conn.Open()
        Return Conn
    End Function

    ''' <summary>
    ''' Runs the shared method Scenario of the test class Classe in a process of its own whose
    ''' program folder is this assembly's (see Ospite); fails with what it wrote when it fails.
    ''' </summary>
    Public Shared Sub InProprioProcesso(ByVal Classe As Type, ByVal Scenario As String)
        Dim Bin As String = Path.GetDirectoryName(GetType(Programma).Assembly.Location)
        Dim Avvio As New Diagnostics.ProcessStartInfo("mono", """" & Path.Combine(Bin, "AppBase.Tests.Ospite.exe") & """ """ & _
            GetType(Programma).Assembly.Location & """ " & Classe.FullName & " " & Scenario & " """ & Cartella & """")
        Avvio.UseShellExecute = False
        Avvio.RedirectStandardError = True
        Dim Processo As Diagnostics.Process = Diagnostics.Process.Start(Avvio)
        Dim Errori As String = Processo.StandardError.ReadToEnd
        Processo.WaitForExit()
        Assert.True(Processo.ExitCode = 0, Errori)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.CurrentDirectory = CartellaPrecedente
        For Each Sezione As String In Sezioni
            Try
                DeleteSetting(Applicazione, Sezione)
            Catch
            End Try
            Dim Valori(,) As String = Salvate(Sezione)
            If Valori IsNot Nothing Then
                For i As Integer = 0 To Valori.GetUpperBound(0)
                    SaveSetting(Applicazione, Sezione, Valori(i, 0), Valori(i, 1))
                Next
            End If
        Next
    End Sub
End Class

<CollectionDefinition("Programma")>
Public Class ProgrammaCollection
    Implements ICollectionFixture(Of Programma)
End Class
