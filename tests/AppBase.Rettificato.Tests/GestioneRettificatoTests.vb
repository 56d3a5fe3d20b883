''' <summary>
''' The jobs of the Bilancio Rettificato screen: generation of the adjusted balance with the choice
''' of the adjustments, its deletion, the notes of the balance and the report of the adjustments.
''' </summary>
<Collection("Programma")>
Public Class GestioneRettificatoTests
    ''' <summary>
    ''' This is the program fixture shared with the other classes of the Programma collection. xUnit
    ''' runs the classes of one collection one after another, so their edits to the shared database
    ''' do not overlap.
    ''' </summary>
    Private ReadOnly Prg As Programma
    Private ReadOnly Db As String = Programma.Database(Programma.Azienda)

    Public Sub New(ByVal Prg As Programma)
        Me.Prg = Prg
    End Sub

    ''' <summary>
    ''' Counts the adjusted rows of a balance. COUNT(*) always returns one row, so element 0 is
    ''' present, and the count is 0 before generation or after deletion.
    ''' </summary>
    Private Function Righe(ByVal Codice As Integer) As Integer
        Return CInt(Programma.Righe(Db, "SELECT COUNT(*) FROM BilanciRigheRettificate WHERE BilancioID = " & Codice)(0))
    End Function

    <Fact>
    Public Sub Genera_ApplicaLeRettificheScelteEApreIlDettaglio()
        Rettificato.Crea(Prg, Db, 11)
        Dim Main As Form = FinestraPrincipale()
        Dim f As GestioneRettificato = Rettificato.Apri(Prg.NuovoAppEnv(Programma.Azienda), Main, 11)

        ' The value stays -1 until the detail screen opens, so the assertion can tell a detail
        ' that never opened from an empty one.
        Dim Conti As Integer = -1
        ' Both handlers are arranged before btnGenera is pressed. The first confirms the choice of
        ' adjustments with the first toolbar button, and the second counts the detail's rows and
        ' closes it.
        QuandoAperta(Of SelezionaRettifiche)(Sub(s) Premi(s, "ConfToolBar", CType(Membro(s, "ConfToolBar"), ToolBar).Buttons(0)))
        QuandoAperta(Of DettaglioRettificato)(Sub(d)
                                                   Conti = d.ListGrid.MasterView.RowCount
                                                   d.Close()
                                               End Sub)
        Premi(f, "CmdToolBar", Membro(f, "btnGenera"))

        ' The detail lists one row for each account of the balance.
        Assert.Equal(Bilancio.Conti, Conti)
        ' 10 more on the receivables (A, Dare) and on the payables (P, Avere).
        Assert.Equal({"110.40", "190.30"}, Programma.Righe(Db, "SELECT CAST(Importo AS DECIMAL(19,2)) FROM BilanciRigheRettificate WHERE BilancioID = 11 AND Conto IN ('10', '20') AND Sottoconto = '001' ORDER BY Conto"))
        ' Account 91 is the total: 300.8 plus the same 10 of the adjustment.
        Assert.Equal("310.80", Programma.Righe(Db, "SELECT CAST(Importo AS DECIMAL(19,2)) FROM BilanciRigheRettificate WHERE BilancioID = 11 AND Conto = '91'")(0))
        f.Close()
        Main.Close()
    End Sub

    <Fact>
    Public Sub Elimina_CancellaIlBilancioRettificato()
        Rettificato.Crea(Prg, Db, 12)
        Dim Main As Form = FinestraPrincipale()
        Dim f As GestioneRettificato = Rettificato.Apri(Prg.NuovoAppEnv(Programma.Azienda), Main, 12)
        Rettificato.Genera(f)
        ' After generation there is one adjusted row for each balance row.
        Assert.Equal(Bilancio.Righe.GetLength(0), Righe(12))

        ' This answers Yes to the confirmation the delete button asks for.
        RispondiAlMessaggio(DialogResult.Yes)
        Premi(f, "CmdToolBar", Membro(f, "btnElimina1"))

        Assert.Equal(0, Righe(12))
        ' The balance itself stays.
        Assert.Single(Programma.Righe(Db, "SELECT Codice FROM BilanciTeste WHERE Codice = 12"))
        f.Close()
        Main.Close()
    End Sub

    <Fact>
    Public Sub GeneraEdElimina_RifiutatiSeBloccatoONonGenerato()
        Rettificato.Crea(Prg, Db, 13)
        Dim Main As Form = FinestraPrincipale()
        Dim f As GestioneRettificato = Rettificato.Apri(Prg.NuovoAppEnv(Programma.Azienda), Main, 13)

        ' Not generated yet: nothing to delete.
        Dim Messaggio As Text.StringBuilder = RispondiAlMessaggio(DialogResult.OK)
        Premi(f, "CmdToolBar", Membro(f, "btnElimina1"))
        Assert.Contains("non è stato generato", Messaggio.ToString)

        ' A locked balance is neither generated nor deleted.
        CType(Membro(f, "prvTesteBilancio"), AppDb.AppDbTable).Item("BloccaBilancio") = "T"
        Messaggio = RispondiAlMessaggio(DialogResult.OK)
        Premi(f, "CmdToolBar", Membro(f, "btnGenera"))
        Assert.Contains("bloccato", Messaggio.ToString)
        ' The refused generation wrote no adjusted rows.
        Assert.Equal(0, Righe(13))
        f.Close()
        Main.Close()
    End Sub

    <Fact>
    Public Sub NoteDiBilancio_SalvaEdEliminaLaNota()
        Rettificato.Crea(Prg, Db, 14)
        ' Any note of balance 14 left by another test is removed, so the first save starts from
        ' none.
        Programma.Esegui(Db, "DELETE FROM BilanciMemo WHERE Codice = 14")
        Dim Main As Form = FinestraPrincipale()
        Dim f As GestioneRettificato = Rettificato.Apri(Prg.NuovoAppEnv(Programma.Azienda), Main, 14)

        ' The note is saved three times in turn: new text, a replacement, and empty text.
        For Each Testo As String In New String() {"Prima nota", "Nota rivista", ""}
            QuandoAperta(Of NoteDiBilancio)(Sub(n)
                                                 CType(Membro(n, "txtContenuto"), TextBox).Text = Testo
                                                 CType(Membro(n, "btnSalva"), Button).PerformClick()
                                             End Sub)
            Clicca(Membro(f, "miNoteDiBilancio"))
            ' After each save the table holds exactly the saved text as a single row. After the
            ' empty text it holds no row at all.
            Assert.Equal(IIf(Testo = "", New String() {}, {Testo}), Programma.Righe(Db, "SELECT Contenuto FROM BilanciMemo WHERE Codice = 14"))
        Next
        f.Close()
        Main.Close()
    End Sub
    <Fact>
    Public Sub Dettaglio_ElencaLeRettificheDelConto()
        Rettificato.Crea(Prg, Db, 15)
        Dim Main As Form = FinestraPrincipale()
        Dim f As GestioneRettificato = Rettificato.Apri(Prg.NuovoAppEnv(Programma.Azienda), Main, 15)
        Rettificato.Genera(f)

        Dim Elenco As New List(Of String)
        QuandoAperta(Of DettaglioRettificato)(Sub(d)
                                                   ' The first account, 10, is the focused row.
                                                   Premi(d, "CmdToolBar", Membro(d, "btnRettifiche"))
                                                   Dim z As AppWindows.ZoomForm = Application.OpenForms.OfType(Of AppWindows.ZoomForm).Single
                                                   ' The list is grouped by type: group rows have no data row.
                                                   For i As Integer = 0 To z.ZoomGrid.GridView2.RowCount - 1
                                                       Dim r As DataRow = z.ZoomGrid.GridView2.GetDataRow(i)
                                                       ' Dare is formatted with two decimals in the
                                                       ' invariant culture, so the expected text uses a dot
                                                       ' whatever the machine's culture.
                                                       If r IsNot Nothing Then Elenco.Add(r("Numero") & " " & r("Descrizione") & " " & r("Conto") & "/" & r("Sottoconto") & " " & CDec(r("Dare")).ToString("0.00", Globalization.CultureInfo.InvariantCulture))
                                                   Next
                                                   z.Close()
                                                   d.Close()
                                               End Sub)
        Premi(f, "CmdToolBar", Membro(f, "btnDettaglio"))

        ' Account 10 has exactly one adjustment: number 1, on 10/001, with 10 in Dare.
        Assert.Equal({"1 Fattura da ricevere 10/001 10.00"}, Elenco)
        f.Close()
        Main.Close()
    End Sub
    <Fact>
    Public Sub Dettaglio_PercentualiConIDecimaliScelti()
        Rettificato.Crea(Prg, Db, 19)
        ' Costs as a percentage of revenues.
        Programma.Esegui(Db, "INSERT INTO BilanciFormule (BilancioID, Conto, SottoConto, Tipo, Formula) VALUES (19, '40', '000', 2, 'CONTO(''40'')/CONTO(''50'')*100')")
        Dim Main As Form = FinestraPrincipale()
        Dim f As GestioneRettificato = Rettificato.Apri(Prg.NuovoAppEnv(Programma.Azienda), Main, 19)
        Rettificato.Genera(f)

        QuandoAperta(Of DettaglioRettificato)(Sub(d)
                                                   ' This nested handler is arranged before
                                                   ' btnPercentuale is pressed. It sets one decimal and
                                                   ' confirms the dialog.
                                                   QuandoAperta(Of ParametriPercentuale)(Sub(p)
                                                                                              p.Decimali = 1
                                                                                              CType(Membro(p, "btnOK"), Button).PerformClick()
                                                                                          End Sub)
                                                   Premi(d, "CmdToolBar", Membro(d, "btnPercentuale"))
                                                   d.Close()
                                               End Sub)
        Premi(f, "CmdToolBar", Membro(f, "btnDettaglio"))

        ' 60.25 / 80.75 * 100 on the one decimal chosen in the dialog, not the balance's two.
        Assert.Equal({"74.60"}, Programma.Righe(Db, "SELECT CAST(Percentuale AS DECIMAL(19,2)) FROM BilanciRigheRettificate WHERE BilancioID = 19 AND Conto = '40' AND Sottoconto = '000'"))
        f.Close()
        Main.Close()
    End Sub
    <Fact>
    Public Sub Stampe_ReportDelBilancioTrascodificatoConLeRettifiche()
        Rettificato.Crea(Prg, Db, 16)
        Dim Main As Form = FinestraPrincipale()
        Dim f As GestioneRettificato = Rettificato.Apri(Prg.NuovoAppEnv(Programma.Azienda), Main, 16)

        ' The viewer reads the report file from the Report folder of the running program, which
        ' under the test runner has none: the data and the file name handed to it are checked.
        Dim Report As String = "", Righe As New List(Of String)
        RispondiAlMessaggio(DialogResult.OK)
        ' The handler records the report name and the rows handed to the viewer, so no report file
        ' is needed.
        QuandoAperta(Of frmReportView)(Sub(r)
                                           Report = r.rptName
                                           For Each Riga As DataRow In r.rptTable.Rows
                                               Righe.Add(Riga("Conto") & "/" & Riga("SottoConto") & " " & Riga("CodConto") & " " & Riga("Descrizione"))
                                           Next
                                       End Sub)
        Clicca(Membro(f, "MenuItem3"))

        Assert.Equal("rptRettificheBT.rpt", Report)
        ' The source figures transcoded on the sub-account and the adjustment entries on it.
        Assert.Contains("10/001 C101 Dato C101", Righe)
        ' An adjustment row starts with the sub-account and ends with its description. The code
        ' between them is not compared.
        Assert.Contains(Righe, Function(r) r.StartsWith("10/001") And r.EndsWith("Fattura da ricevere"))
        f.Close()
        Main.Close()
    End Sub
    <Fact>
    Public Sub Genera_RettificheIntercompanySulleVociVersoLaSocieta()
        ' Intercompany adjustment 2 (type 100): 30 more receivables and 20 more payables towards
        ' company 782, which already has 50 of receivables from this company's figures.
        Rettificato.Crea(Prg, Db, 17)
        ' The test adds adjustment 2 of type 100 with rows towards company 782, and the original
        ' intercompany receivable of 50 from company 781 to 782.
        Programma.Esegui(Db, "INSERT INTO RettificheTeste (BilancioID, Numero, Tipo, Descrizione, Abilita) VALUES (17, 2, 100, 'Partite verso Beta', 'T')",
                   "INSERT INTO RettificheRighe (BilancioID, Numero, Codice, Conto, Sottoconto, TipoConto, Dare, Avere, CodAziendaA) VALUES (17, 2, 1703, '10', '001', 'A', 30, 0, 782)",
                   "INSERT INTO RettificheRighe (BilancioID, Numero, Codice, Conto, Sottoconto, TipoConto, Dare, Avere, CodAziendaA) VALUES (17, 2, 1704, '20', '001', 'P', 0, 20, 782)",
                   "INSERT INTO Intercompany (BilancioID, Conto, Sottoconto, TipoConto, AziendaSrcID, AziendaDestID, TipoIntercompany, Origine, DiArea, Escludi, Importo, ImportoSD, PercCompetenza, RettificaImporto) VALUES (17, '10', '001', 'A', 781, 782, 0, 0, 'F', 'F', 50, 0, 1, 0)")
        Dim Main As Form = FinestraPrincipale()
        Dim f As GestioneRettificato = Rettificato.Apri(Prg.NuovoAppEnv(Programma.Azienda), Main, 17)
        Rettificato.Genera(f)

        ' The adjusted copy of the intercompany figures: Dare - Avere added on an asset,
        ' Avere - Dare on a liability. The original figures stay.
        Assert.Equal({"0 10 50.00", "1 10 80.00", "1 20 20.00"}, Programma.Righe(Db, "SELECT TipoIntercompany, Conto, CAST(Importo AS DECIMAL(19,2)) FROM Intercompany WHERE BilancioID = 17 ORDER BY TipoIntercompany, Conto"))
        ' Intercompany adjustments leave the balance's amounts alone.
        Assert.Equal("110.40", Programma.Righe(Db, "SELECT CAST(Importo AS DECIMAL(19,2)) FROM BilanciRigheRettificate WHERE BilancioID = 17 AND Conto = '10' AND Sottoconto = '001'")(0))
        f.Close()
        Main.Close()
    End Sub
    <Fact>
    Public Sub Tabelle_CopiaLeTabelleDellaStrutturaDelBilancio()
        ' A company's own balance, as Nuovo makes it (no holding), on structure 1, which has one table.
        Rettificato.Crea(Prg, Db, 18)
        Programma.Esegui(Db, "UPDATE BilanciTeste SET CodHolding = -1 WHERE Codice = 18")
        ' The template table 9181 is bound to structure 1 (CodEntitaColl 1, Tipo −2) and has one
        ' cell worth 42. It is deleted before the insert so a leftover row cannot clash.
        Programma.Esegui(Programma.Catalogo, "DELETE FROM TabelleTesta WHERE Codice = 9181", "DELETE FROM TabelleCelleContNum WHERE Codice = 9181",
                         "INSERT INTO TabelleTesta (Codice, CodInterno, CodEntitaColl, Descrizione, Tipo, Natura, NumRighe, NumColonne, RiduzioneCifre, TraduzioneDefault) VALUES (9181, 'CRED18', 1, 'Crediti', -2, 1, 1, 1, 0, 1)",
                         "INSERT INTO TabelleCelleContNum (Codice, PosRiga, PosCol, Valore1, Valore2) VALUES (9181, 1, 1, 42, 42)")
        Dim Main As Form = FinestraPrincipale()
        Dim f As GestioneRettificato = Rettificato.Apri(Prg.NuovoAppEnv(Programma.Azienda), Main, 18)

        Dim Messaggio As Text.StringBuilder = RispondiAlMessaggio(DialogResult.Yes)
        Premi(f, "CmdToolBar", Membro(f, "btnTabelle"))

        Assert.Contains("Generare Tabelle al Bilancio?", Messaggio.ToString)
        ' The generated copy is bound to balance 18 with Tipo 2 and keeps the cell value 42.
        Assert.Equal({"CRED18 42.00"}, Programma.Righe(Db, "SELECT T.CodInterno, CAST(N.Valore1 AS DECIMAL(19,2)) FROM TabelleTesta T JOIN TabelleCelleContNum N ON N.Codice = T.Codice WHERE T.CodEntitaColl = 18 AND T.Tipo = 2"))
        ' The template's catalog rows are removed, so other tests sharing the catalog do not find
        ' table 9181.
        Programma.Esegui(Programma.Catalogo, "DELETE FROM TabelleTesta WHERE Codice = 9181", "DELETE FROM TabelleCelleContNum WHERE Codice = 9181")
        ' ToArray takes a snapshot first, because closing a form changes Application.OpenForms
        ' while it is being enumerated.
        For Each t As TabelleTesta In Application.OpenForms.OfType(Of TabelleTesta).ToArray
            t.Close()
        Next
        f.Close()
        Main.Close()
    End Sub
End Class
