''' <summary>
''' Creates the global database of Bilancio.NET / Rendiconto.NET when it is absent, running the
''' sections of ScriptMSSQL.Sql that the "Creazione Archivi Base" command runs, through
''' AppObject.ScriptSQL on a SQL Server connection.
''' Arguments: InitialCatalog [DataSource [UserID [Password [ScriptFile]]]]
''' (defaults: 127.0.0.1, sa, sa, ScriptMSSQL.Sql beside this program).
''' Exit code 0 when the database exists or was created, 1 otherwise.
''' </summary>
Module CreaArchiviBase

    Private ReadOnly Sezioni() As String = {"Crea DB Azienda", "Crea Tabelle", "Record Rettifiche", _
                                            "Crea Tabelle Archivi Base", "Record Archivi Base"}

    Function Main(ByVal Args() As String) As Integer
        If Args.Length < 1 Then
            Console.Error.WriteLine("CreaArchiviBase InitialCatalog [DataSource [UserID [Password [ScriptFile]]]]")
            Return 1
        End If
        Dim Catalogo As String = Args(0)
        Dim Server As String = If(Args.Length > 1, Args(1), "127.0.0.1")
        Dim Utente As String = If(Args.Length > 2, Args(2), "sa")
        Dim Password As String = If(Args.Length > 3, Args(3), "sa")
        Dim Cartella As String = AppDomain.CurrentDomain.BaseDirectory
        Dim Script As String = If(Args.Length > 4, Args(4), IO.Path.Combine(Cartella, "ScriptMSSQL.Sql"))
        Dim Base As String = "Data Source=" & Server & ";User ID=" & Utente & ";Password=" & Password

        If ArchiviPresenti(Base & ";Initial Catalog=" & Catalogo) Then
            Console.WriteLine("Database " & Catalogo & " presente.")
            Return 0
        End If

        Dim Conn As New AppDbConnection(ProviderSupported.MSSQL)
        Conn.ConnectionString = Base
        Conn.Open()
        Dim Esecutore As New ScriptSQL(Cartella)
        Esecutore.ParamSQL(0, 1) = Catalogo
        For Each Sezione As String In Sezioni
            Esecutore.ExecuteScriptSQL(Conn, Script, Sezione)
        Next
        Conn.Close()

        ' ScriptSQL only logs a failing statement (LogFile.txt beside this program), so the result
        ' is checked by reading the administrator back.
        If ArchiviPresenti(Base & ";Initial Catalog=" & Catalogo) Then
            Console.WriteLine("Database " & Catalogo & " creato.")
            Return 0
        End If
        Console.Error.WriteLine("Database " & Catalogo & " non creato: vedere " & IO.Path.Combine(Cartella, "LogFile.txt"))
        Return 1
    End Function

    ''' <summary>
    ''' True when the catalog can be opened and holds the administrator of the base archives.
    ''' </summary>
    Private Function ArchiviPresenti(ByVal Stringa As String) As Boolean
        Dim Conn As New AppDbConnection(ProviderSupported.MSSQL)
        ' Without pooling, so a failed open (catalog still absent) is not given back as cached.
        Conn.ConnectionString = Stringa & ";Pooling=false"
        Try
            Conn.Open()
            Dim Cmd As New AppDbCommand(Conn.ProviderType)
            Cmd.Connection = Conn
            Cmd.CommandText = "SELECT COUNT(*) FROM Utenti WHERE UserID = 1"
            Return CInt(Cmd.ExecuteScalar()) = 1
        Catch ex As Exception
            Return False
        Finally
            If Conn.State = ConnectionState.Open Then Conn.Close()
        End Try
    End Function

End Module
