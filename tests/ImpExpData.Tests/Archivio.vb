''' <summary>
''' The global database of the program made by its own script (the sections that "Creazione Archivi
''' Base" runs) on the SQL Server stand-in, with a folder for the files the tests read and write.
''' </summary>
Public Class Archivio
    Implements IDisposable

    ''' <summary>
    ''' The SQL Server stand-in on this machine, at the port its setting SQLSERVER_PORT names.
    ''' </summary>
    Public Shared ReadOnly Server As String = "127.0.0.1" & IIf(Environ("SQLSERVER_PORT") = "" OrElse Environ("SQLSERVER_PORT") = "1433", "", "," & Environ("SQLSERVER_PORT"))
    Public Const Catalogo As String = "ImpExpDataTests"
    Public ReadOnly Cartella As String

    Public Sub New()
        Cartella = Path.Combine(Path.GetTempPath, "ImpExpData.Tests")
        If Directory.Exists(Cartella) Then Directory.Delete(Cartella, True)
        Directory.CreateDirectory(Cartella)
        Dim Script As String = Path.Combine(Path.GetDirectoryName(GetType(Archivio).Assembly.Location), "ScriptMSSQL.Sql")
        Dim Conn As AppDbConnection = Apri("")
        Dim Esecutore As New AppObject.ScriptSQL(Cartella)
        Esecutore.ParamSQL(0, 1) = Catalogo
        For Each Sezione As String In New String() {"Drop DB Azienda", "Crea DB Azienda", "Crea Tabelle"}
            Esecutore.ExecuteScriptSQL(Conn, Script, Sezione)
        Next
        Conn.Close()
    End Sub

    ''' <summary>
    ''' An open connection to the database, as the program's session holds it.
    ''' </summary>
    Public Function Connessione() As AppDbConnection
        Return Apri(Catalogo)
    End Function

    Public Sub Esegui(ByVal ParamArray Sql() As String)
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
    ''' The rows the query returns, each as its values joined by spaces.
    ''' </summary>
    Public Function Righe(ByVal Sql As String) As String()
        Dim Conn As AppDbConnection = Apri(Catalogo)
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
    End Sub
End Class

<CollectionDefinition("Archivio")>
Public Class ArchivioCollection
    Implements ICollectionFixture(Of Archivio)
End Class
