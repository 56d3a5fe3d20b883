''' <summary>
''' Databases of this run on the SQL Server stand-in (at the port SQLSERVER_PORT names), made from
''' ScriptMSSQL.Sql through ScriptSQL as the program makes them: the global database with the
''' sections that "Creazione Archivi Base" runs, and a company database with those that a new
''' company runs. Both are dropped at the end.
''' </summary>
Public Class Archivi
    Implements IDisposable

    Public Shared ReadOnly Script As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ScriptMSSQL.Sql")
    Public Shared ReadOnly SezioniGlobale() As String = {"Crea DB Azienda", "Crea Tabelle", "Record Rettifiche", "Crea Tabelle Archivi Base", "Record Archivi Base"}
    Public Shared ReadOnly SezioniAzienda() As String = {"Crea DB Azienda", "Crea Tabelle", "Record Rettifiche"}

    Public ReadOnly Nome As String = "SchemaTests" & Process.GetCurrentProcess().Id.ToString()
    Public ReadOnly Globale As AppDbConnection
    Public ReadOnly Azienda As AppDbConnection

    Public Sub New()
        Esegui(Nome & "G", SezioniGlobale)
        Esegui(Nome & "A", SezioniAzienda)
        Globale = Apri(Nome & "G")
        Azienda = Apri(Nome & "A")
    End Sub

    ''' <summary>
    ''' A connection to the server, on the catalog Db when one is named; without pooling, so a
    ''' dropped catalog is not handed back from the pool.
    ''' </summary>
    Public Shared Function Apri(ByVal Db As String) As AppDbConnection
        Dim Porta As String = Environment.GetEnvironmentVariable("SQLSERVER_PORT")
        Dim Conn As New AppDbConnection(ProviderSupported.MSSQL)
        Conn.ConnectionString = "Data Source=127.0.0.1" & IIf(Porta = "", "", "," & Porta) & ";User ID=sa;Password=sa;Pooling=false" & IIf(Db = "", "", ";Initial Catalog=" & Db)
        Conn.Open()
        Return Conn
    End Function

    ''' <summary>
    ''' Runs the sections on the catalog Db, as the program does on its server connection, and
    ''' returns the lines that each one logged, by section name.
    ''' </summary>
    Public Shared Function Esegui(ByVal Db As String, ByVal ParamArray Sezioni() As String) As Hashtable
        Dim Log As String = Path.Combine(Path.GetTempPath, Db)
        Dim Righe As New Hashtable
        Dim Conn As AppDbConnection = Apri("")
        Dim Esecutore As New ScriptSQL(Log)
        Esecutore.ParamSQL(0, 1) = Db
        For Each Sezione As String In Sezioni
            If Directory.Exists(Log) Then Directory.Delete(Log, True)
            Esecutore.ExecuteScriptSQL(Conn, Script, Sezione)
            Righe(Sezione) = File.ReadAllLines(Path.Combine(Log, "LogFile.txt"))
        Next
        Conn.Close()
        Directory.Delete(Log, True)
        Return Righe
    End Function

    Public Shared Function Valore(ByVal Conn As AppDbConnection, ByVal Sql As String) As Object
        Dim Cmd As New AppDbCommand(Conn.ProviderType)
        Cmd.Connection = Conn
        Cmd.CommandText = Sql
        Return Cmd.ExecuteScalar
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Globale.Close()
        Azienda.Close()
        Dim Conn As AppDbConnection = Apri("")
        For Each Db As String In New String() {Nome & "G", Nome & "A"}
            Dim Cmd As New AppDbCommand(Conn.ProviderType)
            Cmd.Connection = Conn
            Cmd.CommandText = "DROP DATABASE [" & Db & "]"
            Cmd.ExecuteNonQuery()
        Next
        Conn.Close()
    End Sub
End Class

<CollectionDefinition("Archivi")>
Public Class ArchiviCollection
    Implements ICollectionFixture(Of Archivi)
End Class
