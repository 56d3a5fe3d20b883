''' <summary>
''' A database of its own on the SQL Server stand-in for the tests of one run, reached as the
''' programs reach theirs: AppDbConnection with ProviderSupported.MSSQL and a SqlClient connection
''' string. SQLSERVER_PORT points at a stand-in on another port. It holds the Attributi table of
''' the company archives.
''' </summary>
Public Class TestDatabase
    Implements IDisposable

    Public ReadOnly Name As String = "WinTests" & Process.GetCurrentProcess().Id.ToString()
    Public ReadOnly Conn As AppDbConnection

    Public Shared Function Open(ByVal Catalog As String) As AppDbConnection
        Dim Port As String = Environment.GetEnvironmentVariable("SQLSERVER_PORT")
        Dim Source As String = "127.0.0.1"
        If Port <> "" Then Source = Source & "," & Port
        Dim C As New AppDbConnection(ProviderSupported.MSSQL)
        C.ConnectionString = "Data Source=" & Source & ";User ID=sa;Password=sa;Initial Catalog=" & Catalog
        C.Open()
        Return C
    End Function

    Public Sub New()
        Dim Master As AppDbConnection = Open("master")
        Exec(Master, "CREATE DATABASE [" & Name & "]")
        Master.Close()
        Conn = Open(Name)
        Exec("CREATE TABLE Attributi (Codice int NOT NULL, CodInterno nvarchar(50) NULL, Descrizione nvarchar(255) NULL, " &
             "Tipo smallint NULL, CONSTRAINT PK_Attributi PRIMARY KEY (Codice))")
    End Sub

    ''' <summary>
    ''' Empties Attributi and writes the given rows (Codice, CodInterno, Descrizione, Tipo).
    ''' </summary>
    Public Sub Attributi(ByVal ParamArray Rows()() As Object)
        Exec("DELETE FROM Attributi")
        For Each Row As Object() In Rows
            Dim Cmd As New AppDbCommand(Conn.ProviderType)
            Cmd.Connection = Conn
            ' The parameters go on the command before the text that names them.
            For i As Integer = 0 To Row.Length - 1
                Dim P As IDbDataParameter = Cmd.CreateParameter("@p" & i)
                P.Value = Row(i)
                Cmd.Parameters.Add(P)
            Next
            Cmd.CommandText = "INSERT INTO Attributi (Codice, CodInterno, Descrizione, Tipo) VALUES (?, ?, ?, ?)"
            Cmd.ExecuteNonQuery()
        Next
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

    ''' <summary>
    ''' The rows of Attributi as "Codice CodInterno Descrizione", in Codice order.
    ''' </summary>
    Public Function Rows() As String
        Dim Cmd As New AppDbCommand(Conn.ProviderType)
        Dim Lines As New List(Of String)
        Cmd.Connection = Conn
        Cmd.CommandText = "SELECT Codice, CodInterno, Descrizione FROM Attributi ORDER BY Codice"
        Using Reader As IDataReader = Cmd.ExecuteReader()
            While Reader.Read()
                Lines.Add(Reader(0) & " " & Reader(1) & " " & Reader(2))
            End While
        End Using
        Return String.Join(",", Lines)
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
