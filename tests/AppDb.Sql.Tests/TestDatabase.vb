''' <summary>
''' A database of its own on the SQL Server stand-in for the tests of one run, reached as the
''' programs reach theirs: AppDbConnection with ProviderSupported.MSSQL and a SqlClient connection
''' string. SQLSERVER_PORT points at a stand-in on another port.
''' </summary>
Public Class TestDatabase
    Implements IDisposable

    Public ReadOnly Name As String = "SqlTests" & Process.GetCurrentProcess().Id.ToString()
    Public ReadOnly Conn As AppDbConnection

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
        Try
            Exec(Master, "DROP DATABASE [" & Name & "]")
        Catch ex As SqlException
        End Try
        Exec(Master, "CREATE DATABASE [" & Name & "]")
        Master.Close()
        Conn = Open(Name)
    End Sub

    Public Shared Function Exec(ByVal C As AppDbConnection, ByVal Sql As String) As Integer
        Dim Cmd As New AppDbCommand(C.ProviderType)
        Cmd.Connection = C
        Cmd.CommandText = Sql
        Return Cmd.ExecuteNonQuery()
    End Function

    Public Function Exec(ByVal Sql As String) As Integer
        Return Exec(Conn, Sql)
    End Function

    Public Function Scalar(ByVal Sql As String) As Object
        Dim Cmd As New AppDbCommand(Conn.ProviderType)
        Cmd.Connection = Conn
        Cmd.CommandText = Sql
        Return Cmd.ExecuteScalar()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Conn.Close()
        Dim Master As AppDbConnection = Open("master")
        Exec(Master, "DROP DATABASE [" & Name & "]")
        Master.Close()
    End Sub
End Class

<CollectionDefinition("SqlServer")>
Public Class SqlServerCollection
    Implements ICollectionFixture(Of TestDatabase)
End Class
