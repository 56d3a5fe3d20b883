''' <summary>
''' UPDATE and DELETE statements of the project that join other tables: UPDATE T SET ... FROM T
''' JOIN ... (AggiornaBilancio.SetInsert), DELETE FROM T FROM ... JOIN T (through
''' XBRLTassonomieDatiAnagrafici) and UPDATE T SET col = col - (SELECT ...) + (SELECT ...) with
''' subqueries bound to T (BilancioRettificato). 001's statements run as its code builds them.
''' </summary>
<Collection("SqlServer")>
Public Class JoinedStatementTests
    ''' <summary>
    ''' Shared fixture of the "SqlServer" collection; these tests work on its Company and Globale
    ''' databases, made by ScriptMSSQL.Sql.
    ''' </summary>
    Private ReadOnly Db As TestDatabase

    Public Sub New(ByVal Db As TestDatabase)
        Me.Db = Db
    End Sub

    ''' <summary>
    ''' Lists each BilanciRigheTemp row as "Conto.Sottoconto=StatoAggiornamento", ordered by Conto
    ''' then Sottoconto and joined with spaces, e.g. "10.01=0 20.01=1". The Do loop needs the table
    ''' to have at least one row.
    ''' </summary>
    Private Function States() As String
        Dim Tbl As New AppDbTable(Db.Company, "BilanciRigheTemp")
        Tbl.OrderFieldsList = "Conto,Sottoconto"
        Tbl.GetTable()
        Dim Rows As New List(Of String)
        Do
            Rows.Add(Tbl("Conto") & "." & Tbl("Sottoconto") & "=" & Tbl("StatoAggiornamento"))
        Loop While Tbl.GetNextRow()
        Return String.Join(" ", Rows.ToArray())
    End Function

    <Fact>
    Public Sub AggiornaBilancioSetInsert_MarksTemplateRowsMissingFromTheStatementAsNew()
        ' Statement 31 holds only 10.01, and 20.01 belongs to statement 32. All three temp rows
        ' start with state 0.
        TestDatabase.Exec(Db.Company, "INSERT INTO BilanciRighe (BilancioID, Conto, Sottoconto) VALUES (31, '10', '01')")
        TestDatabase.Exec(Db.Company, "INSERT INTO BilanciRighe (BilancioID, Conto, Sottoconto) VALUES (32, '20', '01')")
        For Each Key As String In New String() {"'10', '01'", "'20', '01'", "'30', '01'"}
            TestDatabase.Exec(Db.Company, "INSERT INTO BilanciRigheTemp (Conto, Sottoconto, StatoAggiornamento) VALUES (" & Key & ", 0)")
        Next

        ' AggiornaBilancio.SetInsert for statement 31, Nuovo = 1
        Dim prvCodiceBilancio As Integer = 31
        Dim SQLStr As String
        ' The value joined here is Nuovo, the state given to rows the statement lacks.
        SQLStr = "UPDATE BilanciRigheTemp SET StatoAggiornamento = " & 1
        ' The derived table keeps only statement 31's rows, so 20.01, which exists only under 32,
        ' finds no match. Unmatched temp rows get a NULL BR.BilancioID and are the only ones
        ' updated.
        SQLStr = SQLStr & " FROM BilanciRigheTemp " _
            & "LEFT OUTER JOIN (SELECT BilancioID, Conto, Sottoconto FROM BilanciRighe " _
            & "WHERE BilancioID = " & prvCodiceBilancio.ToString() & ") AS BR " _
            & "ON BilanciRigheTemp.Conto = BR.Conto AND BilanciRigheTemp.Sottoconto = BR.Sottoconto " _
            & "WHERE (BR.BilancioID Is NULL)"

        ' Exec returns ExecuteNonQuery's count: 20.01 and 30.01 are set to 1 while 10.01 keeps 0,
        ' so the count is 2.
        Assert.Equal(2, TestDatabase.Exec(Db.Company, SQLStr))
        Assert.Equal("10.01=0 20.01=1 30.01=1", States())
    End Sub

    <Fact>
    Public Sub UpdateTassonomieDatiAnagrafici_DropsRowsOfLinesAndCompaniesGoneAndAddsTheMissingOnes()
        TestDatabase.Exec(Db.Globale, "INSERT INTO Aziende (Codice, RagioneSociale) VALUES (1, 'Alfa')")
        TestDatabase.Exec(Db.Globale, "INSERT INTO Aziende (Codice, RagioneSociale) VALUES (3, 'Gamma')")
        TestDatabase.Exec(Db.Globale, "INSERT INTO XBRLTassonomieRighe (Codice, TassonomiaID, TipoDati, TipoContenuto) VALUES (60, 'Denominazione', 2, 1)")
        TestDatabase.Exec(Db.Globale, "INSERT INTO XBRLTassonomieRighe (Codice, TassonomiaID, TipoDati, TipoContenuto) VALUES (60, 'Attivo', 1, 3)")
        ' kept with its value; a line no longer in the taxonomy; a company no longer in Aziende; another Codice
        TestDatabase.Exec(Db.Globale, "INSERT INTO XBRLTassonomieDatiAnagrafici (AziendaID, Codice, TassonomiaID, Valore) VALUES (1, 60, 'Denominazione', 'Alfa SpA')")
        TestDatabase.Exec(Db.Globale, "INSERT INTO XBRLTassonomieDatiAnagrafici (AziendaID, Codice, TassonomiaID, Valore) VALUES (1, 60, 'Sede', 'Roma')")
        TestDatabase.Exec(Db.Globale, "INSERT INTO XBRLTassonomieDatiAnagrafici (AziendaID, Codice, TassonomiaID, Valore) VALUES (2, 60, 'Denominazione', 'Beta')")
        TestDatabase.Exec(Db.Globale, "INSERT INTO XBRLTassonomieDatiAnagrafici (AziendaID, Codice, TassonomiaID, Valore) VALUES (2, 61, 'Denominazione', 'Beta')")

        ' The object is built for Codice 60, and the update below is called with the same code.
        Dim Dati As New AppDBBaseClass.XBRLTassonomieDatiAnagrafici(Db.Globale, "DatiAnagrafici", 60)
        Dati.UpdateTassonomieDatiAnagrafici(60)

        ' Expected: company 1's Denominazione keeps "Alfa SpA", and its Sede row goes because the
        ' line is not in taxonomy 60. Company 2's Codice 60 row goes because company 2 is not in
        ' Aziende. Company 3 gains a Denominazione row whose Valore comes out empty. Attivo gets
        ' no row for any company. The Codice 61 row stays, so only Codice 60 is touched.
        Dim Tbl As New AppDbTable(Db.Globale, "XBRLTassonomieDatiAnagrafici")
        ' Ordering by Codice first puts both Codice 60 rows (AziendaID 1, then 3) before the
        ' Codice 61 row.
        Tbl.OrderFieldsList = "Codice,AziendaID,TassonomiaID"
        Tbl.GetTable()
        Dim Rows As New List(Of String)
        Do
            Rows.Add(Tbl("AziendaID") & " " & Tbl("Codice") & " " & Tbl("TassonomiaID") & " " & Tbl("Valore"))
        Loop While Tbl.GetNextRow()
        Assert.Equal(New String() {"1 60 Denominazione Alfa SpA", "3 60 Denominazione ", "2 61 Denominazione Beta"}, Rows.ToArray())
    End Sub

    <Fact>
    Public Sub BilancioRettificato_TakesTheEnabledAdjustmentsOffTheLiabilityRowsTheyTouch()
        ' Statement 41 has rows 50.01 (1000) and 50.02 (500). Adjustment 1 is enabled ('T') and
        ' adjustment 2 is not ('F').
        TestDatabase.Exec(Db.Company, "INSERT INTO BilanciRigheRettificate (BilancioID, Conto, Sottoconto, Importo) VALUES (41, '50', '01', 1000)")
        TestDatabase.Exec(Db.Company, "INSERT INTO BilanciRigheRettificate (BilancioID, Conto, Sottoconto, Importo) VALUES (41, '50', '02', 500)")
        TestDatabase.Exec(Db.Company, "INSERT INTO RettificheTeste (BilancioID, Numero, Tipo, Abilita) VALUES (41, 1, 1, 'T')")
        TestDatabase.Exec(Db.Company, "INSERT INTO RettificheTeste (BilancioID, Numero, Tipo, Abilita) VALUES (41, 2, 1, 'F')")
        ' Adjustment 1 puts Dare 30 and Avere 200 on 50.01; the only line on 50.02 belongs to the
        ' disabled adjustment 2.
        TestDatabase.Exec(Db.Company, "INSERT INTO RettificheRighe (Codice, BilancioID, Numero, Conto, Sottoconto, TipoConto, Dare, Avere) VALUES (4101, 41, 1, '50', '01', 'P', 30, 0)")
        TestDatabase.Exec(Db.Company, "INSERT INTO RettificheRighe (Codice, BilancioID, Numero, Conto, Sottoconto, TipoConto, Dare, Avere) VALUES (4102, 41, 1, '50', '01', 'P', 0, 200)")
        TestDatabase.Exec(Db.Company, "INSERT INTO RettificheRighe (Codice, BilancioID, Numero, Conto, Sottoconto, TipoConto, Dare, Avere) VALUES (4103, 41, 2, '50', '02', 'P', 99, 0)")

        Dim Cmd As New AppDbCommand(Db.Company.ProviderType)
        Cmd.Connection = Db.Company
        ' The three parameters, all 41, fill the three "?" markers by position: the Dare subquery,
        ' the Avere subquery and the EXISTS filter.
        For i As Integer = 1 To 3
            Cmd.Parameters.Add(New AppDbDataParameter(Cmd.Connection.ProviderType))
            Cmd.Parameters.Item(i - 1).ParameterName = "@Parameter" & i
            Cmd.Parameters.Item(i - 1).Value = 41
        Next
        ' BilancioRettificato: the adjustments of the P, N and R accounts
        Cmd.CommandText = "UPDATE BilanciRigheRettificate" & _
            " SET Importo = Importo - (SELECT SUM(Dare) FROM RettificheRighe" & _
            " INNER JOIN RettificheTeste ON RettificheRighe.BilancioID = RettificheTeste.BilancioID" & _
            " AND RettificheRighe.Numero = RettificheTeste.Numero" & _
            " WHERE BilanciRigheRettificate.Conto = RettificheRighe.Conto" & _
            " AND BilanciRigheRettificate.Sottoconto = RettificheRighe.Sottoconto" & _
            " AND (RettificheRighe.TipoConto = 'P'" & _
            " OR RettificheRighe.TipoConto = 'N'" & _
            " OR RettificheRighe.TipoConto = 'R')" & _
            " AND RettificheRighe.BilancioID = ?" & _
            " AND RettificheTeste.Abilita = 'T'" & _
            " AND (RettificheTeste.Tipo <> 100 AND RettificheTeste.Tipo <> 101))" & _
            " + (SELECT SUM(Avere) FROM RettificheRighe" & _
            " INNER JOIN RettificheTeste ON RettificheRighe.BilancioID = RettificheTeste.BilancioID" & _
            " AND RettificheRighe.Numero = RettificheTeste.Numero" & _
            " WHERE BilanciRigheRettificate.Conto = RettificheRighe.Conto" & _
            " AND BilanciRigheRettificate.Sottoconto = RettificheRighe.Sottoconto" & _
            " AND RettificheRighe.BilancioID = ?" & _
            " AND RettificheTeste.Abilita = 'T'" & _
            " AND (RettificheRighe.TipoConto = 'P'" & _
            " OR RettificheRighe.TipoConto = 'N'" & _
            " OR RettificheRighe.TipoConto = 'R')" & _
            " AND (RettificheTeste.Tipo <> 100 AND RettificheTeste.Tipo <> 101))" & _
            " WHERE EXISTS (SELECT * FROM RettificheRighe" & _
            " INNER JOIN RettificheTeste ON RettificheRighe.BilancioID = RettificheTeste.BilancioID" & _
            " AND RettificheRighe.Numero = RettificheTeste.Numero" & _
            " WHERE BilanciRigheRettificate.BilancioID = RettificheRighe.BilancioID" & _
            " AND BilanciRigheRettificate.Conto = RettificheRighe.Conto" & _
            " AND BilanciRigheRettificate.Sottoconto = RettificheRighe.Sottoconto" & _
            " AND (RettificheRighe.TipoConto = 'P'" & _
            " OR RettificheRighe.TipoConto = 'N'" & _
            " OR RettificheRighe.TipoConto = 'R')" & _
            " AND RettificheTeste.abilita = 'T'" & _
            " AND RettificheTeste.BilancioID = ?" & _
            " AND (RettificheTeste.Tipo <> 100 AND RettificheTeste.Tipo <> 101))"
        ' Only 50.01 passes EXISTS, so one row changes: 1000 - 30 + 200 = 1170. Without EXISTS,
        ' 50.02 would also be updated, and its SUMs over no rows are NULL, which would set Importo
        ' to NULL.
        Assert.Equal(1, Cmd.ExecuteNonQuery())

        Assert.Equal(1170D, CDec(TestDatabase.Scalar(Db.Company, "SELECT Importo FROM BilanciRigheRettificate WHERE BilancioID = 41 AND Sottoconto = '01'")))
        ' 50.02 keeps 500 because adjustment 2, its only source, is not enabled.
        Assert.Equal(500D, CDec(TestDatabase.Scalar(Db.Company, "SELECT Importo FROM BilanciRigheRettificate WHERE BilancioID = 41 AND Sottoconto = '02'")))
    End Sub
End Class
