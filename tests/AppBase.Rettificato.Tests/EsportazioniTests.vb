''' <summary>
''' The exports of the adjusted balance from the Genera menu of the Bilancio Rettificato screen:
''' text and Excel files of the balance, the adjustments detail, the comparison of periods.
''' </summary>
<Collection("Programma")>
Public Class EsportazioniTests
    Private ReadOnly Prg As Programma
    Private ReadOnly Db As String = Programma.Database(Programma.Azienda)

    Public Sub New(ByVal Prg As Programma)
        Me.Prg = Prg
    End Sub

    Private Function Generato(ByVal Main As Form, ByVal Codice As Integer) As GestioneRettificato
        Rettificato.Crea(Prg, Db, Codice)
        Dim f As GestioneRettificato = Rettificato.Apri(Prg.NuovoAppEnv(Programma.Azienda), Main, Codice)
        Rettificato.Genera(f)
        Return f
    End Function

    ''' <summary>Runs a menu item of the screen that asks for a file, answering with File (of type Tipo) and OK.</summary>
    Private Function Esporta(ByVal f As GestioneRettificato, ByVal Voce As String, ByVal File As String, Optional ByVal Tipo As Integer = 0) As String
        QuandoFileDialog(File, Tipo)
        Dim Messaggio As Text.StringBuilder = RispondiAlMessaggio(DialogResult.OK)
        Clicca(Membro(f, Voce))
        Return Messaggio.ToString
    End Function

    <Fact>
    Public Sub Esporta_TestoExcelDaModelloEFoglio()
        Dim Main As Form = FinestraPrincipale()
        Dim f As GestioneRettificato = Generato(Main, 21)
        Dim Testo As String = Nuovo(Prg, "Rettificato21.txt"), Modello As String = Nuovo(Prg, "Rettificato21m.xls"), Foglio As String = Nuovo(Prg, "Rettificato21f.xls")

        Assert.Contains("completata", Esporta(f, "MIEsporta", Testo, 1))
        Esporta(f, "MIEsporta", Modello, 2)
        Esporta(f, "MIEsporta", Foglio, 3)

        ' Fixed columns: external account 20, account 6, sub-account 3, description 100, amounts 20.
        Dim Riga As String = File.ReadAllLines(Testo)(1)
        ' Index 21 skips the 20-wide external account and its separator. The 32 characters are the
        ' account padded to 6, a space, the 3-character sub-account, a space and the 21-character
        ' description.
        Assert.Equal("10     001 Crediti verso clienti", Riga.Substring(21, 32))
        ' The last 41 characters are two 20-wide amount fields and the separator between them, and
        ' this takes the first of the two. It holds 110.4, which is 100.4 of the balance plus the
        ' adjustment's 10, written with five decimals and either decimal separator.
        Assert.Matches("^ +110[.,]40000$", Riga.Substring(Riga.Length - 41, 20))
        ' There is one line per balance row, so the file has no header line and line index 1 is
        ' the balance's second row.
        Assert.Equal(Bilancio.Righe.GetLength(0), File.ReadAllLines(Testo).Length)
        ' This is a regular expression, so its dots match any character. The model export is
        ' matched loosely, while the sheet export is compared exactly and repeats the amount in a
        ' second column.
        Assert.Matches("10 001 Crediti verso clienti 110.4", RigaExcel(Modello, "Crediti verso clienti"))
        Assert.Equal("10 001 Crediti verso clienti 110.4 110.4", RigaExcel(Foglio, "Crediti verso clienti"))
        f.Close()
        Main.Close()
    End Sub

    <Fact>
    Public Sub Esporta_RigaSenzaTraduzioneConIlSuoImporto()
        Dim Main As Form = FinestraPrincipale()
        Dim f As GestioneRettificato = Generato(Main, 20)
        ' Deleting the translation of 10/001 for this balance leaves that sub-account with no
        ' description in the balance's language when it is exported.
        Programma.Esegui(Db, "DELETE FROM BilanciTraduzioni WHERE BilancioID = 20 AND Conto = '10' AND SottoConto = '001'")
        Dim Testo As String = Nuovo(Prg, "Rettificato20.txt")

        Esporta(f, "MIEsporta", Testo, 1)

        ' The sub-account with no description for the balance's language is still exported.
        Dim Riga As String = File.ReadAllLines(Testo)(1)
        ' Only the account, the sub-account and the space after them are compared, because the
        ' description field has no text for this row.
        Assert.Equal("10     001 ", Riga.Substring(21, 11))
        Assert.Matches("^ +110[.,]40000$", Riga.Substring(Riga.Length - 41, 20))
        Assert.Equal(Bilancio.Righe.GetLength(0), File.ReadAllLines(Testo).Length)
        f.Close()
        Main.Close()
    End Sub

    <Fact>
    Public Sub EsportaDettaglioRettifiche_ImportoRettificheERettificato()
        Dim Main As Form = FinestraPrincipale()
        Dim f As GestioneRettificato = Generato(Main, 22)
        Dim Dettaglio As String = Nuovo(Prg, "Dettaglio22.xls"), Trascodifica As String = Nuovo(Prg, "Trascodifica22.xls")

        ' The detail export opens a parameter dialog, and pressing its Button1 lets the export go
        ' on. The handler is arranged before the two exports are started.
        QuandoAperta(Of ExpDettRettParam)(Sub(p) CType(Membro(p, "Button1"), Button).PerformClick())
        Esporta(f, "MIExpBillRett", Dettaglio)
        Esporta(f, "MIExpBillRettTras", Trascodifica)

        ' Conto, Sottoconto, Descrizione, Importo, Rettifiche Dare, Rettifiche Avere, Importo Rettificato.
        Assert.Equal("10 001 Crediti verso clienti 100.4 10 0 110.4", RigaExcel(Dettaglio, "Crediti verso clienti"))
        Assert.Equal("20 001 Debiti verso fornitori 180.3 0 10 190.3", RigaExcel(Dettaglio, "Debiti verso fornitori"))
        Assert.Equal("10 000 Crediti 300.8 10 0 310.8", RigaExcel(Dettaglio, "Crediti"))
        ' The transcoded export adds under each sub-account its source figures and its adjustments.
        Assert.Equal("10 001  Crediti verso clienti 100.4 10 0 110.4", RigaExcel(Trascodifica, "Crediti verso clienti"))
        ' A source figure row carries its amount in Importo and zeros in the three columns that
        ' follow. Adjustment row n° 1 carries its 10 only in Rettifiche Dare.
        Assert.Equal("10 001 C101 Dato C101 100.4 0 0 0", RigaExcel(Trascodifica, "Dato C101"))
        Assert.Equal("10 001 n° 1 Fattura da ricevere 0 10 0 0", RigaExcel(Trascodifica, "Fattura da ricevere"))
        f.Close()
        Main.Close()
    End Sub
    <Fact>
    Public Sub EsportaDettaglioRettifiche_FormulaArrotondataCoiDecimaliDelSuoConto()
        Dim Main As Form = FinestraPrincipale()
        Dim f As GestioneRettificato = Generato(Main, 29)
        ' An adjustment with cents; the total of the assets, a formula row, keeps no decimals.
        Programma.Esegui(Db, "UPDATE RettificheRighe SET Dare = 10.4 WHERE BilancioID = 29 AND Dare <> 0",
                   "UPDATE BilanciRighe SET Decimali = 0 WHERE BilancioID = 29 AND Conto = '91'")
        Dim Dettaglio As String = Nuovo(Prg, "Dettaglio29.xls"), Trascodifica As String = Nuovo(Prg, "Trascodifica29.xls")

        QuandoAperta(Of ExpDettRettParam)(Sub(p) CType(Membro(p, "Button1"), Button).PerformClick())
        Esporta(f, "MIExpBillRett", Dettaglio)
        Esporta(f, "MIExpBillRettTras", Trascodifica)

        ' Rettifiche Dare of the total: 10.4 rounded to no decimals.
        Assert.Equal("91 000 Totale attività 300.8 10 0 310.8", RigaExcel(Dettaglio, "Totale attività"))
        Assert.Equal("91 000  Totale attività 300.8 10 0 310.8", RigaExcel(Trascodifica, "Totale attività"))
        f.Close()
        Main.Close()
    End Sub
    <Fact>
    Public Sub EsportaDuePeriodi_AffiancaIBilanciRettificatiDeiPeriodi()
        ' The extra exports are on in the configuration; the balances are prepared for the
        ' consolidation of holding 1: this year's (23, generated here) and last year's (24, whose
        ' adjusted balance has no adjustments).
        Programma.Esegui(Programma.Catalogo, "UPDATE Configurazione SET EsportazioneExtra = 'T' WHERE CodApp = 27",
                   "DELETE FROM Periodi WHERE Codice = 2", "INSERT INTO Periodi (Codice, TipoPeriodo, Mese, Esercizio, DataFine) VALUES (2, 0, 12, 2022, '2022-12-31')")
        ' Balance 24 is created and moved to period 2, whose catalog row was deleted before being
        ' inserted so the insert cannot clash with a row left by another test. Its adjusted rows
        ' are copied from its plain rows with Percentuale 0, so its adjusted receivables stay
        ' 100.4.
        Rettificato.Crea(Prg, Db, 24)
        Programma.Esegui(Db, "UPDATE BilanciTeste SET Periodo = 2 WHERE Codice = 24",
                   "INSERT INTO BilanciRigheRettificate (BilancioID, Conto, Sottoconto, Importo, ImportoSD, Percentuale) SELECT BilancioID, Conto, Sottoconto, Importo, ImportoSD, 0 FROM BilanciRighe WHERE BilancioID = 24")
        Rettificato.Crea(Prg, Db, 23)
        ' Both balances exist at this point, so both can be marked for the consolidation of
        ' holding 1 in one statement.
        Programma.Esegui(Db, "UPDATE BilanciTeste SET CodHolding = 1, PerConsolidare = 'T' WHERE Codice IN (23, 24)")
        Dim Env As AppEnv = Prg.NuovoAppEnv(Programma.Azienda)
        Env.EnvPeriodi.SetPeriodo(1, 2)
        Dim Main As Form = FinestraPrincipale()
        Dim f As GestioneRettificato = Rettificato.Apri(Env, Main, 23)
        Rettificato.Genera(f)
        Dim File As String = Nuovo(Prg, "DuePeriodi23.xls")

        ' Visibility is checked after EsportazioneExtra was set to 'T' for CodApp 27 in the
        ' catalog configuration.
        Assert.True(CType(Membro(f, "MenuItem9"), MenuItem).Visible)
        Clicca(Membro(f, "MenuItem9"))
        ' Single fails the test if the click opened no parameter dialog or more than one.
        Dim p As ParametriExpRett2Periodi = Application.OpenForms.OfType(Of ParametriExpRett2Periodi).Single
        ' Balance sheet: this year against last year; income statement: this year twice.
        Scrivi(Membro(p, "AnnoSP2"), CShort(2022))
        Scrivi(Membro(p, "AnnoCE1"), CShort(2023))
        Scrivi(Membro(p, "MeseCE1"), CShort(12))
        Scrivi(Membro(p, "AnnoCE2"), CShort(2023))
        Scrivi(Membro(p, "EsportaSP"), True)
        Scrivi(Membro(p, "EsportaCE"), True)
        Scrivi(Membro(p, "OutFile"), File)
        ' The answer is arranged before btnEsporta is pressed, and its text is read only after
        ' Attendi returns.
        Dim Messaggio As Text.StringBuilder = RispondiAlMessaggio(DialogResult.OK)
        CType(Membro(p, "btnEsporta"), Button).PerformClick()
        Attendi()

        Assert.Contains("completata", Messaggio.ToString)
        ' Conto, Sottoconto, Descrizione, SP this year, SP last year, CE, CE: an account of the
        ' balance sheet has no income statement amounts, and the other way round.
        Assert.Equal("10 001 Crediti verso clienti 110.4 100.4 0 0", RigaExcel(File, "Crediti verso clienti"))
        ' Both income statement columns show 80.75 because both were set to the same year.
        Assert.Equal("50 001 Vendite 0 0 80.75 80.75", RigaExcel(File, "Vendite"))
        p.Close()
        f.Close()
        Main.Close()
    End Sub
    <Fact>
    Public Sub EsportaDuePeriodi_IlPrimoContoEconomicoPropostoSulPeriodoA()
        ' Period A is December 2023, period B June 2022.
        Programma.Esegui(Programma.Catalogo, "UPDATE Configurazione SET EsportazioneExtra = 'T' WHERE CodApp = 27")
        Rettificato.Crea(Prg, Db, 33)
        Dim Env As AppEnv = Prg.NuovoAppEnv(Programma.Azienda)
        Env.EnvPeriodi.SetPeriodo(1, 6, 2022)
        Dim Main As Form = FinestraPrincipale()
        Dim f As GestioneRettificato = Rettificato.Apri(Env, Main, 33)

        Clicca(Membro(f, "MenuItem9"))
        Dim p As ParametriExpRett2Periodi = Application.OpenForms.OfType(Of ParametriExpRett2Periodi).Single

        ' Each editor's EditValue is turned into a string and the four are joined with spaces. The
        ' expected text puts the first income statement on period A and the second on period B.
        ' The screen is opened without generating.
        Assert.Equal("2023 12 2022 6", Join(New String() {"AnnoCE1", "MeseCE1", "AnnoCE2", "MeseCE2"}.Select(Function(Nome) CStr(CType(Membro(p, Nome), DorleMex.XtraEditors.BaseEdit).EditValue)).ToArray, " "))
        p.Close()
        f.Close()
        Main.Close()
    End Sub
    <Fact>
    Public Sub EsportaXBRL_IstanzaConIFattiDelBilancioRettificato()
        ' Structure 2 with its balance taxonomy 60 and the master data taxonomy 61 of the same
        ' version; the receivables from customers are a fact of the taxonomy, and so is the
        ' company's name among its master data. The euro's unit is the one of the base archives.
        Programma.Esegui(Programma.Catalogo, "DELETE FROM StruttureTeste WHERE Codice = 2", "DELETE FROM XBRLTassonomieTeste WHERE Codice IN (60, 61)",
                   "DELETE FROM XBRLTassonomieRighe WHERE Codice IN (60, 61)", "DELETE FROM XBRLTassonomieDatiAnagrafici WHERE Codice = 61",
                   "INSERT INTO StruttureTeste (Codice, CodStruttura, DescStruttura, CodTradDef, TabellaGlobale, CodTassonomia) VALUES (2, 'XB', 'Schema XBRL', 1, 'T', 60)",
                   "INSERT INTO XBRLTassonomieTeste (Codice, Descrizione, Versione, Tipo, TipoDati, Tassonomia, NameSpace, DataRilascio, Unit, NomeFileSchema) VALUES (60, 'Bilancio', 'v1', 'ese', 1, 'itcc-ci', 'http://www.infocamere.it/itnn/fr/itcc/ci/', '2018-11-04', 'iso4217', 'itcc-ci-ese-2018-11-04.xsd')",
                   "INSERT INTO XBRLTassonomieTeste (Codice, Descrizione, Versione, TipoDati) VALUES (61, 'Dati anagrafici', 'v1', 2)",
                   "INSERT INTO XBRLTassonomieRighe (Codice, TassonomiaID, TipoContenuto, TipoPeriodo) VALUES (60, 'itcc-ci_CreditiVersoClienti', 'M', 'i')",
                   "INSERT INTO XBRLTassonomieRighe (Codice, TassonomiaID, TipoContenuto, TipoPeriodo) VALUES (61, 'itcc-ci_DatiAnagraficiDenominazione', 'A', 'i')",
                   "INSERT INTO XBRLTassonomieDatiAnagrafici (AziendaID, Codice, TassonomiaID, TipoContenuto, Valore) VALUES (781, 61, 'itcc-ci_DatiAnagraficiDenominazione', 'A', 'Alfa Spa')",
                   "UPDATE Aziende SET Stato = '01234567890' WHERE Codice = 781",
                   "DELETE FROM Periodi WHERE Codice = 2", "INSERT INTO Periodi (Codice, TipoPeriodo, Mese, Esercizio, DataFine) VALUES (2, 0, 12, 2022, '2022-12-31')")
        ' Balance 25 is placed on structure 2, which points to taxonomy 60. Its subtotal 10/000
        ' gets the taxonomy's receivables element as its external account, which makes it an XBRL
        ' fact.
        Rettificato.Crea(Prg, Db, 25)
        Programma.Esegui(Db, "UPDATE BilanciTeste SET CodStruttura = 2 WHERE Codice = 25",
                   "UPDATE BilanciRighe SET ContoEsterno = 'itcc-ci_CreditiVersoClienti' WHERE BilancioID = 25 AND Conto = '10' AND Sottoconto = '000'")
        Dim Env As AppEnv = Prg.NuovoAppEnv(Programma.Azienda)
        Env.EnvPeriodi.SetPeriodo(1, 2)
        Env.MenuID = 1
        Dim Main As Form = FinestraPrincipale()
        Dim f As GestioneRettificato = Rettificato.Apri(Env, Main, 25)
        Rettificato.Genera(f)
        Dim Istanza As String = Nuovo(Prg, "Bilancio25.xbrl")

        ' The XBRL menu item must be enabled on this screen before it is clicked.
        Assert.True(CType(Membro(f, "MenuItem7"), MenuItem).Enabled)
        QuandoFileDialog(Istanza)
        ' First currency, no notes; no balance of last year: go on without it.
        Dim Messaggi As List(Of String) = RispondiAiMessaggi(DialogResult.No, DialogResult.No, DialogResult.Yes)
        Clicca(Membro(f, "MenuItem7"))

        Assert.Equal(3, Messaggi.Count)
        Dim Xml As New Xml.XmlDocument
        Xml.Load(Istanza)
        Dim Ns As New Xml.XmlNamespaceManager(Xml.NameTable)
        Ns.AddNamespace("x", "http://www.xbrl.org/2003/instance")
        ' The instance namespace is the taxonomy's NameSpace with its DataRilascio appended, so
        ' the element is looked up under that URI.
        Ns.AddNamespace("itcc-ci", "http://www.infocamere.it/itnn/fr/itcc/ci/2018-11-04")
        Dim Crediti As Xml.XmlElement = Xml.SelectSingleNode("/x:xbrl/itcc-ci:CreditiVersoClienti", Ns)
        ' 310.8 is the adjusted 10/000 subtotal, 300.8 plus 10, written with four decimals. The
        ' context id begins with i, matching the row's TipoPeriodo 'i', and the unit is EUR.
        Assert.Equal("310.8000 i_31-12-2023 EUR", Crediti.InnerText & " " & Crediti.GetAttribute("contextRef") & " " & Crediti.GetAttribute("unitRef"))
        Assert.Equal("iso4217:EUR", Xml.SelectSingleNode("//x:unit[@id='EUR']/x:measure", Ns).InnerText)
        Assert.Equal("Alfa Spa", Xml.SelectSingleNode("/x:xbrl/itcc-ci:DatiAnagraficiDenominazione", Ns).InnerText)
        ' The duration context d_ spans the whole year of the balance's period, from its first day
        ' to its closing day.
        Assert.Equal("2023-01-01 2023-12-31", Xml.SelectSingleNode("//x:context[@id='d_31-12-2023']/x:period/x:startDate", Ns).InnerText & " " & Xml.SelectSingleNode("//x:context[@id='d_31-12-2023']/x:period/x:endDate", Ns).InnerText)
        f.Close()
        Main.Close()
    End Sub
    <Fact>
    Public Sub EsportaTrePeriodi_AffiancaIBilanciScelti()
        ' This year's balance 26 (generated here) and last year's 27 (no adjustments).
        Programma.Esegui(Programma.Catalogo, "UPDATE Configurazione SET EsportazioneExtra = 'T' WHERE CodApp = 27",
                   "DELETE FROM Periodi WHERE Codice = 2", "INSERT INTO Periodi (Codice, TipoPeriodo, Mese, Esercizio, DataFine) VALUES (2, 0, 12, 2022, '2022-12-31')")
        ' Balance 27 is last year's balance in period 2. Its adjusted rows copy its plain rows
        ' with Percentuale 0, so it shows no adjustments.
        Rettificato.Crea(Prg, Db, 27)
        Programma.Esegui(Db, "UPDATE BilanciTeste SET Periodo = 2 WHERE Codice = 27",
                   "INSERT INTO BilanciRigheRettificate (BilancioID, Conto, Sottoconto, Importo, ImportoSD, Percentuale) SELECT BilancioID, Conto, Sottoconto, Importo, ImportoSD, 0 FROM BilanciRighe WHERE BilancioID = 27")
        Dim Main As Form = FinestraPrincipale()
        Dim f As GestioneRettificato = Generato(Main, 26)
        Dim File As String = Nuovo(Prg, "TrePeriodi26.xls")

        Clicca(Membro(f, "MenuItem10"))
        Dim p As ParametriExpRett3Periodi = Application.OpenForms.OfType(Of ParametriExpRett3Periodi).Single
        ' The balance sheet of this year, last year and this year again; no income statement.
        For Each Scelta As Object() In New Object() {New Object() {"ButtonEdit1", 1, 26}, New Object() {"ButtonEdit2", 2, 27}, New Object() {"ButtonEdit3", 1, 26}}
            ' The values are copied into locals declared inside the loop body, so each handler
            ' captures its own period and balance.
            Dim Periodo As Integer = Scelta(1), Codice As Integer = Scelta(2)
            ' The handler expands company 781, then the period, then double-clicks the balance
            ' row, which picks it for the button pressed next.
            QuandoAperta(Of SelezionaBilancio)(Sub(s)
                                                   Dim Aziende As DevExpress.XtraGrid.Views.Grid.GridView = CType(Membro(s, "AppGrid1"), AppComponents.AppGrid).GridView2
                                                   Dim Periodi As DevExpress.XtraGrid.Views.Grid.GridView = Espandi(Aziende, "Codice", 781)
                                                   Dim Bilanci As DevExpress.XtraGrid.Views.Grid.GridView = Espandi(Periodi, "Codice", Periodo)
                                                   DoppioClicRiga(Bilanci, "Codice", Codice)
                                               End Sub)
            PremiPulsante(Membro(p, Scelta(0)))
        Next
        ' With the income statement off, only the three balance sheet columns are filled.
        Scrivi(Membro(p, "EsportaCE"), False)
        Scrivi(Membro(p, "OutFile"), File)
        Dim Messaggio As Text.StringBuilder = RispondiAlMessaggio(DialogResult.OK)
        CType(Membro(p, "btnEsporta"), Button).PerformClick()
        Attendi()

        Assert.Contains("completata", Messaggio.ToString)
        Assert.Equal("Bilancio 26", CType(Membro(p, "ButtonEdit1"), Control).Text)
        ' 110.4, 100.4 and 110.4 follow the order of the choices: balance 26, then 27, then 26
        ' again.
        Assert.Equal("10 001 Crediti verso clienti 110.4 100.4 110.4", RigaExcel(File, "Crediti verso clienti"))
        p.Close()
        f.Close()
        Main.Close()
    End Sub
End Class
