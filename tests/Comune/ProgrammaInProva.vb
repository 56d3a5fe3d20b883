''' <summary>
''' What the fixtures that start Bilancio.NET in the tests have in common: the program's folder
''' Cartella as the current directory, the Connessione settings pointing at the global database Catalogo on the SQL Server
''' stand-in (at the port its setting SQLSERVER_PORT names), the databases made by the sections of
''' the program's own ScriptMSSQL.Sql, and the settings found before put back at the end.
''' </summary>
Public MustInherit Class ProgrammaInProva
    Implements IDisposable

    Public Shared ReadOnly Server As String = "127.0.0.1" & IIf(Environ("SQLSERVER_PORT") = "" OrElse Environ("SQLSERVER_PORT") = "1433", "", "," & Environ("SQLSERVER_PORT"))
    Public Shared ReadOnly Applicazione As String = AppEnv.GetAppName(EnvCodApp.APP_BILANCIO)
    ''' <summary>The folder of the test assembly, with the program's script and files.</summary>
    Public Shared ReadOnly Origine As String = Path.GetDirectoryName(GetType(ProgrammaInProva).Assembly.Location)

    Public ReadOnly Cartella As String
    Private ReadOnly Sezioni() As String
    Private ReadOnly Salvate As New Hashtable
    Private ReadOnly CartellaPrecedente As String

    ''' <summary>Sezioni: the sections of the program's settings that the tests change.</summary>
    Protected Sub New(ByVal Cartella As String, ByVal Catalogo As String, ByVal ParamArray Sezioni() As String)
        Me.Cartella = Cartella
        Me.Sezioni = Sezioni
        For Each Sezione As String In Sezioni
            Salvate(Sezione) = GetAllSettings(Applicazione, Sezione)
        Next
        If Directory.Exists(Cartella) Then Directory.Delete(Cartella, True)
        Directory.CreateDirectory(Cartella)
        CartellaPrecedente = Environment.CurrentDirectory
        Environment.CurrentDirectory = Cartella

        SaveSetting(Applicazione, "Connessione", "Provider", "1")
        SaveSetting(Applicazione, "Connessione", "Data Source", Server)
        SaveSetting(Applicazione, "Connessione", "User ID", "sa")
        SaveSetting(Applicazione, "Connessione", "Password", "sa")
        SaveSetting(Applicazione, "Connessione", "Initial Catalog", Catalogo)
        SaveSetting(Applicazione, "Settings", "EncryptedPwd", "0")
    End Sub

    ''' <summary>
    ''' Runs the sections of the program's ScriptMSSQL.Sql on each database Db, as the program makes
    ''' its databases: the global one by the sections that "Creazione Archivi Base" runs, a company's
    ''' by those that a new company runs.
    ''' </summary>
    Protected Sub Crea(ByVal Sezioni() As String, ByVal ParamArray Db() As String)
        Dim Conn As AppDbConnection = Apri("")
        Dim Esecutore As New ScriptSQL(Cartella)
        For Each Nome As String In Db
            Esecutore.ParamSQL(0, 1) = Nome
            For Each Sezione As String In Sezioni
                Esecutore.ExecuteScriptSQL(Conn, Path.Combine(Origine, "ScriptMSSQL.Sql"), Sezione)
            Next
        Next
        Conn.Close()
    End Sub

    Public Shared Function Apri(ByVal Db As String) As AppDbConnection
        Dim Conn As New AppDbConnection(ProviderSupported.MSSQL)
        Conn.ConnectionString = "Data Source=" & Server & ";User ID=sa;Password=sa;Pooling=false" & IIf(Db = "", "", ";Initial Catalog=" & Db)
        Conn.Open()
        Return Conn
    End Function

    ''' <summary>Runs the statements on the database Db.</summary>
    Public Shared Sub Esegui(ByVal Db As String, ByVal ParamArray Sql() As String)
        Dim Conn As AppDbConnection = Apri(Db)
        Dim Cmd As New AppDbCommand(Conn.ProviderType)
        Cmd.Connection = Conn
        For Each Testo As String In Sql
            Cmd.CommandText = Testo
            Cmd.ExecuteNonQuery()
        Next
        Conn.Close()
    End Sub

    ''' <summary>The first value the query returns on the database Db.</summary>
    Public Shared Function Valore(ByVal Db As String, ByVal Sql As String) As Object
        Dim Conn As AppDbConnection = Apri(Db)
        Dim Cmd As New AppDbCommand(Conn.ProviderType)
        Cmd.Connection = Conn
        Cmd.CommandText = Sql
        Valore = Cmd.ExecuteScalar
        Conn.Close()
    End Function

    ''' <summary>The rows the query returns on the database Db, each as its values joined by spaces.</summary>
    Public Shared Function Righe(ByVal Db As String, ByVal Sql As String) As String()
        Dim Conn As AppDbConnection = Apri(Db)
        Dim Cmd As New AppDbCommand(Conn.ProviderType)
        Cmd.Connection = Conn
        Cmd.CommandText = Sql
        Dim Elenco As New List(Of String)
        Dim Lettore As IDataReader = Cmd.ExecuteReader
        Do While Lettore.Read
            Dim Valori(Lettore.FieldCount - 1) As String
            For i As Integer = 0 To Lettore.FieldCount - 1
                Valori(i) = Convert.ToString(Lettore(i), Globalization.CultureInfo.InvariantCulture)
            Next
            Elenco.Add(Join(Valori, " "))
        Loop
        Lettore.Close()
        Conn.Close()
        Return Elenco.ToArray
    End Function

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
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
