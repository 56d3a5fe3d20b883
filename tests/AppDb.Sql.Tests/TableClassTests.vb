''' <summary>
''' The SQL Server constructs of the project's own queries, run through the classes that issue
''' them on company databases made by ScriptMSSQL.Sql: TOP 1 (ChkRettifiche), '+' joining strings
''' (BilanciTeste.CopyBilancio) and three-part names across two databases (ObjCopy).
''' </summary>
<Collection("SqlServer")>
Public Class TableClassTests
    ''' <summary>
    ''' Shared "SqlServer" fixture; Company and Globale are company databases built by the program's
    ''' own script.
    ''' </summary>
    Private ReadOnly Db As TestDatabase

    Public Sub New(ByVal Db As TestDatabase)
        Me.Db = Db
    End Sub

    <Fact>
    Public Sub ChkRettifiche_ReadsTheFirstAdjustmentOfItsBalanceOnly()
        ' Balance 7 has two adjustments and balance 9 has one, so the check below has to pick one
        ' row of 7 and none of 9.
        TestDatabase.Exec(Db.Company, "INSERT INTO RettificheTeste (BilancioID, Numero, Tipo, Abilita) VALUES (7, 1, 1, 'T')")
        TestDatabase.Exec(Db.Company, "INSERT INTO RettificheTeste (BilancioID, Numero, Tipo, Abilita) VALUES (7, 2, 1, 'T')")
        TestDatabase.Exec(Db.Company, "INSERT INTO RettificheTeste (BilancioID, Numero, Tipo, Abilita) VALUES (9, 1, 1, 'T')")

        Dim Chk As New AppDBBaseClass.ChkRettifiche(Db.Company, "ChkRettifiche", 7)
        Chk.GetTable()
        ' Two adjustments of 7 exist, yet the TOP 1 read returns one row, and it belongs to 7.
        Assert.Equal(1, Chk.RecordCount)
        Assert.Equal(7, Chk("BilancioID"))

        ' Balance 8 has no adjustment, so the read returns no row.
        Dim None As New AppDBBaseClass.ChkRettifiche(Db.Company, "ChkRettifiche", 8)
        None.GetTable()
        Assert.Equal(0, None.RecordCount)
    End Sub

    <Fact>
    Public Sub CopyBilancio_CopiesTheStatementUnderTheNewCodeWithTheSuffixedDescription()
        ' Source statement 1 is 'Budget' with Periodo 3, two rows summing to 100.5 + (-7) = 93.5,
        ' and one translation.
        TestDatabase.Exec(Db.Company, "INSERT INTO BilanciTeste (Codice, DescBilancio, Tipo, Periodo, Predefinito) VALUES (1, 'Budget', 1, 3, 'T')")
        TestDatabase.Exec(Db.Company, "INSERT INTO BilanciRighe (BilancioID, Conto, Sottoconto, Importo) VALUES (1, '10', '01', 100.5)")
        TestDatabase.Exec(Db.Company, "INSERT INTO BilanciRighe (BilancioID, Conto, Sottoconto, Importo) VALUES (1, '10', '02', -7)")
        TestDatabase.Exec(Db.Company, "INSERT INTO BilanciTraduzioni (BilancioID, Conto, SottoConto, CodTraduzione, Descrizione) VALUES (1, '10', '01', 1, 'Cassa')")

        Dim Teste As New AppDBBaseClass.BilanciTeste(Db.Company, "BilanciTeste")
        ' Statement 1 is copied under code 2 with Periodo 4. Per the asserts, the suffix is
        ' appended to the description, and the rows and translation come along under the new code.
        Teste.CopyBilancio(Db.Company, 1, 2, 4, "F", " - Copia (0)")

        Assert.Equal("Budget - Copia (0)", TestDatabase.Scalar(Db.Company, "SELECT DescBilancio FROM BilanciTeste WHERE Codice = 2"))
        Assert.Equal(4, TestDatabase.Scalar(Db.Company, "SELECT Periodo FROM BilanciTeste WHERE Codice = 2"))
        Assert.Equal(93.5D, CDec(TestDatabase.Scalar(Db.Company, "SELECT SUM(Importo) FROM BilanciRighe WHERE BilancioID = 2")))
        Assert.Equal("Cassa", TestDatabase.Scalar(Db.Company, "SELECT Descrizione FROM BilanciTraduzioni WHERE BilancioID = 2"))
    End Sub

    <Fact>
    Public Sub CopyBilancio_WithinOneDatabaseCopiesHeaderAndRows()
        TestDatabase.Exec(Db.Company, "INSERT INTO BilanciTeste (Codice, DescBilancio, Tipo, Periodo, Predefinito) VALUES (11, 'Consuntivo', 1, 3, 'T')")
        TestDatabase.Exec(Db.Company, "INSERT INTO BilanciRighe (BilancioID, Conto, Sottoconto, Importo) VALUES (11, '10', '01', 42)")

        Dim Teste As New AppDBBaseClass.BilanciTeste(Db.Company, "BilanciTeste")
        ' This overload takes a source and a target connection, both Company here; with no suffix
        ' argument the description is copied unchanged.
        Teste.CopyBilancio(1, Db.Company, 1, Db.Company, 11, 12, 4, "F")

        Assert.Equal("Consuntivo", TestDatabase.Scalar(Db.Company, "SELECT DescBilancio FROM BilanciTeste WHERE Codice = 12"))
        Assert.Equal(42D, CDec(TestDatabase.Scalar(Db.Company, "SELECT Importo FROM BilanciRighe WHERE BilancioID = 12")))
    End Sub

    <Fact>
    Public Sub BilanciPerCapogruppoTeste_DeleteRemovesTheConsolidatedCopy()
        ' Statement 21 has Periodo 8, the value the table object below receives, with structure 5
        ' and one adjusted row, 10.01.
        TestDatabase.Exec(Db.Company, "INSERT INTO BilanciTeste (Codice, DescBilancio, CodStruttura, Periodo) VALUES (21, 'Gruppo', 5, 8)")
        TestDatabase.Exec(Db.Company, "INSERT INTO StruttureRighe (Codice, Conto, Sottoconto) VALUES (5, '10', '01')")
        TestDatabase.Exec(Db.Company, "INSERT INTO BilanciRigheRettificate (BilancioID, Conto, Sottoconto) VALUES (21, '10', '01')")

        Dim Teste As New AppDBBaseClass.BilanciPerCapogruppoTeste(Db.Company, "Teste", 8)
        Teste.GetTable()
        ' The Consolidato copy writes one BilanciRigheCapoGruppo row for statement 21, matching
        ' its single adjusted row.
        Teste.AddRowBilRett(Db.Company, Db.Company, AppDBBaseClass.BilanciPerCapogruppoTeste.TipiRettificato.Consolidato)
        Assert.Equal(1, TestDatabase.Scalar(Db.Company, "SELECT COUNT(*) FROM BilanciRigheCapoGruppo WHERE BilancioID = 21"))
        ' The balance comes once with its adjusted rows (Rettificato 0), then with its consolidated copy.
        Teste.GetNextRow()
        ' Deleting the consolidated copy removes both its header in BilanciTesteCapoGruppo and its
        ' rows in BilanciRigheCapoGruppo.
        Teste.Delete()

        Assert.Equal(0, TestDatabase.Scalar(Db.Company, "SELECT COUNT(*) FROM BilanciTesteCapoGruppo WHERE Codice = 21"))
        Assert.Equal(0, TestDatabase.Scalar(Db.Company, "SELECT COUNT(*) FROM BilanciRigheCapoGruppo WHERE BilancioID = 21"))
    End Sub

    <Fact>
    Public Sub NotaCapitoli_LoadsTheChaptersOfEveryNote()
        ' Both notes use chapter '1'. Loading both rows shows the uniqueness covers NotaID
        ' together with Capitolo, not Capitolo alone.
        TestDatabase.Exec(Db.Company, "INSERT INTO NotaCapitoli (NotaID, Capitolo, Descrizione) VALUES (31, '1', 'Premessa')")
        TestDatabase.Exec(Db.Company, "INSERT INTO NotaCapitoli (NotaID, Capitolo, Descrizione) VALUES (32, '1', 'Criteri')")

        Dim Capitoli As New AppDBBaseClass.NotaCapitoli(Db.Company, "Capitoli")
        Capitoli.GetTable()
        Assert.Equal(2, Capitoli.GetDataTable.Rows.Count)
        ' A chapter number repeated within one note is still refused.
        Assert.Throws(Of ConstraintException)(Sub() Capitoli.GetDataTable.Rows.Add(31, "1", "Altra"))
    End Sub

    <Fact>
    Public Sub CopiaTabellaInfo_CopiesRowsFromAnotherDatabaseUnderTheNewCode()
        TestDatabase.Exec(Db.Globale, "INSERT INTO TabelleCelleEtichette (Codice, PosRiga, PosCol, Etichetta) VALUES (45, 1, 1, 'Attivo')")
        TestDatabase.Exec(Db.Globale, "INSERT INTO TabelleCelleEtichette (Codice, PosRiga, PosCol, Etichetta) VALUES (45, 1, 2, 'Passivo')")
        TestDatabase.Exec(Db.Globale, "INSERT INTO TabelleCelleEtichette (Codice, PosRiga, PosCol, Etichetta) VALUES (46, 1, 1, 'Altro')")

        ' The rows with Codice 45 are copied from Globale to Company under Codice 120, with the
        ' listed columns carried across; the Codice 46 row stays behind.
        AppObject.ObjCopy.CopiaTabellaInfo(Db.Globale, Db.Company, New String() {"TabelleCelleEtichette"}, New String() {"PosRiga,PosCol,Etichetta"}, "Codice = 45", 120)

        Dim Tbl As New AppDbTable(Db.Company, "TabelleCelleEtichette")
        Tbl.OrderFieldsList = "PosCol"
        Tbl.GetTable()
        ' Ordered by PosCol, the two copied rows come back as Attivo (column 1) and then Passivo
        ' (column 2).
        Assert.Equal(2, Tbl.RecordCount)
        Assert.Equal(120, Tbl("Codice"))
        Assert.Equal("Attivo", Tbl("Etichetta"))
        Tbl.GetNextRow()
        Assert.Equal("Passivo", Tbl("Etichetta"))
    End Sub
End Class
