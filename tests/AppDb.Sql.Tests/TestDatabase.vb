''' <summary>
''' Databases of their own on the SQL Server stand-in for the tests of one run, reached as the
''' programs reach theirs: AppDbConnection with ProviderSupported.MSSQL and a SqlClient connection
''' string (SQLSERVER_PORT points at a stand-in on another port). Conn is an empty database for
''' tables made with plain DDL; Global and Company are two company databases made by the program's
''' own ScriptMSSQL.Sql, as the Aziende screen makes them.
''' </summary>
Public Class TestDatabase
    Implements IDisposable

    Public ReadOnly Name As String = "SqlTests" & Process.GetCurrentProcess().Id.ToString()
    Public ReadOnly Conn As AppDbConnection
    Public ReadOnly Globale As AppDbConnection
    Public ReadOnly Company As AppDbConnection

    Public Shared Function ConnectionString(ByVal Catalog As String) As String
        Dim Port As String = Environment.GetEnvironmentVariable("SQLSERVER_PORT")
        Dim Source As String = "127.0.0.1"
        If Port <> "" Then Source = Source & "," & Port
        Return "Data Source=" & Source & ";User ID=sa;Password=sa;Initial Catalog=" & Catalog
    End Function

    Public Shared Function Open(ByVal Catalog As String) As AppDbConnection
        Dim C As New AppDbConnection(ProviderSupported.MSSQL)
        C.ConnectionString = ConnectionString(Catalog)
        C.Open()
        Return C
    End Function

    Public Sub New()
        Dim Master As AppDbConnection = Open("master")
        For Each Db As String In Databases()
            Try
                Exec(Master, "DROP DATABASE [" & Db & "]")
            Catch ex As SqlException
            End Try
        Next
        Exec(Master, "CREATE DATABASE [" & Name & "]")
        Dim Script As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ScriptMSSQL.Sql")
        For Each Db As String In New String() {Name & "G", Name & "A"}
            Dim Runner As New AppObject.ScriptSQL(IO.Path.GetTempPath())
            Runner.ParamSQL(0, 1) = Db
            Runner.ExecuteScriptSQL(Master, Script, "Crea DB Azienda")
            Runner.ExecuteScriptSQL(Master, Script, "Crea Tabelle")
        Next
        Master.Close()
        Conn = Open(Name)
        Globale = Open(Name & "G")
        Company = Open(Name & "A")
    End Sub

    Private Function Databases() As String()
        Return New String() {Name, Name & "G", Name & "A"}
    End Function

    Public Shared Function Exec(ByVal C As AppDbConnection, ByVal Sql As String) As Integer
        Dim Cmd As New AppDbCommand(C.ProviderType)
        Cmd.Connection = C
        Cmd.CommandText = Sql
        Return Cmd.ExecuteNonQuery()
    End Function

    Public Function Exec(ByVal Sql As String) As Integer
        Return Exec(Conn, Sql)
    End Function

    Public Shared Function Scalar(ByVal C As AppDbConnection, ByVal Sql As String) As Object
        Dim Cmd As New AppDbCommand(C.ProviderType)
        Cmd.Connection = C
        Cmd.CommandText = Sql
        Return Cmd.ExecuteScalar()
    End Function

    Public Function Scalar(ByVal Sql As String) As Object
        Return Scalar(Conn, Sql)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Conn.Close()
        Globale.Close()
        Company.Close()
        Dim Master As AppDbConnection = Open("master")
        For Each Db As String In Databases()
            Exec(Master, "DROP DATABASE [" & Db & "]")
        Next
        Master.Close()
    End Sub
End Class

<CollectionDefinition("SqlServer")>
Public Class SqlServerCollection
    Implements ICollectionFixture(Of TestDatabase)
End Class
