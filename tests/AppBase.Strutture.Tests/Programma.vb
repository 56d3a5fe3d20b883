''' <summary>
''' The program as the tests start it: the Connessione settings of Bilancio.NET pointing at the SQL
''' Server stand-in, the global database made by the program's own script (the sections that
''' "Creazione Archivi Base" runs) and a session logged in as the script's administrator. The settings found before are put back at the end.
''' </summary>
Public Class Programma
    Implements IDisposable

    ''' <summary>
    ''' The SQL Server stand-in on this machine, at the port its setting SQLSERVER_PORT names.
    ''' </summary>
    Public Shared ReadOnly Server As String = "127.0.0.1" & IIf(Environ("SQLSERVER_PORT") = "" OrElse Environ("SQLSERVER_PORT") = "1433", "", "," & Environ("SQLSERVER_PORT"))
    Public Const Catalogo As String = "StruttureTests"
    Public Shared ReadOnly Applicazione As String = AppEnv.GetAppName(EnvCodApp.APP_BILANCIO)

    Private ReadOnly Sezioni() As String = {"Connessione", "Settings"}
    Private ReadOnly Salvate As New Hashtable
    Public ReadOnly Cartella As String
    Private ReadOnly CartellaPrecedente As String
    Public ReadOnly Env As AppEnv

    Public Sub New()
        For Each Sezione As String In Sezioni
            Salvate(Sezione) = GetAllSettings(Applicazione, Sezione)
        Next
        Cartella = Path.Combine(Path.GetTempPath, "AppBase.Strutture.Tests")
        Directory.CreateDirectory(Cartella)
        ' The session reads the version of the program file in the current folder, the main window
        ' its icon.
        File.Copy(GetType(Programma).Assembly.Location, Path.Combine(Cartella, AppEnv.GetExecName(EnvCodApp.APP_BILANCIO)), True)
        File.Copy(Path.Combine(Path.GetDirectoryName(GetType(Programma).Assembly.Location), "Logo.ico"), Path.Combine(Cartella, "Logo.ico"), True)
        CartellaPrecedente = Environment.CurrentDirectory
        Environment.CurrentDirectory = Cartella
        SaveSetting(Applicazione, "Connessione", "Provider", "1")
        SaveSetting(Applicazione, "Connessione", "Data Source", Server)
        SaveSetting(Applicazione, "Connessione", "User ID", "sa")
        SaveSetting(Applicazione, "Connessione", "Password", "sa")
        SaveSetting(Applicazione, "Connessione", "Initial Catalog", Catalogo)
        SaveSetting(Applicazione, "Settings", "EncryptedPwd", "0")

        Dim Script As String = Path.Combine(Path.GetDirectoryName(GetType(Programma).Assembly.Location), "ScriptMSSQL.Sql")
        Dim Conn As AppDbConnection = Apri("")
        Dim Esecutore As New ScriptSQL(Cartella)
        Esecutore.ParamSQL(0, 1) = Catalogo
        For Each Sezione As String In New String() {"Drop DB Azienda", "Crea DB Azienda", "Crea Tabelle", "Record Rettifiche", "Crea Tabelle Archivi Base", "Record Archivi Base"}
            Esecutore.ExecuteScriptSQL(Conn, Script, Sezione)
        Next
        Conn.Close()

        Env = New AppEnv(EnvCodApp.APP_BILANCIO)
        Env.EnvConnGlobal.EnvConnOpen()
        Env.EnvLogin.UserName = "admin"
        Env.EnvLogin.Password = "admin"
        Env.EnvLogin.GetLogin(Env.EnvConnGlobal.Conn, Env.CodiceApplicazione)
    End Sub

    ''' <summary>
    ''' Runs the statements on the global database.
    ''' </summary>
    Public Sub Dati(ByVal ParamArray Sql() As String)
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
    ''' The rows the query returns on the global database, each as its values joined by spaces.
    ''' </summary>
    Public Function Righe(ByVal Sql As String) As String()
        Dim Conn As AppDbConnection = Apri(Catalogo)
        Dim Cmd As New AppDbCommand(Conn.ProviderType)
        Cmd.Connection = Conn
        Cmd.CommandText = Sql
        Dim Lista As New List(Of String)
        Dim Lettore As IDataReader = Cmd.ExecuteReader
        Do While Lettore.Read
            Dim Valori As New List(Of String)
            For i As Integer = 0 To Lettore.FieldCount - 1
                Valori.Add(Convert.ToString(Lettore(i), Globalization.CultureInfo.InvariantCulture))
            Next
            Lista.Add(String.Join(" ", Valori))
        Loop
        Lettore.Close()
        Conn.Close()
        Return Lista.ToArray
    End Function

    Private Function Apri(ByVal Db As String) As AppDbConnection
        Dim Conn As New AppDbConnection(ProviderSupported.MSSQL)
        Conn.ConnectionString = "Data Source=" & Server & ";User ID=sa;Password=sa" & IIf(Db = "", "", ";Initial Catalog=" & Db)
        Conn.Open()
        Return Conn
    End Function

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

''' <summary>
''' A test of the screens: the main window whose menu commands open them, made on the thread of
''' the test (the windows of a thread live on its message loop), and the guard on the message boxes.
''' </summary>
Public MustInherit Class Prova
    Implements IDisposable

    Protected ReadOnly Prg As Programma
    Protected ReadOnly Principale As Principale

    Protected Sub New(ByVal Prg As Programma)
        Me.Prg = Prg
        Inattesi.Clear()
        Principale = New Principale
        Prg.Env.ApplContainer = Principale
        Principale.AppEnv = Prg.Env
        Principale.Show()
        Application.DoEvents()
        Sorveglia()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f As Form In Principale.MdiChildren
            f.Close()
        Next
        Principale.Close()
        FineSorveglianza()
    End Sub
End Class
