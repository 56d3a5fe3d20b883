''' <summary>
''' Import layouts made on the Tracciati screen (F9) with their fields associated in Campi, and the
''' balance data loaded through them by File › Importa Dati and Dati Bilancio › Importa.
''' </summary>
<Collection("Archivio")>
Public Class TracciatiTests
    Implements IDisposable

    Private ReadOnly Arc As Archivio
    Private ReadOnly Env As AppEnv

    Public Sub New(ByVal Arc As Archivio)
        Me.Arc = Arc
        Arc.Svuota()
        Env = Arc.NuovoAppEnv()
        ' The archive's layouts are written without a file type, which the screen always gives.
        Archivio.Esegui(Archivio.Catalogo, "UPDATE Tracciati_Teste SET TipoFileExt = 0 WHERE TipoFileExt IS NULL")
    End Sub

    Private Function ApriTracciati() As TracciatiTeste
        Dim f As New TracciatiTeste(Env.EnvLanguage)
        f.appenv = Env
        f.MdiParent = Env.ApplContainer
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>A choice in the list of a lookup, as a click on a row of its popup makes it.</summary>
    Private Shared Sub Scegli(ByVal Editor As DorleMex.XtraEditors.LookUpEdit, ByVal Valore As Object)
        Editor.FindForm.ActiveControl = Editor
        Editor.DoPopup()
        Editor.EditValue = Valore
        Editor.DoCloseUp()
    End Sub

    ''' <summary>
    ''' Text typed over an editor's old text, after a click on it (which opens the list of a
    ''' lookup), left for the next editor.
    ''' </summary>
    Private Shared Sub Digita(ByVal Editor As DorleMex.XtraEditors.TextEdit, ByVal Testo As String, ByVal Seguente As Control)
        Editor.FindForm.ActiveControl = Editor
        Editor.SelectAll()
        If TypeOf Editor Is DorleMex.XtraEditors.LookUpEdit Then CType(Editor, DorleMex.XtraEditors.LookUpEdit).DoPopup()
        For Each Carattere As Char In Testo
            Tasto(Carattere)
        Next
        Editor.FindForm.ActiveControl = Seguente
    End Sub

    ''' <summary>
    ''' A new layout head of the table (balance data unless given), with the file's flow and
    ''' separators; Conferma saves it.
    ''' </summary>
    Private Sub NuovoTracciato(ByVal f As TracciatiTeste, ByVal Descrizione As String, ByVal Flusso As Integer, ByVal Separatore As String, Optional ByVal Tabella As String = "DatiBilancio")
        Clicca(f, "Inserisci")
        Scrivi(Campo(f, "Descrizione"), Descrizione)
        Scegli(Campo(f, "NomeTabella"), Tabella)
        Scegli(Campo(f, "TipoFileExt"), 0)
        Scegli(Campo(f, "TipoFlusso"), Flusso)
        If Separatore IsNot Nothing Then Scegli(Campo(f, "SeparatoreCampo"), Separatore)
        Scegli(Campo(f, "SeparatoreDecimali"), ",")
        Scegli(Campo(f, "SeparatoreMigliaia"), ".")
        Conferma(f)
    End Sub

    ''' <summary>
    ''' Campi of the current layout: each field (by name) associated with its columns of the file,
    ''' from and to; the window is then closed.
    ''' </summary>
    Private Sub Associa(ByVal f As TracciatiTeste, ByVal ParamArray Campi()() As Object)
        QuandoAperta(Of TracciatiRighe)(Sub(Righe)
                                            Dim Vista As DevExpress.XtraGrid.Views.Grid.GridView = CType(Campo(Righe, "ListGrid"), AppComponents.AppGrid).GridView2
                                            For Each Voce() As Object In Campi
                                                For i As Integer = 0 To Vista.RowCount - 1
                                                    If Vista.GetDataRow(i)("Nome") = Voce(0) Then Vista.FocusedRowHandle = i
                                                Next
                                                Application.DoEvents()
                                                Clicca(Righe, "Modifica")
                                                Digita(Campo(Righe, "CampoExtDa"), Voce(1), Campo(Righe, "ValoreDefault"))
                                                If Voce.Length > 2 Then Digita(Campo(Righe, "CampoExtA"), Voce(2), Campo(Righe, "ValoreDefault"))
                                                Conferma(Righe)
                                            Next
                                        End Sub, DialogResult.OK)
        Clicca(f, CType(Campo(f, "btnDettaglio"), ToolBarButton))
    End Sub

    ''' <summary>
    ''' The handlers of the head: a separator typed by hand is kept and saved, "A lunghezza fissa"
    ''' turns the separators off, each layout keeps its sample file when moving between rows, the
    ''' check box is saved as T/F, and a saved head has the parameter its table's import sets.
    ''' </summary>
    <Fact>
    Public Sub TestataConSeparatoreDigitatoEFileDiEsempio()
        Using f As TracciatiTeste = ApriTracciati()
            Clicca(f, "Inserisci")
            Scrivi(Campo(f, "Descrizione"), "Saldi a cancelletto")
            Scegli(Campo(f, "NomeTabella"), "DatiBilancio")
            Scegli(Campo(f, "TipoFileExt"), 0)
            Scegli(Campo(f, "TipoFlusso"), 1)
            Assert.False(CType(Campo(f, "SeparatoreCampo"), Control).Enabled)
            Scegli(Campo(f, "TipoFlusso"), 0)
            Assert.True(CType(Campo(f, "SeparatoreCampo"), Control).Enabled)
            Digita(Campo(f, "SeparatoreCampo"), "#", Campo(f, "SeparatoreDecimali"))
            CType(Campo(f, "NonImportareRigaSeErrore"), DorleMex.XtraEditors.CheckEdit).CheckState = CheckState.Checked
            CType(Campo(f, "NomeFilePredef"), Control).Text = "/dati/saldi.txt"
            Conferma(f)
            NuovoTracciato(f, "Saldi a posizioni fisse", 1, Nothing)
            Assert.False(CType(Campo(f, "SeparatoreCampo"), Control).Enabled)
            Assert.Equal("", CType(Campo(f, "NomeFilePredef"), Control).Text)

            Dim Vista As DevExpress.XtraGrid.Views.Grid.GridView = f.ListGrid.GridView2
            For i As Integer = 0 To Vista.RowCount - 1
                If Vista.GetDataRow(i)("Descrizione") = "Saldi a cancelletto" Then Vista.FocusedRowHandle = i
            Next
            Application.DoEvents()
            Assert.Equal("/dati/saldi.txt", CType(Campo(f, "NomeFilePredef"), Control).Text)
            Assert.True(CType(Campo(f, "SeparatoreCampo"), Control).Enabled)
        End Using

        Assert.Equal("# T T|(null) F T", Archivio.Righe(Archivio.Catalogo, "SELECT COALESCE(SeparatoreCampo, '(null)'), NonImportareRigaSeErrore, TabellaLocale FROM Tracciati_Teste WHERE Codice < 900 ORDER BY Codice"))
        Assert.Equal("CodDefinizione|CodDefinizione", Archivio.Righe(Archivio.Catalogo, "SELECT NomeCampoInt FROM Tracciati_Righe_Parametri WHERE Codice < 900 ORDER BY Codice"))
    End Sub

    ''' <summary>
    ''' A delimited layout made on screen, its fields associated by column: File › Importa Dati loads
    ''' the rows of the company's external code into its default balance with exact amounts, and a
    ''' row whose amount is not a number is logged with its own value.
    ''' </summary>
    <Fact>
    Public Sub TracciatoDelimitatoPerImportaDati()
        Arc.Bilancio(Archivio.Azienda, 100, "Bilancio 2025", "T")
        Using f As TracciatiTeste = ApriTracciati()
            NuovoTracciato(f, "Saldi di gruppo CSV", 0, ";")
            Associa(f, New Object() {"CodConto", 2}, New Object() {"CodExt", 1}, New Object() {"Descrizione", 3}, New Object() {"Importo", 4})
        End Using
        Dim Codice As Object = Archivio.Valore(Archivio.Catalogo, "SELECT Codice FROM Tracciati_Teste WHERE Descrizione = 'Saldi di gruppo CSV'")
        Assert.Equal("T", Archivio.Valore(Archivio.Catalogo, "SELECT Utilizzabile FROM Tracciati_Teste WHERE Codice = " & Codice))

        Dim NomeFile As String = Path.Combine(Arc.Cartella, "Gruppo.csv")
        File.WriteAllLines(NomeFile, {"EXT901;C01;Clienti;1.000,40", "EXT901;X999;Errato;12x,50", "EXT901;F01;Fornitori;200,60"})
        Dim Messaggi As New Risposte()
        Using f As New ImportazioneDati
            f.AppEnv = Env
            f.Show()
            Application.DoEvents()
            Scrivi(Campo(f, "LookUpTracciato"), Codice)
            CType(Campo(f, "ButtonEditFile"), DorleMex.XtraEditors.ButtonEdit).Text = NomeFile
            CType(Campo(f, "btnImporta"), Button).PerformClick()
        End Using
        Messaggi.Stop()
        Assert.Equal({"Importazione completata: 1 società trovate nel file."}, Messaggi.Testi.ToArray)
        Assert.Equal("C01 Clienti 1000.40000|F01 Fornitori 200.60000", Archivio.Righe(Archivio.Db(Archivio.Azienda), "SELECT CodConto, Descrizione, Importo FROM DatiBilancio ORDER BY CodConto"))
        Assert.Equal("11 Dato non numerico in campo numerico!" & vbCrLf & "Codice: X999" & vbCrLf & "Valore: 12x,50", Archivio.Righe(Archivio.Db(Archivio.Azienda), "SELECT CodiceErrore, Descrizione FROM DatiExtErroriImp"))
    End Sub

    ''' <summary>
    ''' A fixed-width layout made on screen, its fields associated by their columns from and to,
    ''' the company's external code and the row number among them (not the definition's first
    ''' fields in order): Dati Bilancio › Importa of the balance reads each field from its own
    ''' columns and loads the file with exact amounts.
    ''' </summary>
    <Fact>
    Public Sub TracciatoAPosizioniFissePerDatiBilancio()
        Arc.Bilancio(Archivio.Azienda, 100, "Bilancio 2025", "T")
        Using f As TracciatiTeste = ApriTracciati()
            NuovoTracciato(f, "Saldi a posizioni fisse", 1, Nothing)
            Associa(f, New Object() {"CodExt", 1, 6}, New Object() {"CodInterno", 7, 10}, New Object() {"CodConto", 11, 16}, New Object() {"Descrizione", 17, 28}, New Object() {"Importo", 29, 38})
        End Using
        Dim Codice As Object = Archivio.Valore(Archivio.Catalogo, "SELECT Codice FROM Tracciati_Teste WHERE Descrizione = 'Saldi a posizioni fisse'")

        Dim NomeFile As String = Path.Combine(Arc.Cartella, "Saldi.txt")
        File.WriteAllLines(NomeFile, {"EXT9010001B100  Fornitori     1.000,40", "EXT9010002B200  Clienti         200,60"})
        Dim Messaggi As New Risposte()
        Using f As GestioneBilancioForm = Archivio.ApriBilancioSocieta(Env)
            Clicca(f, "btnDatiBilancio")
            Dim Importa As ImportaDatiExt = Finestra(Of ImportaDatiExt)()
            Scrivi(Campo(Importa, "LookUpTracciato"), Codice)
            Scrivi(Campo(Importa, "ButtonEditFile"), NomeFile)
            Scrivi(Campo(Importa, "txtDescrizione"), "Saldi")
            CType(Campo(Importa, "btnImporta"), Button).PerformClick()
            Importa.Close()
        End Using
        Messaggi.Stop()
        Assert.Equal({"Importazione completata: 2 righe lette, 0 errori."}, Messaggi.Testi.ToArray)
        Assert.Equal("1 B100 Fornitori 1000.40000|2 B200 Clienti 200.60000", Archivio.Righe(Archivio.Db(Archivio.Azienda), "SELECT CodInterno, CodConto, Descrizione, Importo FROM DatiBilancio ORDER BY CodInterno"))
    End Sub

    ''' <summary>
    ''' A layout of fixed tables made on screen, and a table of fixed structure made on the
    ''' structure's tables (Strutture › Tabelle) with that layout and an external code: File ›
    ''' Importa Tabelle finds it and fills its rows into the company's balance.
    ''' </summary>
    <Fact>
    Public Sub TabellaDellaStrutturaPerImportaTabelle()
        Arc.Bilancio(Archivio.Azienda, 100, "Bilancio 2025", "T")
        Using f As TracciatiTeste = ApriTracciati()
            NuovoTracciato(f, "Tabelle di gruppo", 0, ";", "TabelleFisse")
            Associa(f, New Object() {"CodLocDB", 1}, New Object() {"CodTabella", 2}, New Object() {"Descrizione", 4}, New Object() {"PosRiga", 3}, New Object() {"Valore", 5})
        End Using
        Dim Codice As Object = Archivio.Valore(Archivio.Catalogo, "SELECT Codice FROM Tracciati_Teste WHERE Descrizione = 'Tabelle di gruppo'")
        Using s As New StruttureTeste
            s.AppEnv = Env
            s.MdiParent = Env.ApplContainer
            s.Show()
            Application.DoEvents()
            Clicca(s, CType(Campo(s, "btnTabelle"), ToolBarButton))
            Using t As TabelleTesta = Finestra(Of TabelleTesta)()
                Clicca(t, "Inserisci")
                Scrivi(Campo(t, "txtCodInterno"), "CRED")
                Scrivi(Campo(t, "txtDescrizione"), "Crediti per scadenza")
                Scrivi(Campo(t, "lueNatura"), CInt(AppDBBaseClass.TabelleTeste.NaturaTabella.STRUTTURA_FISSA))
                Scrivi(Campo(t, "txtCodEsterno"), "TAB1")
                Scrivi(Campo(t, "lueTracciatoID"), Codice)
                Conferma(t)
            End Using
        End Using
        Assert.Equal("CRED 1 -2 TAB1 " & Codice.ToString, Archivio.Righe(Archivio.Catalogo, "SELECT CodInterno, CodEntitaColl, Tipo, CodEsterno, TracciatoID FROM TabelleTesta"))

        Dim NomeFile As String = Path.Combine(Arc.Cartella, "Tabelle.csv")
        File.WriteAllLines(NomeFile, {"EXT901;TAB1;1;Entro l'esercizio;1.000,40", "EXT901;TAB1;2;Oltre l'esercizio;200,60"})
        Dim Messaggi As New Risposte()
        Using f As New ImportazioneTabelle
            f.AppEnv = Env
            f.Show()
            Application.DoEvents()
            CType(Campo(f, "ButtonEditFile"), DorleMex.XtraEditors.ButtonEdit).Text = NomeFile
            CType(Campo(f, "btnImporta"), Button).PerformClick()
        End Using
        Messaggi.Stop()
        Assert.Equal({"Importazione completata: 1 tabelle trovate nel file."}, Messaggi.Testi.ToArray)
        Assert.Equal("CRED|TAB1_1_1 Entro l'esercizio 1000.40000|TAB1_2_1 Oltre l'esercizio 200.60000", _
                     Archivio.Righe(Archivio.Db(Archivio.Azienda), "SELECT CodInternoTab FROM BilanciDatiTabelle WHERE BilancioID = 100") & "|" & _
                     Archivio.Righe(Archivio.Db(Archivio.Azienda), "SELECT Codice, Descrizione, Valore FROM DatiExtra ORDER BY Codice"))
    End Sub

    ''' <summary>An association edited again in the same Campi window keeps the definition's field type.</summary>
    <Fact>
    Public Sub AssociazioneModificataTieneIlTipo()
        Using f As TracciatiTeste = ApriTracciati()
            NuovoTracciato(f, "Saldi ritoccati", 0, ";")
            Associa(f, New Object() {"CodConto", 2}, New Object() {"Descrizione", 3}, New Object() {"Importo", 9}, New Object() {"Importo", 4})
        End Using
        Assert.Equal("CodConto 2 10|Descrizione 3 10|Importo 4 1", Archivio.Righe(Archivio.Catalogo, "SELECT R.NomeCampoInt, R.CampoExtDa, R.TipoCampoInt FROM Tracciati_Righe R JOIN Tracciati_Teste T ON T.Codice = R.Codice WHERE T.Descrizione = 'Saldi ritoccati' ORDER BY R.NomeCampoInt"))
    End Sub

    ''' <summary>
    ''' Two fields of an expandable layout saved together, one changed in the list and the one on
    ''' screen edited; the definition gives the one on screen a source name and the other none: each
    ''' gets the source name its own definition gives.
    ''' </summary>
    <Fact>
    Public Sub CampiEspansiSalvatiInsieme()
        Archivio.Esegui(Archivio.Catalogo, "INSERT INTO TracciatiDefCampi (Codice, Nome, Descrizione, Tipo, Necessario, Chiave, ValoriNull, NomeCampoExt) VALUES (901, 'A', 'Con nome', 10, 'F', 'F', 'T', '7')", _
                        "INSERT INTO TracciatiDefCampi (Codice, Nome, Descrizione, Tipo, Necessario, Chiave, ValoriNull, NomeCampoExt) VALUES (901, 'B', 'Senza nome', 10, 'F', 'F', 'T', NULL)")
        Using Righe As New TracciatiRighe(Env.EnvLanguage) With {.AppEnv = Env, .CodiceDefinizione = 901, .CodiceTracciato = 800, .Sequenza = 1, .EspandiTracciato = True}
            Righe.Show()
            Application.DoEvents()
            Righe.ListGrid.GridView2.GetDataRow(1)("CampoExtDa") = 2
            Clicca(Righe, "Modifica")
            Scrivi(Campo(Righe, "CampoExtDa"), 1)
            Conferma(Righe)
        End Using
        Assert.Equal("A 07|B 8", Archivio.Righe(Archivio.Catalogo, "SELECT NomeCampoInt, NomeCampoExt FROM Tracciati_Righe WHERE Codice = 800 ORDER BY NomeCampoInt"))
    End Sub

    ''' <summary>The layouts and structure tables the tests made go, with their fields and parameters.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Archivio.Esegui(Archivio.Catalogo, "DELETE FROM TracciatiDefCampi WHERE Codice = 901", "DELETE FROM TabelleTesta WHERE Tipo = -2 AND CodInterno = 'CRED'", "DELETE FROM Tracciati_Righe WHERE Codice < 900", "DELETE FROM Tracciati_Righe_Parametri WHERE Codice < 900", "DELETE FROM Tracciati_Teste WHERE Codice < 900")
    End Sub
End Class
