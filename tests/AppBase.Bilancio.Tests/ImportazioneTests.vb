''' <summary>
''' Importazione Dati, as the main window opens it (F17): one file with the balance data of many
''' companies, each under its external code.
''' </summary>
<Collection("Archivio")>
Public Class ImportazioneTests
    ''' <summary>
    ''' The shared archive fixture comes from the "Archivio" collection. Every test here works on
    ''' its company and catalog databases and on files written into its folder.
    ''' </summary>
    Private ReadOnly Arc As Archivio
    Private ReadOnly Env As AppEnv

    ''' <summary>
    ''' xUnit builds a new instance for each test, so the constructor runs once per test. Svuota
    ''' comes first, and only then is Env built from the emptied archive.
    ''' </summary>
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
        ' Only the company Azienda gets balance 100. The file's second external code, EXT902, is
        ' given no balance, which makes it the skipped case.
        Arc.Bilancio(Archivio.Azienda, 100, "Bilancio 2025", "T")
        Dim NomeFile As String = Path.Combine(Arc.Cartella, "Gruppo.csv")
        ' Each record holds an external company code, an account, a description and an amount,
        ' with "." for thousands and "," for decimals. Tracing "1.500,50" gives 1500.50 (see the
        ' DatiBilancio assertion). EXT901 has two records and EXT902 has one.
        File.WriteAllLines(NomeFile, {"EXT901;C01;Clienti Italia;1.500,50", "EXT901;F01;Fornitori;-900", "EXT902;C01;Clienti;10"})
        ' The texts of the messages shown while the window works are collected in Testi. They are
        ' checked only after Stop.
        Dim Messaggi As New Risposte()
        Using f As New ImportazioneDati
            f.AppEnv = Env
            ' Show and then DoEvents let the window finish loading before its fields are filled
            ' in. Writing to the controls before that could be overwritten by the load.
            f.Show()
            Application.DoEvents()
            Scrivi(Campo(f, "LookUpTracciato"), Archivio.TracciatoGruppo)
            ' The file field's Text is set directly. Setting it does not go through Scrivi as the
            ' layout does.
            CType(Campo(f, "ButtonEditFile"), DorleMex.XtraEditors.ButtonEdit).Text = NomeFile
            CType(Campo(f, "btnImporta"), Button).PerformClick()

            ' The result grid has one row per external code, in the order the codes appear in the
            ' file.
            Dim Esito As DataTable = CType(CType(Campo(f, "AppGrid1"), AppComponents.AppGrid).DataSource, DataTable)
            Dim Definizione As Object = Archivio.Valore(Archivio.Db(Archivio.Azienda), "SELECT DatiBilancioID FROM BilanciDatiBilancio WHERE BilancioID=100")
            ' The skipped EXT902 row has empty Bilancio and Dati, which gives the two extra
            ' spaces. The imported row shows the description of balance 100, the new data set's
            ' code and its count of records.
            Assert.Equal({"EXT901 Bilancio 2025 " & Definizione.ToString & " 2 righe importate", _
                          "EXT902   Nessun bilancio predefinito del periodo con la struttura e il tipo dei parametri di importazione"}, _
                         (From r As DataRow In Esito.Rows Select r("Societa") & " " & r("Bilancio").ToString & " " & r("Dati").ToString & " " & r("Esito")).ToArray)
            ' The data set header records the description, kind B, layout 902, the bare file name
            ' without its folder, and Periodo 1.
            Assert.Equal("Gruppo B 902 Gruppo.csv 1", Archivio.Righe(Archivio.Db(Archivio.Azienda), "SELECT Descrizione, Tipo, CodTracciato, NomeFile, Periodo FROM DefinizioneDatiExt WHERE Codice=" & Definizione.ToString))
            ' Amounts are stored with five decimals: "1.500,50" becomes 1500.50000 and "-900"
            ' becomes -900.00000. Only the two EXT901 records land under this data set.
            Assert.Equal("C01 Clienti Italia 1500.50000|F01 Fornitori -900.00000", Archivio.Righe(Archivio.Db(Archivio.Azienda), "SELECT CodConto, Descrizione, Importo FROM DatiBilancio WHERE CodDefinizione=" & Definizione.ToString & " ORDER BY CodConto"))
            ' Nothing is written to the other company's database, although its DatiBilancio table
            ' is reachable.
            Assert.Equal(0, CInt(Archivio.Valore(Archivio.Db(Archivio.AltraAzienda), "SELECT COUNT(*) FROM DatiBilancio")))
        End Using
        Messaggi.Stop()
        ' The message counts distinct companies: three records give 2 società.
        Assert.Equal({"Importazione completata: 2 società trovate nel file."}, Messaggi.Testi.ToArray)
    End Sub

    ''' <summary>
    ''' Importazione Tabelle (F1): the rows of a structure's table with an import layout, under a
    ''' company's external code and the table's external code, go to the company's default balance
    ''' as a new table data set linked under the table's internal code.
    ''' </summary>
    <Fact>
    Public Sub TabellaDiUnaSocietaNelSuoBilancio()
        ' A table header (internal code CRED, external code TAB1, layout 903) is added to the
        ' catalog, along with layout 903. The layout's five fields map to CodLocDB, CodTabella and
        ' PosRiga as keys, then to Descrizione and Valore.
        Archivio.Esegui(Archivio.Catalogo, _
                 "INSERT INTO TabelleTesta (Codice, CodInterno, CodEntitaColl, Descrizione, Tipo, Natura, NumRighe, NumColonne, RiduzioneCifre, TraduzioneDefault, CodEsterno, TracciatoID) " & _
                 "VALUES (9301, 'CRED', 1, 'Crediti per scadenza', -2, 1, 2, 1, 0, 1, 'TAB1', 903)", _
                 "INSERT INTO Tracciati_Teste (Codice, Sequenza, Descrizione, NomeTabella, TipoFlusso, SeparatoreCampo, SeparatoreDecimali, SeparatoreMigliaia, NonImportareRigaSeErrore, TabellaLocale) " & _
                 "VALUES (903, 1, 'Tabelle di gruppo', 'TabelleFisse', 0, ';', ',', '.', 'F', 'F')", _
                 "INSERT INTO Tracciati_Righe (Codice, Sequenza, NomeCampoExt, CampoExtDa, CampoExtA, NomeCampoInt, TipoCampoInt, Chiave) VALUES (903, 1, 'Campo1', 1, NULL, 'CodLocDB', 10, 'T')", _
                 "INSERT INTO Tracciati_Righe (Codice, Sequenza, NomeCampoExt, CampoExtDa, CampoExtA, NomeCampoInt, TipoCampoInt, Chiave) VALUES (903, 1, 'Campo2', 2, NULL, 'CodTabella', 10, 'T')", _
                 "INSERT INTO Tracciati_Righe (Codice, Sequenza, NomeCampoExt, CampoExtDa, CampoExtA, NomeCampoInt, TipoCampoInt, Chiave) VALUES (903, 1, 'Campo3', 3, NULL, 'PosRiga', 10, 'T')", _
                 "INSERT INTO Tracciati_Righe (Codice, Sequenza, NomeCampoExt, CampoExtDa, CampoExtA, NomeCampoInt, TipoCampoInt, Chiave) VALUES (903, 1, 'Campo4', 4, NULL, 'Descrizione', 10, 'F')", _
                 "INSERT INTO Tracciati_Righe (Codice, Sequenza, NomeCampoExt, CampoExtDa, CampoExtA, NomeCampoInt, TipoCampoInt, Chiave) VALUES (903, 1, 'Campo5', 5, NULL, 'Valore', 1, 'F')")
        ' The catalog rows added above are deleted in Finally, so a failing assertion still leaves
        ' layout 903 and table 9301 out of later tests.
        Try
            Arc.Bilancio(Archivio.Azienda, 100, "Bilancio 2025", "T")
            Dim NomeFile As String = Path.Combine(Arc.Cartella, "Tabelle.csv")
            ' The file has two records for EXT901 and TAB1, at positions 1 and 2. The second
            ' amount has no decimal part.
            File.WriteAllLines(NomeFile, {"EXT901;TAB1;1;Entro l'esercizio;1.000,00", "EXT901;TAB1;2;Oltre l'esercizio;250"})
            Dim Messaggi As New Risposte()
            Using f As New ImportazioneTabelle
                f.AppEnv = Env
                f.Show()
                Application.DoEvents()
                ' No layout is chosen in this window. The layout comes from the TracciatoID of the
                ' table whose CodEsterno matches the record's second field.
                CType(Campo(f, "ButtonEditFile"), DorleMex.XtraEditors.ButtonEdit).Text = NomeFile
                CType(Campo(f, "btnImporta"), Button).PerformClick()

                ' The new data set is found through the link table by balance and by the table's
                ' internal code CRED, not by its external code.
                Dim Definizione As Object = Archivio.Valore(Archivio.Db(Archivio.Azienda), "SELECT DatiTabelleID FROM BilanciDatiTabelle WHERE BilancioID=100 AND CodInternoTab='CRED'")
                Dim Esito As DataTable = CType(CType(Campo(f, "AppGrid1"), AppComponents.AppGrid).DataSource, DataTable)
                ' Compared with the balance data grid, this grid adds the table's description.
                Assert.Equal({"EXT901 Crediti per scadenza Bilancio 2025 " & Definizione.ToString & " 2 righe importate"}, _
                             (From r As DataRow In Esito.Rows Select r("Societa") & " " & r("Tabella") & " " & r("Bilancio").ToString & " " & r("Dati").ToString & " " & r("Esito")).ToArray)
                ' The header has kind T and, unlike the balance data header, no Periodo is
                ' asserted.
                Assert.Equal("Crediti per scadenza T 903 Tabelle.csv", Archivio.Righe(Archivio.Db(Archivio.Azienda), "SELECT Descrizione, Tipo, CodTracciato, NomeFile FROM DefinizioneDatiExt WHERE Codice=" & Definizione.ToString))
                ' Each row's Codice joins the table's external code, the row position and 1 with
                ' underscores. For example, TAB1 and PosRiga 2 give TAB1_2_1. "1.000,00" is stored
                ' as 1000.00000.
                Assert.Equal("TAB1_1_1 Entro l'esercizio 1000.00000|TAB1_2_1 Oltre l'esercizio 250.00000", _
                             Archivio.Righe(Archivio.Db(Archivio.Azienda), "SELECT Codice, Descrizione, Valore FROM DatiExtra WHERE CodDefinizione=" & Definizione.ToString & " ORDER BY Codice"))
            End Using
            Messaggi.Stop()
            ' The count is of tables found in the file, so two records of one table give 1.
            Assert.Equal({"Importazione completata: 1 tabelle trovate nel file."}, Messaggi.Testi.ToArray)
        Finally
            ' Field rows are deleted before the layout header, and the table header with them.
            Archivio.Esegui(Archivio.Catalogo, "DELETE FROM TabelleTesta WHERE Codice = 9301", "DELETE FROM Tracciati_Righe WHERE Codice = 903", "DELETE FROM Tracciati_Teste WHERE Codice = 903")
        End Try
    End Sub

    ''' <summary>
    ''' The import window opened on a balance for another kind of data (as the adjusted balance's
    ''' screen opens it): extra-accounting data or external data, through a layout of its table.
    ''' </summary>
    Private Function ImportaNelBilancio(ByVal Tipo As ImportaDatiExt.Tipo, ByVal Tracciato As Integer, ByVal Righe() As String) As Integer
        ' The file name carries the numeric import kind, so the two imports in one test write
        ' different files.
        Dim NomeFile As String = Path.Combine(Arc.Cartella, "Dati" & CInt(Tipo) & ".csv")
        File.WriteAllLines(NomeFile, Righe)
        Using f As New ImportaDatiExt
            f.AppEnv = Env
            ' Balance 100 must already exist in the company database. The window works on it
            ' instead of letting the user pick a company.
            f.CodiceBilancio = 100
            f.TipoImportazione = Tipo
            f.Show()
            Application.DoEvents()
            ' The layout is written before the file name, in the same order as the Importazione
            ' Dati window.
            Scrivi(Campo(f, "LookUpTracciato"), Tracciato)
            Scrivi(Campo(f, "ButtonEditFile"), NomeFile)
            ' This description becomes DefinizioneDatiExt.Descrizione, as the "Dati di prova"
            ' assertions check.
            Scrivi(Campo(f, "txtDescrizione"), "Dati di prova")
            CType(Campo(f, "btnImporta"), Button).PerformClick()
            Dim Elenco As AppComponents.AppGrid = CType(Campo(f, "AppGrid1"), AppComponents.AppGrid)
            ' The list holds exactly one data set even on the second call, after the
            ' extra-accounting set already exists. So the list shows only sets of the chosen kind.
            Assert.Equal(1, Elenco.GridView2.RowCount)
            ' TotData equals the number of records written. Every line of the file must therefore
            ' be imported, with no errors.
            Assert.Equal(Righe.Length, CInt(Elenco.GridView2.GetDataRow(0)("TotData")))
            ' The returned Codice is the data set's code, used by the caller as CodDefinizione.
            Return CInt(Elenco.GridView2.GetDataRow(0)("Codice"))
        End Using
    End Function

    ''' <summary>
    ''' Extra-accounting data and external data are imported into the balance as data sets of
    ''' their kind, each linked to the balance and listed with its row count.
    ''' </summary>
    <Fact>
    Public Sub DatiExtraEDatiEsterniDelBilancio()
        Dim Globale As String = Archivio.Catalogo
        ' Layout 904 feeds DatiExtra and layout 905 feeds DatiEsterni. Both have TabellaLocale 'T'
        ' and a parameter row that sets CodDefinizione to '0'. The key fields are CodInterno for
        ' 904, and CodTabella, PosRiga and Colonna for 905.
        Archivio.Esegui(Globale, _
                 "INSERT INTO Tracciati_Teste (Codice, Sequenza, Descrizione, NomeTabella, TipoFlusso, SeparatoreCampo, SeparatoreDecimali, SeparatoreMigliaia, NonImportareRigaSeErrore, TabellaLocale) VALUES (904, 1, 'Dati extracontabili', 'DatiExtra', 0, ';', ',', '.', 'F', 'T')", _
                 "INSERT INTO Tracciati_Righe_Parametri (Codice, Sequenza, NomeCampoInt, Valore) VALUES (904, 1, 'CodDefinizione', '0')", _
                 "INSERT INTO Tracciati_Righe (Codice, Sequenza, NomeCampoExt, CampoExtDa, CampoExtA, NomeCampoInt, TipoCampoInt, Chiave) VALUES (904, 1, 'Riga', 1, NULL, 'CodInterno', 1, 'T')", _
                 "INSERT INTO Tracciati_Righe (Codice, Sequenza, NomeCampoExt, CampoExtDa, CampoExtA, NomeCampoInt, TipoCampoInt, Chiave) VALUES (904, 1, 'Codice', 2, NULL, 'Codice', 10, 'F')", _
                 "INSERT INTO Tracciati_Righe (Codice, Sequenza, NomeCampoExt, CampoExtDa, CampoExtA, NomeCampoInt, TipoCampoInt, Chiave) VALUES (904, 1, 'Descr', 3, NULL, 'Descrizione', 10, 'F')", _
                 "INSERT INTO Tracciati_Righe (Codice, Sequenza, NomeCampoExt, CampoExtDa, CampoExtA, NomeCampoInt, TipoCampoInt, Chiave) VALUES (904, 1, 'Valore', 4, NULL, 'Valore', 1, 'F')", _
                 "INSERT INTO Tracciati_Teste (Codice, Sequenza, Descrizione, NomeTabella, TipoFlusso, SeparatoreCampo, SeparatoreDecimali, SeparatoreMigliaia, NonImportareRigaSeErrore, TabellaLocale) VALUES (905, 1, 'Dati esterni', 'DatiEsterni', 0, ';', ',', '.', 'F', 'T')", _
                 "INSERT INTO Tracciati_Righe_Parametri (Codice, Sequenza, NomeCampoInt, Valore) VALUES (905, 1, 'CodDefinizione', '0')", _
                 "INSERT INTO Tracciati_Righe (Codice, Sequenza, NomeCampoExt, CampoExtDa, CampoExtA, NomeCampoInt, TipoCampoInt, Chiave) VALUES (905, 1, 'Tabella', 1, NULL, 'CodTabella', 10, 'T')", _
                 "INSERT INTO Tracciati_Righe (Codice, Sequenza, NomeCampoExt, CampoExtDa, CampoExtA, NomeCampoInt, TipoCampoInt, Chiave) VALUES (905, 1, 'Riga', 2, NULL, 'PosRiga', 1, 'T')", _
                 "INSERT INTO Tracciati_Righe (Codice, Sequenza, NomeCampoExt, CampoExtDa, CampoExtA, NomeCampoInt, TipoCampoInt, Chiave) VALUES (905, 1, 'Colonna', 3, NULL, 'Colonna', 10, 'T')", _
                 "INSERT INTO Tracciati_Righe (Codice, Sequenza, NomeCampoExt, CampoExtDa, CampoExtA, NomeCampoInt, TipoCampoInt, Chiave) VALUES (905, 1, 'Valore', 4, NULL, 'Valore', 1, 'F')")
        Try
            Arc.Bilancio(Archivio.Azienda, 100, "Bilancio 2025", "T")
            Dim Societa As String = Archivio.Db(Archivio.Azienda)
            Dim Messaggi As New Risposte()

            ' "1.250,5" is read with "," as the decimal separator and becomes 1250.50000. The
            ' integer "12" becomes 12.00000.
            Dim Extra As Integer = ImportaNelBilancio(ImportaDatiExt.Tipo.DATI_EXTRA, 904, {"1;DIP;Dipendenti;12", "2;MQ;Superficie;1.250,5"})
            ' Extra-accounting data sets get kind E. External data sets (below) get kind S.
            Assert.Equal("Dati di prova E 904", Archivio.Righe(Societa, "SELECT Descrizione, Tipo, CodTracciato FROM DefinizioneDatiExt WHERE Codice=" & Extra))
            Assert.Equal("100", Archivio.Righe(Societa, "SELECT BilancioID FROM BilanciDatiExtra WHERE DatiExtraID=" & Extra))
            Assert.Equal("DIP Dipendenti 12.00000|MQ Superficie 1250.50000", Archivio.Righe(Societa, "SELECT Codice, Descrizione, Valore FROM DatiExtra WHERE CodDefinizione=" & Extra & " ORDER BY Codice"))

            Dim Esterni As Integer = ImportaNelBilancio(ImportaDatiExt.Tipo.DATI_ESTERNI, 905, {"PERS;1;A;10", "PERS;1;B;20", "PERS;2;A;30"})
            Assert.Equal("Dati di prova S 905", Archivio.Righe(Societa, "SELECT Descrizione, Tipo, CodTracciato FROM DefinizioneDatiExt WHERE Codice=" & Esterni))
            Assert.Equal("100", Archivio.Righe(Societa, "SELECT BilancioID FROM BilanciDatiEsterni WHERE DatiEsterniID=" & Esterni))
            ' Ordering by PosRiga and Colonna gives the three records back in file order: row 1
            ' columns A and B, then row 2 column A.
            Assert.Equal("PERS 1 A 10.00000|PERS 1 B 20.00000|PERS 2 A 30.00000", Archivio.Righe(Societa, "SELECT CodTabella, PosRiga, Colonna, Valore FROM DatiEsterni WHERE CodDefinizione=" & Esterni & " ORDER BY PosRiga, Colonna"))
            Messaggi.Stop()
            ' One completion message is shown per import, in call order, each counting the records
            ' read.
            Assert.Equal({"Importazione completata: 2 righe lette, 0 errori.", "Importazione completata: 3 righe lette, 0 errori."}, Messaggi.Testi.ToArray)
        Finally
            Archivio.Esegui(Globale, "DELETE FROM Tracciati_Righe WHERE Codice IN (904, 905)", "DELETE FROM Tracciati_Righe_Parametri WHERE Codice IN (904, 905)", "DELETE FROM Tracciati_Teste WHERE Codice IN (904, 905)")
        End Try
    End Sub

    ''' <summary>A BeforeUpdate handler of the import engines that leaves out the rows with an amount of 13.</summary>
    Private Shared Sub Annulla13(ByRef Cancel As Boolean, ByVal PercentDone As Long, ByRef CurrentRow As DataRow)
        ' Array.IndexOf compares with Object.Equals, and a boxed Decimal equals only another
        ' Decimal of the same value. A field holding the string "13" or an Integer 13 does not
        ' cancel the row. A Decimal 13 in any column does.
        If Array.IndexOf(CurrentRow.ItemArray, 13D) >= 0 Then Cancel = True
    End Sub

    ''' <summary>
    ''' The import engines leave out each row whose BeforeUpdate handler sets Cancel, and only that
    ''' row: balance data (DatiBilImpEngine), and through one layout of a fixed table external data
    ''' (DatiEsterniImpEngine) and the table's data (TableImpEngine).
    ''' </summary>
    <Fact>
    Public Sub RigheAnnullateDaBeforeUpdate()
        ' Layout 906 has the same five fields as layout 903, mapped onto TabelleFisse. One layout
        ' serves both the external data engine and the table engine.
        Archivio.Esegui(Archivio.Catalogo, _
                 "INSERT INTO Tracciati_Teste (Codice, Sequenza, Descrizione, NomeTabella, TipoFlusso, SeparatoreCampo, SeparatoreDecimali, SeparatoreMigliaia, NonImportareRigaSeErrore, TabellaLocale) " & _
                 "VALUES (906, 1, 'Tabella fissa', 'TabelleFisse', 0, ';', ',', '.', 'F', 'F')", _
                 "INSERT INTO Tracciati_Righe (Codice, Sequenza, NomeCampoExt, CampoExtDa, CampoExtA, NomeCampoInt, TipoCampoInt, Chiave) VALUES (906, 1, '1', 1, NULL, 'CodLocDB', 10, 'T')", _
                 "INSERT INTO Tracciati_Righe (Codice, Sequenza, NomeCampoExt, CampoExtDa, CampoExtA, NomeCampoInt, TipoCampoInt, Chiave) VALUES (906, 1, '2', 2, NULL, 'CodTabella', 10, 'T')", _
                 "INSERT INTO Tracciati_Righe (Codice, Sequenza, NomeCampoExt, CampoExtDa, CampoExtA, NomeCampoInt, TipoCampoInt, Chiave) VALUES (906, 1, '3', 3, NULL, 'PosRiga', 10, 'T')", _
                 "INSERT INTO Tracciati_Righe (Codice, Sequenza, NomeCampoExt, CampoExtDa, CampoExtA, NomeCampoInt, TipoCampoInt, Chiave) VALUES (906, 1, '4', 4, NULL, 'Descrizione', 10, 'F')", _
                 "INSERT INTO Tracciati_Righe (Codice, Sequenza, NomeCampoExt, CampoExtDa, CampoExtA, NomeCampoInt, TipoCampoInt, Chiave) VALUES (906, 1, '5', 5, NULL, 'Valore', 1, 'F')")
        ' In each file the first record carries the amount 13 that Annulla13 rejects, and the
        ' second does not.
        File.WriteAllLines(Path.Combine(Arc.Cartella, "Saldi13.csv"), {"EXT901;C01;Clienti;13", "EXT901;F01;Fornitori;-9"})
        File.WriteAllLines(Path.Combine(Arc.Cartella, "Tabella13.csv"), {"EXT901;TAB1;1;Entro;13", "EXT901;TAB1;2;Oltre;7"})
        Try
            ' The engine is built directly, without a window. It takes the layouts, the bare file
            ' name, the folder and Env.
            Dim Saldi As New ImpExpData.DatiBilImpEngine({Archivio.TracciatoGruppo}, "Saldi13.csv", Arc.Cartella, Env)
            ' TrovatiDati supplies the data set code 77 and an empty table of existing data with a
            ' CodConto column. The engine thus sees a data set with no accounts yet.
            AddHandler Saldi.TrovatiDati, Sub(ByRef Info As ImpExpData.InfoTrovatiDatiEventArgs)
                                              Info.CodDefinizione = 77
                                              Info.DatiBilancioEsistenti = New DataTable
                                              Info.DatiBilancioEsistenti.Columns.Add("CodConto")
                                          End Sub
            AddHandler Saldi.BeforeUpdate, AddressOf Annulla13
            ' LoadStructure runs before ExecImport on each engine, so the layout is read before
            ' the file.
            Saldi.LoadStructure()
            Saldi.ExecImport()
            Dim Esterni As New ImpExpData.DatiEsterniImpEngine({906}, "Tabella13.csv", Arc.Cartella, Env)
            AddHandler Esterni.TrovatiDati, Sub(ByRef Info As ImpExpData.InfoTrovatiDatiEsterniEventArgs) Info.CodDefinizione = 78
            AddHandler Esterni.BeforeUpdate, AddressOf Annulla13
            Esterni.LoadStructure()
            Esterni.ExecImport()
            ' This table stands in for TabelleTesta rows: internal code, external code and layout.
            ' It lets TAB1 records be routed to layout 906.
            Dim Tabelle As New DataTable
            Tabelle.Columns.Add("CodInterno")
            Tabelle.Columns.Add("CodEsterno")
            Tabelle.Columns.Add("TracciatoID", GetType(Integer))
            Tabelle.Rows.Add("CRED", "TAB1", 906)
            ' Select() with no filter passes every row of the table.
            Dim Tabella As New ImpExpData.TableImpEngine(Tabelle.Select(), Nothing, "Tabella13.csv", Arc.Cartella, Env)
            AddHandler Tabella.TrovataTabella, Sub(ByRef Info As ImpExpData.InfoTrovataTabellaEventArgs) Info.CodDefinizione = 79
            AddHandler Tabella.BeforeUpdate, AddressOf Annulla13
            Tabella.LoadStructure()
            Tabella.ExecImport()

            Dim Societa As String = Archivio.Db(Archivio.Azienda)
            ' Only F01 is left, because the C01 record with 13 was cancelled.
            Assert.Equal("F01 -9.00000", Archivio.Righe(Societa, "SELECT CodConto, Importo FROM DatiBilancio WHERE CodDefinizione=77"))
            ' External data hold one row per non-key field, each with PosRiga and Colonna. Row 1's
            ' Descrizione "Entro" survives while its Valore 13 is dropped, because the handler
            ' sees each generated row on its own. Text fields fill Testo and leave Valore empty.
            ' The numeric field does the reverse, which gives the trailing space.
            Assert.Equal("1 Descrizione  Entro|2 Descrizione  Oltre|2 Valore 7.00000 ", Archivio.Righe(Societa, "SELECT PosRiga, Colonna, Valore, Testo FROM DatiEsterni WHERE CodDefinizione=78 ORDER BY PosRiga, Colonna"))
            ' Only position 2 reaches DatiExtra, with Codice TAB1_2_1.
            Assert.Equal("TAB1_2_1 Oltre 7.00000", Archivio.Righe(Societa, "SELECT Codice, Descrizione, Valore FROM DatiExtra WHERE CodDefinizione=79"))
        Finally
            Archivio.Esegui(Archivio.Catalogo, "DELETE FROM Tracciati_Righe WHERE Codice = 906", "DELETE FROM Tracciati_Teste WHERE Codice = 906")
        End Try
    End Sub

    ''' <summary>
    ''' IMPDATI() on A1 of a variable table, with formulas on B1 and C1: a record's first field goes
    ''' to A1, its second past both formula cells to D1.
    ''' </summary>
    <Fact>
    Public Sub ImpdatiSaltaLeCelleConFormula()
        ' This table stands in for the cells of a variable table: keys, position and the content
        ' columns the analyzer reads.
        Dim Celle As New DataTable
        Celle.Columns.Add("Codice", GetType(Integer))
        Celle.Columns.Add("PosRiga", GetType(Integer))
        Celle.Columns.Add("PosCol", GetType(Short))
        For Each Colonna As String In Split("Formula FormulaControllo TipoContenuto Contenuto CodTraduzione Valore1 Valore2 AppCambioRidDec NumeroDecimali Bordo")
            Celle.Columns.Add(Colonna)
        Next
        Dim RigheDefault As New DataTable
        RigheDefault.Columns.Add("Codice", GetType(Integer))
        RigheDefault.Columns.Add("Posizione", GetType(Integer))
        ' Dati holds one data record: a RigaID, a text and a Decimal.
        Dim Dati As New DataTable
        Dati.Columns.Add("RigaID")
        Dati.Columns.Add("Col_1")
        Dati.Columns.Add("Col_2", GetType(Decimal))
        Dati.Rows.Add("1", "Cassa", 10D)
        ' Table 7 has IMPDATI() in row 1, column 1, and formulas in columns 2 and 3 that must stay
        ' untouched.
        Dim Impdati As DataRow = Celle.Rows.Add(7, 1, 1, "IMPDATI()")
        Celle.Rows.Add(7, 1, 2, "A1*2")
        Celle.Rows.Add(7, 1, 3, "B1+1")

        ' Analizza is called on the IMPDATI cell alone. It writes the record into the cells of
        ' that row.
        Call New ImpExpData.AnalizzatoreImportazione(Env, Celle, RigheDefault, Dati).Analizza(Impdati)

        ' Cell 1 now holds "Cassa" as Contenuto and has lost its IMPDATI() formula. Cells 2 and 3
        ' keep their formulas. The Decimal 10 goes to Valore1 of a new cell in column 4. RigaID is
        ' not written to any cell.
        Assert.Equal({"1 Cassa", "2 A1*2", "3 B1+1", "4 10"}, Celle.Select("PosRiga=1", "PosCol").Select(Function(r) r("PosCol") & " " & r("Contenuto") & r("Formula") & r("Valore1")).ToArray)
    End Sub
End Class
