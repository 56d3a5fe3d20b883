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
        Assert.Equal("10     001 Crediti verso clienti", Riga.Substring(21, 32))
        Assert.Matches("^ +110[.,]40000$", Riga.Substring(Riga.Length - 41, 20))
        Assert.Equal(Bilancio.Righe.GetLength(0), File.ReadAllLines(Testo).Length)
        Assert.Matches("10 001 Crediti verso clienti 110.4", RigaExcel(Modello, "Crediti verso clienti"))
        Assert.Equal("10 001 Crediti verso clienti 110.4 110.4", RigaExcel(Foglio, "Crediti verso clienti"))
        f.Close()
        Main.Close()
    End Sub

    <Fact>
    Public Sub EsportaDettaglioRettifiche_ImportoRettificheERettificato()
        Dim Main As Form = FinestraPrincipale()
        Dim f As GestioneRettificato = Generato(Main, 22)
        Dim Dettaglio As String = Nuovo(Prg, "Dettaglio22.xls"), Trascodifica As String = Nuovo(Prg, "Trascodifica22.xls")

        QuandoAperta(Of ExpDettRettParam)(Sub(p) CType(Membro(p, "Button1"), Button).PerformClick())
        Esporta(f, "MIExpBillRett", Dettaglio)
        Esporta(f, "MIExpBillRettTras", Trascodifica)

        ' Conto, Sottoconto, Descrizione, Importo, Rettifiche Dare, Rettifiche Avere, Importo Rettificato.
        Assert.Equal("10 001 Crediti verso clienti 100.4 10 0 110.4", RigaExcel(Dettaglio, "Crediti verso clienti"))
        Assert.Equal("20 001 Debiti verso fornitori 180.3 0 10 190.3", RigaExcel(Dettaglio, "Debiti verso fornitori"))
        Assert.Equal("10 000 Crediti 300.8 10 0 310.8", RigaExcel(Dettaglio, "Crediti"))
        ' The transcoded export adds under each sub-account its source figures and its adjustments.
        Assert.Equal("10 001  Crediti verso clienti 100.4 10 0 110.4", RigaExcel(Trascodifica, "Crediti verso clienti"))
        Assert.Equal("10 001 C101 Dato C101 100.4 0 0 0", RigaExcel(Trascodifica, "Dato C101"))
        Assert.Equal("10 001 n° 1 Fattura da ricevere 0 10 0 0", RigaExcel(Trascodifica, "Fattura da ricevere"))
        f.Close()
        Main.Close()
    End Sub
    <Fact>
    Public Sub EsportaDuePeriodi_AffiancaIBilanciRettificatiDeiPeriodi()
        ' The extra exports are on in the configuration; the balances are prepared for the
        ' consolidation of holding 1: this year's (23, generated here) and last year's (24, whose
        ' adjusted balance has no adjustments).
        Prg.Esegui(Programma.Catalogo, "UPDATE Configurazione SET EsportazioneExtra = 'T' WHERE CodApp = 27",
                   "DELETE FROM Periodi WHERE Codice = 2", "INSERT INTO Periodi (Codice, TipoPeriodo, Mese, Esercizio, DataFine) VALUES (2, 0, 12, 2022, '2022-12-31')")
        Rettificato.Crea(Prg, Db, 24)
        Prg.Esegui(Db, "UPDATE BilanciTeste SET Periodo = 2 WHERE Codice = 24",
                   "INSERT INTO BilanciRigheRettificate (BilancioID, Conto, Sottoconto, Importo, ImportoSD, Percentuale) SELECT BilancioID, Conto, Sottoconto, Importo, ImportoSD, 0 FROM BilanciRighe WHERE BilancioID = 24")
        Rettificato.Crea(Prg, Db, 23)
        Prg.Esegui(Db, "UPDATE BilanciTeste SET CodHolding = 1, PerConsolidare = 'T' WHERE Codice IN (23, 24)")
        Dim Env As AppEnv = Prg.NuovoAppEnv(Programma.Azienda)
        Env.EnvPeriodi.SetPeriodo(1, 2)
        Dim Main As Form = FinestraPrincipale()
        Dim f As GestioneRettificato = Rettificato.Apri(Env, Main, 23)
        Rettificato.Genera(f)
        Dim File As String = Nuovo(Prg, "DuePeriodi23.xls")

        Assert.True(CType(Membro(f, "MenuItem9"), MenuItem).Visible)
        Clicca(Membro(f, "MenuItem9"))
        Dim p As ParametriExpRett2Periodi = Application.OpenForms.OfType(Of ParametriExpRett2Periodi).Single
        ' Balance sheet: this year against last year; income statement: this year twice.
        Scrivi(Membro(p, "AnnoSP2"), CShort(2022))
        Scrivi(Membro(p, "AnnoCE1"), CShort(2023))
        Scrivi(Membro(p, "MeseCE1"), CShort(12))
        Scrivi(Membro(p, "AnnoCE2"), CShort(2023))
        Scrivi(Membro(p, "EsportaSP"), True)
        Scrivi(Membro(p, "EsportaCE"), True)
        Scrivi(Membro(p, "OutFile"), File)
        Dim Messaggio As Text.StringBuilder = RispondiAlMessaggio(DialogResult.OK)
        CType(Membro(p, "btnEsporta"), Button).PerformClick()
        Attendi()

        Assert.Contains("completata", Messaggio.ToString)
        ' Conto, Sottoconto, Descrizione, SP this year, SP last year, CE, CE: an account of the
        ' balance sheet has no income statement amounts, and the other way round.
        Assert.Equal("10 001 Crediti verso clienti 110.4 100.4 0 0", RigaExcel(File, "Crediti verso clienti"))
        Assert.Equal("50 001 Vendite 0 0 80.75 80.75", RigaExcel(File, "Vendite"))
        p.Close()
        f.Close()
        Main.Close()
    End Sub
End Class
