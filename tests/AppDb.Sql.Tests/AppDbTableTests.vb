''' <summary>
''' AppDbTable and AppDbConnection with ProviderSupported.MSSQL: the schema read through
''' SELECT TOP 1 and FillSchema, rows read with a "?" filter, and changes saved with the commands
''' the class builds.
''' </summary>
<Collection("SqlServer")>
Public Class AppDbTableTests
    ''' <summary>
    ''' The fixture is shared by every class of the "SqlServer" collection for the whole run, so
    ''' each test creates a table under a name no other test uses.
    ''' </summary>
    Private ReadOnly Db As TestDatabase

    ''' <summary>
    ''' xUnit passes the collection's single TestDatabase instance here instead of building a new
    ''' one for each test.
    ''' </summary>
    Public Sub New(ByVal Db As TestDatabase)
        Me.Db = Db
    End Sub

    <Fact>
    Public Sub TableReadsItsSchemaAndTheRowsOfItsFilter()
        ' Descrizione is nvarchar(40), and MaxLength later has to report that 40 from the schema
        ' the table reads.
        Db.Exec("CREATE TABLE [dbo].[Periodi] ([Codice] [int] NOT NULL, [TipoPeriodo] [char] (1) NOT NULL, " &
                "[Esercizio] [smallint] NOT NULL, [DataFine] [datetime] NULL, [Descrizione] [nvarchar] (40) NULL, " &
                "CONSTRAINT [PK_Periodi] PRIMARY KEY CLUSTERED ([Codice]) ON [PRIMARY]) ON [PRIMARY]")
        Db.Exec("INSERT INTO Periodi (Codice, TipoPeriodo, Esercizio, DataFine, Descrizione) VALUES (1, 'A', 2023, '2023-12-31', 'Anno 2023')")
        Db.Exec("INSERT INTO Periodi (Codice, TipoPeriodo, Esercizio, DataFine, Descrizione) VALUES (2, 'A', 2024, '2024-12-31', 'Anno 2024')")
        Db.Exec("INSERT INTO Periodi (Codice, TipoPeriodo, Esercizio, DataFine, Descrizione) VALUES (3, 'S', 2024, NULL, NULL)")

        Dim Tbl As New AppDbTable(Db.Conn, "Periodi", True)
        Tbl.KeyFieldsList = "Codice"
        Tbl.OrderFieldsList = "Codice"
        ' The "?" marker takes the value of Param(0); with 2024 the rows with Codice 2 and 3
        ' match, and ORDER BY Codice makes 2 the current row after GetTable.
        Tbl.WhereString = "Esercizio = ?"
        Tbl.Param(0) = 2024
        Tbl.GetTable()

        Assert.Equal(2, Tbl.RecordCount)
        Assert.Equal(40, Tbl.MaxLength("Descrizione"))
        ' No FieldsNameList was set, so after GetTable the list holds the columns in their table
        ' order.
        Assert.Equal("Codice,TipoPeriodo,Esercizio,DataFine,Descrizione", Tbl.FieldsNameList)
        Assert.Equal("Anno 2024", Tbl("Descrizione"))
        Assert.Equal(New DateTime(2024, 12, 31), Tbl("DataFine"))
        ' GetNextRow returns True on reaching the row with Codice 3, whose NULL DataFine reads
        ' back as DBNull.Value rather than Nothing.
        Assert.True(Tbl.GetNextRow())
        Assert.Equal(3, Tbl("Codice"))
        Assert.Equal(DBNull.Value, Tbl("DataFine"))
    End Sub

    <Fact>
    Public Sub UpdateSavesInsertedChangedAndDeletedRows()
        Db.Exec("CREATE TABLE Divise (Codice int NOT NULL PRIMARY KEY, Descrizione varchar(30) NOT NULL, " &
                "Cambio decimal(18, 6) NULL, Fisso bit NOT NULL DEFAULT (0), TabellaGlobale char(1) NULL)")
        Db.Exec("INSERT INTO Divise (Codice, Descrizione, Cambio, Fisso) VALUES (1, 'Euro', 1, 1)")
        Db.Exec("INSERT INTO Divise (Codice, Descrizione, Cambio, Fisso) VALUES (2, 'Lira', 1936.27, 1)")
        Db.Exec("INSERT INTO Divise (Codice, Descrizione, Cambio, Fisso) VALUES (3, 'Dollaro', 1.08, 0)")

        Dim Tbl As New AppDbTable(Db.Conn, "Divise")
        Tbl.KeyFieldsList = "Codice"
        Tbl.OrderFieldsList = "Codice"
        ' After GetTable the current row is Codice 1, so the edit below changes Euro; GetNextRow
        ' then moves to Lira, and Delete marks that row.
        Tbl.GetTable()
        Tbl("Descrizione") = "Euro (EUR)"
        Tbl.GetNextRow()
        Tbl.Delete()
        Tbl.GetNewRow()
        Tbl("Codice") = 4
        Tbl("Descrizione") = "Franco svizzero"
        Tbl("Cambio") = 0.9412D
        Tbl("Fisso") = False
        Tbl("TabellaGlobale") = "T"
        ' Expected result after the single Update: row 1 is renamed, row 2 is gone, row 3 is
        ' untouched and row 4 is new.
        Tbl.Insert()
        Tbl.Update()

        ' A separate table object reads the rows back from the server, so the check sees what was
        ' saved and not Tbl's rows in memory.
        Dim Check As New AppDbTable(Db.Conn, "Divise")
        Check.OrderFieldsList = "Codice"
        Check.GetTable()
        Dim Rows As New List(Of String)
        ' Do ... Loop While reads the current row before moving, and needs at least one row to be
        ' current after GetTable.
        Do
            ' InvariantCulture keeps "." as the decimal separator on any machine, so 1.08 always
            ' prints as "1.0800".
            Rows.Add(Check("Codice") & " " & Check("Descrizione") & " " & CDec(Check("Cambio")).ToString("0.0000", Globalization.CultureInfo.InvariantCulture) & " " & Check("Fisso"))
        Loop While Check.GetNextRow()
        Assert.Equal(New String() {"1 Euro (EUR) 1.0000 True", "3 Dollaro 1.0800 False", "4 Franco svizzero 0.9412 False"}, Rows.ToArray())
    End Sub

    ''' <summary>
    ''' UpdateMult sends its batch through the table's update command and leaves it as it was for
    ''' the next Update.
    ''' </summary>
    <Fact>
    Public Sub UpdateAfterUpdateMultSavesWithTheTablesOwnStatement()
        Db.Exec("CREATE TABLE Sedi (ID int NOT NULL PRIMARY KEY, Nome varchar(20) NOT NULL)")
        Db.Exec("INSERT INTO Sedi (ID, Nome) VALUES (1, 'Roma')")
        Db.Exec("INSERT INTO Sedi (ID, Nome) VALUES (2, 'Milano')")
        Dim Tbl As New AppDbTable(Db.Conn, "Sedi")
        Tbl.KeyFieldsList = "ID"
        Tbl.OrderFieldsList = "ID"
        Tbl.GetTable()
        ' The commands are built before UpdateMult because UpdateMult sends its rows through the
        ' table's update command.
        Tbl.BuildCommands()
        Dim Righe As New DataTable
        Righe.Columns.Add("ID", GetType(Integer))
        Righe.Columns.Add("Nome", GetType(String))
        ' AcceptChanges makes Milano the original value; the edit to Napoli leaves the row
        ' Modified, so the original ID 2 locates it on the server.
        Righe.Rows.Add(2, "Milano").AcceptChanges()
        Righe.Rows(0)("Nome") = "Napoli"
        Tbl.UpdateMult(Righe, 5)
        ' The current row of Tbl is still ID 1 (Roma), and this Update has to save it with the
        ' table's own statement after the batch.
        Tbl("Nome") = "Torino"
        Tbl.Update()

        Assert.Equal("Torino", Db.Scalar("SELECT Nome FROM Sedi WHERE ID = 1"))
        Assert.Equal("Napoli", Db.Scalar("SELECT Nome FROM Sedi WHERE ID = 2"))
    End Sub

    <Fact>
    Public Sub RolledBackTransactionLeavesTheTableAsItWas()
        Db.Exec("CREATE TABLE Contatori (ID int NOT NULL PRIMARY KEY, Valore int NOT NULL)")
        Db.Exec("INSERT INTO Contatori (ID, Valore) VALUES (5, 10)")

        ' Both statements run inside this transaction, so the rollback undoes the +1 and Valore
        ' goes back from 11 to 10.
        Dim Tran As IDbTransaction = Db.Conn.BeginTransaction()
        Dim Cmd As New AppDbCommand(Db.Conn.ProviderType)
        Cmd.Connection = Db.Conn
        Cmd.Transaction = Tran
        Cmd.Parameters.Add(New AppDbDataParameter(Db.Conn.ProviderType))
        Cmd.Parameters(0).ParameterName = "@ID"
        Cmd.Parameters(0).Value = 5
        ' The single parameter fills the positional "?" marker whatever its name is, and the same
        ' parameter serves the DELETE too.
        Cmd.CommandText = "UPDATE Contatori SET Valore = Valore + 1 WHERE ID = ?"
        Assert.Equal(1, Cmd.ExecuteNonQuery())
        Cmd.CommandText = "DELETE Contatori WHERE ID <> ?"
        ' Only row 5 exists, so the DELETE matches no row and its count is not checked.
        Cmd.ExecuteNonQuery()
        Tran.Rollback()

        Assert.Equal(10, Db.Scalar("SELECT Valore FROM Contatori WHERE ID = 5"))
    End Sub

    <Fact>
    Public Sub FailingStatementRaisesSqlExceptionWithTheServerMessage()
        Dim Cmd As New AppDbCommand(Db.Conn.ProviderType)
        Cmd.Connection = Db.Conn
        Cmd.CommandText = "SELECT Codice FROM TabellaMancante"
        Dim Ex As SqlException = Assert.Throws(Of SqlException)(Sub() Cmd.ExecuteReader())
        ' 208 is SQL Server's error number for an invalid object name.
        Assert.Equal(208, Ex.Number)
        ' The message is lowercased first, so the check does not depend on how the server writes
        ' the name's case.
        Assert.Contains("tabellamancante", Ex.Message.ToLowerInvariant())
        ' the connection stays usable after the error
        Assert.Equal(1, Db.Scalar("SELECT 1"))
    End Sub
End Class
