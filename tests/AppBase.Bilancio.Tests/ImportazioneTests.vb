''' <summary>
''' Importazione Dati, as the main window opens it (F17): one file with the balance data of many
''' companies, each under its external code.
''' </summary>
<Collection("Archivio")>
Public Class ImportazioneTests
    Private ReadOnly Arc As Archivio
    Private ReadOnly Env As AppEnv

    Public Sub New(ByVal Arc As Archivio)
        Me.Arc = Arc
        Arc.Svuota()
        Env = Arc.NuovoAppEnv()
    End Sub

    ''' <summary>
    ''' The data of a company go, as a new data set, to its default balance of the working period
    ''' with the structure and type of the company's import parameters; a company with no such
    ''' balance is listed as skipped.
    ''' </summary>
    <Fact>
    Public Sub DatiDiPiuSocietaNeiLoroBilanci()
        Arc.Bilancio(Archivio.Azienda, 100, "Bilancio 2025", "T")
        Dim NomeFile As String = Path.Combine(Arc.Cartella, "Gruppo.csv")
        File.WriteAllLines(NomeFile, {"EXT901;C01;Clienti Italia;1.500,50", "EXT901;F01;Fornitori;-900", "EXT902;C01;Clienti;10"})
        Dim Messaggi As New Risposte()
        Using f As New ImportazioneDati
            f.AppEnv = Env
            f.Show()
            Application.DoEvents()
            Scrivi(Campo(f, "LookUpTracciato"), Archivio.TracciatoGruppo)
            CType(Campo(f, "ButtonEditFile"), DorleMex.XtraEditors.ButtonEdit).Text = NomeFile
            CType(Campo(f, "btnImporta"), Button).PerformClick()

            Dim Esito As DataTable = CType(CType(Campo(f, "AppGrid1"), AppComponents.AppGrid).DataSource, DataTable)
            Dim Definizione As Object = Arc.Valore(Archivio.Db(Archivio.Azienda), "SELECT DatiBilancioID FROM BilanciDatiBilancio WHERE BilancioID=100")
            Assert.Equal({"EXT901 Bilancio 2025 " & Definizione.ToString & " 2 righe importate", _
                          "EXT902   Nessun bilancio predefinito del periodo con la struttura e il tipo dei parametri di importazione"}, _
                         (From r As DataRow In Esito.Rows Select r("Societa") & " " & r("Bilancio").ToString & " " & r("Dati").ToString & " " & r("Esito")).ToArray)
            Assert.Equal("Gruppo B 902 Gruppo.csv 1", Arc.Righe(Archivio.Db(Archivio.Azienda), "SELECT Descrizione, Tipo, CodTracciato, NomeFile, Periodo FROM DefinizioneDatiExt WHERE Codice=" & Definizione.ToString))
            Assert.Equal("C01 Clienti Italia 1500.50000|F01 Fornitori -900.00000", Arc.Righe(Archivio.Db(Archivio.Azienda), "SELECT CodConto, Descrizione, Importo FROM DatiBilancio WHERE CodDefinizione=" & Definizione.ToString & " ORDER BY CodConto"))
            Assert.Equal(0, CInt(Arc.Valore(Archivio.Db(Archivio.AltraAzienda), "SELECT COUNT(*) FROM DatiBilancio")))
        End Using
        Messaggi.Stop()
        Assert.Equal({"Importazione completata: 2 società trovate nel file."}, Messaggi.Testi.ToArray)
    End Sub

    ''' <summary>
    ''' Importazione Tabelle (F1): the rows of a structure's table with an import layout, under a
    ''' company's external code and the table's external code, go to the company's default balance
    ''' as a new table data set linked under the table's internal code.
    ''' </summary>
    <Fact>
    Public Sub TabellaDiUnaSocietaNelSuoBilancio()
        Arc.Dati(Archivio.Catalogo, _
                 "INSERT INTO TabelleTesta (Codice, CodInterno, CodEntitaColl, Descrizione, Tipo, Natura, NumRighe, NumColonne, RiduzioneCifre, TraduzioneDefault, CodEsterno, TracciatoID) " & _
                 "VALUES (9301, 'CRED', 1, 'Crediti per scadenza', -2, 1, 2, 1, 0, 1, 'TAB1', 903)", _
                 "INSERT INTO Tracciati_Teste (Codice, Sequenza, Descrizione, NomeTabella, TipoFlusso, SeparatoreCampo, SeparatoreDecimali, SeparatoreMigliaia, NonImportareRigaSeErrore, TabellaLocale) " & _
                 "VALUES (903, 1, 'Tabelle di gruppo', 'TabelleFisse', 0, ';', ',', '.', 'F', 'F')", _
                 "INSERT INTO Tracciati_Righe (Codice, Sequenza, NomeCampoExt, CampoExtDa, CampoExtA, NomeCampoInt, TipoCampoInt, Chiave) VALUES (903, 1, 'Campo1', 1, NULL, 'CodLocDB', 10, 'T')", _
                 "INSERT INTO Tracciati_Righe (Codice, Sequenza, NomeCampoExt, CampoExtDa, CampoExtA, NomeCampoInt, TipoCampoInt, Chiave) VALUES (903, 1, 'Campo2', 2, NULL, 'CodTabella', 10, 'T')", _
                 "INSERT INTO Tracciati_Righe (Codice, Sequenza, NomeCampoExt, CampoExtDa, CampoExtA, NomeCampoInt, TipoCampoInt, Chiave) VALUES (903, 1, 'Campo3', 3, NULL, 'PosRiga', 10, 'T')", _
                 "INSERT INTO Tracciati_Righe (Codice, Sequenza, NomeCampoExt, CampoExtDa, CampoExtA, NomeCampoInt, TipoCampoInt, Chiave) VALUES (903, 1, 'Campo4', 4, NULL, 'Descrizione', 10, 'F')", _
                 "INSERT INTO Tracciati_Righe (Codice, Sequenza, NomeCampoExt, CampoExtDa, CampoExtA, NomeCampoInt, TipoCampoInt, Chiave) VALUES (903, 1, 'Campo5', 5, NULL, 'Valore', 1, 'F')")
        Try
            Arc.Bilancio(Archivio.Azienda, 100, "Bilancio 2025", "T")
            Dim NomeFile As String = Path.Combine(Arc.Cartella, "Tabelle.csv")
            File.WriteAllLines(NomeFile, {"EXT901;TAB1;1;Entro l'esercizio;1.000,00", "EXT901;TAB1;2;Oltre l'esercizio;250"})
            Dim Messaggi As New Risposte()
            Using f As New ImportazioneTabelle
                f.AppEnv = Env
                f.Show()
                Application.DoEvents()
                CType(Campo(f, "ButtonEditFile"), DorleMex.XtraEditors.ButtonEdit).Text = NomeFile
                CType(Campo(f, "btnImporta"), Button).PerformClick()

                Dim Definizione As Object = Arc.Valore(Archivio.Db(Archivio.Azienda), "SELECT DatiTabelleID FROM BilanciDatiTabelle WHERE BilancioID=100 AND CodInternoTab='CRED'")
                Dim Esito As DataTable = CType(CType(Campo(f, "AppGrid1"), AppComponents.AppGrid).DataSource, DataTable)
                Assert.Equal({"EXT901 Crediti per scadenza Bilancio 2025 " & Definizione.ToString & " 2 righe importate"}, _
                             (From r As DataRow In Esito.Rows Select r("Societa") & " " & r("Tabella") & " " & r("Bilancio").ToString & " " & r("Dati").ToString & " " & r("Esito")).ToArray)
                Assert.Equal("Crediti per scadenza T 903 Tabelle.csv", Arc.Righe(Archivio.Db(Archivio.Azienda), "SELECT Descrizione, Tipo, CodTracciato, NomeFile FROM DefinizioneDatiExt WHERE Codice=" & Definizione.ToString))
                Assert.Equal("TAB1_1_1 Entro l'esercizio 1000.00000|TAB1_2_1 Oltre l'esercizio 250.00000", _
                             Arc.Righe(Archivio.Db(Archivio.Azienda), "SELECT Codice, Descrizione, Valore FROM DatiExtra WHERE CodDefinizione=" & Definizione.ToString & " ORDER BY Codice"))
            End Using
            Messaggi.Stop()
            Assert.Equal({"Importazione completata: 1 tabelle trovate nel file."}, Messaggi.Testi.ToArray)
        Finally
            Arc.Dati(Archivio.Catalogo, "DELETE FROM TabelleTesta WHERE Codice = 9301", "DELETE FROM Tracciati_Righe WHERE Codice = 903", "DELETE FROM Tracciati_Teste WHERE Codice = 903")
        End Try
    End Sub
End Class
