''' <summary>
''' The program as the tests start it: its folder as the current directory (with the program file
''' NotaUE.NET.exe, whose version AppEnv reads), the Connessione settings of Bilancio.NET pointing at
''' the SQL Server stand-in, the global database and two company databases made by the program's own
''' script. The settings found before are put back at the end.
''' </summary>
Public Class Programma
    Implements IDisposable

    ''' <summary>
    ''' The SQL Server stand-in on this machine, at the port its setting SQLSERVER_PORT names.
    ''' </summary>
    Public Shared ReadOnly Server As String = "127.0.0.1" & IIf(Environ("SQLSERVER_PORT") = "" OrElse Environ("SQLSERVER_PORT") = "1433", "", "," & Environ("SQLSERVER_PORT"))
    Public Const Catalogo As String = "RettificatoTests"
    Public Const Azienda As Integer = 781
    Public Const AltraAzienda As Integer = 782
    Public Shared ReadOnly Applicazione As String = AppEnv.GetAppName(EnvCodApp.APP_BILANCIO)

    Private ReadOnly Sezioni() As String = {"Connessione", "Settings"}
    Private ReadOnly Salvate As New Hashtable
    Private ReadOnly CartellaPrecedente As String
    Public ReadOnly Cartella As String

    Public Sub New()
        For Each Sezione As String In Sezioni
            Salvate(Sezione) = GetAllSettings(Applicazione, Sezione)
        Next
        Cartella = Path.Combine(Path.GetTempPath, "AppBase.Rettificato.Tests")
        Directory.CreateDirectory(Cartella)
        File.Copy(GetType(Programma).Assembly.Location, Path.Combine(Cartella, AppEnv.GetExecName(EnvCodApp.APP_BILANCIO)), True)
        ' The program's folder holds the export template that the Excel export reads.
        Directory.CreateDirectory(Path.Combine(Cartella, "Strutture Base"))
        File.Copy(Path.Combine(Path.GetDirectoryName(GetType(Programma).Assembly.Location), "Strutture Base", "ExcExp02.xls"), Path.Combine(Cartella, "Strutture Base", "ExcExp02.xls"), True)
        CartellaPrecedente = Environment.CurrentDirectory
        Environment.CurrentDirectory = Cartella

        SaveSetting(Applicazione, "Connessione", "Provider", "1")
        SaveSetting(Applicazione, "Connessione", "Data Source", Server)
        SaveSetting(Applicazione, "Connessione", "User ID", "sa")
        SaveSetting(Applicazione, "Connessione", "Password", "sa")
        SaveSetting(Applicazione, "Connessione", "Initial Catalog", Catalogo)
        SaveSetting(Applicazione, "Settings", "EncryptedPwd", "0")

        ' The databases are made as the program makes them: the global one by the sections that
        ' "Creazione Archivi Base" runs, the companies' by those that a new company runs.
        Dim Script As String = Path.Combine(Path.GetDirectoryName(GetType(Programma).Assembly.Location), "ScriptMSSQL.Sql")
        Dim Conn As AppDbConnection = Apri("")
        Dim Esecutore As New ScriptSQL(Cartella)
        For Each Db As String In New String() {Catalogo, Database(Azienda), Database(AltraAzienda)}
            Esecutore.ParamSQL(0, 1) = Db
            For Each Sezione As String In New String() {"Drop DB Azienda", "Crea DB Azienda", "Crea Tabelle", "Record Rettifiche"}
                Esecutore.ExecuteScriptSQL(Conn, Script, Sezione)
            Next
        Next
        Esecutore.ParamSQL(0, 1) = Catalogo
        For Each Sezione As String In New String() {"Crea Tabelle Archivi Base", "Record Archivi Base"}
            Esecutore.ExecuteScriptSQL(Conn, Script, Sezione)
        Next
        Conn.Close()

        Esegui(Catalogo, "INSERT INTO Aziende (Codice, CodAzienda, RagioneSociale, TabellaGlobale) VALUES (781, 'A781', 'Alfa Spa', 'T')",
                         "INSERT INTO Aziende (Codice, CodAzienda, RagioneSociale, TabellaGlobale) VALUES (782, 'A782', 'Beta Srl', 'T')",
                         "INSERT INTO Divise (Codice, Descrizione, NumeroDecimali, TabellaGlobale) VALUES ('USD', 'Dollaro', 2, 'T')",
                         "INSERT INTO Periodi (Codice, TipoPeriodo, Mese, Esercizio, DataFine) VALUES (1, 0, 12, 2023, '2023-12-31')")
    End Sub

    Public Shared Function Database(ByVal Codice As Integer) As String
        Return "Merger" & Codice.ToString.PadLeft(3, "0"c)
    End Function

    ''' <summary>
    ''' A session as the program holds it once a company and a period are chosen: AppEnv for
    ''' Bilancio.NET with the global connection and the company's database open.
    ''' </summary>
    Public Function NuovoAppEnv(ByVal Codice As Integer) As AppEnv
        Dim Env As New AppEnv(EnvCodApp.APP_BILANCIO)
        Env.EnvConnGlobal.EnvConnOpen()
        Env.EnvConnLocal.EnvConnOpen(Database(Codice))
        Env.EnvAziende.SetAzienda(Codice, "Alfa Spa")
        Env.EnvPeriodi.SetPeriodo(0, 1)
        Env.GetAppConfig()
        Env.EnvTabManager.InitializeTabManager()
        Env.Path = Cartella
        Return Env
    End Function

    ''' <summary>
    ''' Runs the statements on the database Db.
    ''' </summary>
    Public Sub Esegui(ByVal Db As String, ByVal ParamArray Sql() As String)
        Dim Conn As AppDbConnection = Apri(Db)
        Dim Cmd As New AppDbCommand(Conn.ProviderType)
        Cmd.Connection = Conn
        For Each Testo As String In Sql
            Cmd.CommandText = Testo
            Cmd.ExecuteNonQuery()
        Next
        Conn.Close()
    End Sub

    ''' <summary>
    ''' The rows the query returns on the database Db, each as its values joined by spaces.
    ''' </summary>
    Public Function Righe(ByVal Db As String, ByVal Sql As String) As String()
        Dim Conn As AppDbConnection = Apri(Db)
        Dim Cmd As New AppDbCommand(Conn.ProviderType)
        Cmd.Connection = Conn
        Cmd.CommandText = Sql
        Dim Lista As New ArrayList
        Dim Lettore As IDataReader = Cmd.ExecuteReader
        Do While Lettore.Read
            Dim Valori As New ArrayList
            For i As Integer = 0 To Lettore.FieldCount - 1
                Valori.Add(Convert.ToString(Lettore(i), Globalization.CultureInfo.InvariantCulture))
            Next
            Lista.Add(Join(Valori.ToArray, " "))
        Loop
        Lettore.Close()
        Conn.Close()
        Return CType(Lista.ToArray(GetType(String)), String())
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
