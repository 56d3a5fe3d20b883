''' <summary>
''' The program as the tests start it: its folder as the current directory (with the program file
''' NotaUE.NET.exe, whose version AppEnv reads), the Connessione settings of Bilancio.NET pointing at
''' the SQL Server stand-in, a global database with the tables the tests use and a company database
''' Merger404. The settings found before are put back at the end.
''' </summary>
Public Class Programma
    Implements IDisposable

    ''' <summary>
    ''' The SQL Server stand-in on this machine, at the port its setting SQLSERVER_PORT names.
    ''' </summary>
    Public Shared ReadOnly Server As String = "127.0.0.1" & IIf(Environ("SQLSERVER_PORT") = "" OrElse Environ("SQLSERVER_PORT") = "1433", "", "," & Environ("SQLSERVER_PORT"))
    Public Const Catalogo As String = "AppObjectTests"
    Public Const Azienda As String = "Merger404"
    Public Shared ReadOnly Applicazione As String = AppEnv.GetAppName(EnvCodApp.APP_BILANCIO)

    Private ReadOnly Sezioni() As String = {"Connessione", "Settings"}
    Private ReadOnly Salvate As New Hashtable
    Private ReadOnly CartellaPrecedente As String
    Public ReadOnly Cartella As String

    Private Shared ReadOnly Tabelle() As String = { _
        "CREATE TABLE Utenti (UserID int NOT NULL, UserName nvarchar(50) NULL, Password nvarchar(50) NULL, EntitaLocale char(1) NULL, CONSTRAINT PK_Utenti PRIMARY KEY (UserID))", _
        "CREATE TABLE Utenti_ACL (CodApp int NOT NULL, UserId int NOT NULL, GruppoID int NULL, Area char(1) NULL, CONSTRAINT PK_Utenti_ACL PRIMARY KEY (CodApp, UserId))", _
        "CREATE TABLE GruppiMenu (CodApp int NOT NULL, GruppoID int NOT NULL, MenuID int NULL, CONSTRAINT PK_GruppiMenu PRIMARY KEY (CodApp, GruppoID))", _
        "CREATE TABLE Menu (MenuID int NOT NULL, MenuItem int NOT NULL, ItemParent int NULL, ItemType int NULL, Name varchar(50) NULL, MenuCaption nvarchar(100) NULL, MenuItemOrder int NULL, Enabled char(1) NULL, BeginGroup char(1) NULL, CONSTRAINT PK_Menu PRIMARY KEY (MenuID, MenuItem))", _
        "CREATE TABLE Periodi (Codice int NOT NULL, TipoPeriodo int NULL, Mese smallint NULL, Esercizio smallint NULL, DataFine datetime NULL, CONSTRAINT PK_Periodi PRIMARY KEY (Codice))", _
        "CREATE TABLE Contatori (ID int NOT NULL, Valore int NULL, Descrizione nvarchar(100) NULL, CONSTRAINT PK_Contatori PRIMARY KEY (ID))", _
        "CREATE TABLE UtentiConfigurazioni (CodApp int NOT NULL, UserID int NOT NULL, HoldingID int NULL, AziendaID int NULL, PeriodoA int NULL, MeseA int NULL, EsercizioA int NULL, PeriodoB int NULL, MeseB int NULL, EsercizioB int NULL, PeriodoC int NULL, MeseC int NULL, EsercizioC int NULL, PeriodoD int NULL, PeriodoE int NULL, CONSTRAINT PK_UtentiConfigurazioni PRIMARY KEY (CodApp, UserID))", _
        "CREATE TABLE Aziende (Codice int NOT NULL, CodAzienda nvarchar(20) NULL, RagioneSociale nvarchar(100) NULL, CodiceEsterno nvarchar(50) NULL, CapitaleSociale decimal(19,5) NULL, Quote int NULL, ValoreNominale decimal(19,5) NULL, TabellaGlobale char(1) NULL, EntitaLocale char(1) NULL, CONSTRAINT PK_Aziende PRIMARY KEY (Codice))"}

    Public Sub New()
        For Each Sezione As String In Sezioni
            Salvate(Sezione) = GetAllSettings(Applicazione, Sezione)
        Next
        Cartella = Path.Combine(Path.GetTempPath, "AppObject.Tests")
        Directory.CreateDirectory(Cartella)
        File.Copy(GetType(Programma).Assembly.Location, Path.Combine(Cartella, AppEnv.GetExecName(EnvCodApp.APP_BILANCIO)), True)
        CartellaPrecedente = Environment.CurrentDirectory
        Environment.CurrentDirectory = Cartella

        SaveSetting(Applicazione, "Connessione", "Provider", "1")
        SaveSetting(Applicazione, "Connessione", "Data Source", Server)
        SaveSetting(Applicazione, "Connessione", "User ID", "sa")
        SaveSetting(Applicazione, "Connessione", "Password", "sa")
        SaveSetting(Applicazione, "Connessione", "Initial Catalog", Catalogo)
        SaveSetting(Applicazione, "Settings", "EncryptedPwd", "0")

        Dim Conn As AppDbConnection = Apri("")
        For Each Db As String In New String() {Catalogo, Azienda}
            Try
                Esegui(Conn, "DROP DATABASE " & Db)
            Catch
            End Try
            Esegui(Conn, "CREATE DATABASE " & Db)
        Next
        Conn.Close()
        Conn = Apri(Catalogo)
        Esegui(Conn, Tabelle)
        Conn.Close()
    End Sub

    ''' <summary>
    ''' A session as the program opens it: AppEnv for Bilancio.NET with its global connection open.
    ''' </summary>
    Public Function NuovoAppEnv() As AppEnv
        Dim Env As New AppEnv(EnvCodApp.APP_BILANCIO)
        Env.EnvConnGlobal.EnvConnOpen()
        Return Env
    End Function

    ''' <summary>
    ''' Runs the statements on the global database.
    ''' </summary>
    Public Sub Dati(ByVal ParamArray Sql() As String)
        Dim Conn As AppDbConnection = Apri(Catalogo)
        Esegui(Conn, Sql)
        Conn.Close()
    End Sub

    ''' <summary>
    ''' The first value the query returns on the database Db.
    ''' </summary>
    Public Function Valore(ByVal Db As String, ByVal Sql As String) As Object
        Dim Conn As AppDbConnection = Apri(Db)
        Dim Cmd As New AppDbCommand(Conn.ProviderType)
        Cmd.Connection = Conn
        Cmd.CommandText = Sql
        Valore = Cmd.ExecuteScalar
        Conn.Close()
    End Function

    Private Function Apri(ByVal Db As String) As AppDbConnection
        Dim Conn As New AppDbConnection(ProviderSupported.MSSQL)
        Conn.ConnectionString = "Data Source=" & Server & ";User ID=sa;Password=sa" & IIf(Db = "", "", ";Initial Catalog=" & Db)
        Conn.Open()
        Return Conn
    End Function

    Private Sub Esegui(ByVal Conn As AppDbConnection, ByVal ParamArray Sql() As String)
        Dim Cmd As New AppDbCommand(Conn.ProviderType)
        Cmd.Connection = Conn
        For Each Testo As String In Sql
            Cmd.CommandText = Testo
            Cmd.ExecuteNonQuery()
        Next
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
