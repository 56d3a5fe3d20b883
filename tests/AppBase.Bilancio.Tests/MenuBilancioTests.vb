''' <summary>
''' The commands of the Bilancio Società screen's menus that act on the chosen balance: the XBRL
''' export, the reclassified balance, its print and its update, the notes of the balance.
''' </summary>
<Collection("Archivio")>
Public Class MenuBilancioTests
    ''' <summary>
    ''' These come from the shared "Archivio" fixture, and the constructor empties it before each
    ''' test.
    ''' </summary>
    Private ReadOnly Arc As Archivio
    Private ReadOnly Env As AppEnv

    Public Sub New(ByVal Arc As Archivio)
        Me.Arc = Arc
        Arc.Svuota()
        Env = Arc.NuovoAppEnv()
    End Sub

    ''' <summary>
    ''' Societa is the database of the company Azienda. Every balance query here runs on it.
    ''' </summary>
    Private ReadOnly Property Societa() As String
        Get
            Return Archivio.Db(Archivio.Azienda)
        End Get
    End Property

    ''' <summary>
    ''' Apri opens the Bilancio Società screen and focuses the list row with the given Codice. If no
    ''' row matches, the focus is left as the screen set it. The caller must close or dispose the
    ''' returned form.
    ''' </summary>
    Private Function Apri(ByVal Codice As Integer) As GestioneBilancioForm
        Dim f As GestioneBilancioForm = Archivio.ApriBilancioSocieta(Env)
        Dim Vista As DevExpress.XtraGrid.Views.Grid.GridView = f.ListGrid.GridView2
        For i As Integer = 0 To Vista.RowCount - 1
            If CInt(Vista.GetDataRow(i)("Codice")) = Codice Then Vista.FocusedRowHandle = i
        Next
        ' DoEvents lets the focus change reach the screen's handlers before a menu is used.
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>
    ''' Balance 100 (10.001 = 100, 10.002 = 30, adjusted the same) and, made by Nuovo with the
    ''' reclassified kind, its reclassification into a structure with one receivable A.001;
    ''' returns the new balance's code. The menu item of the reclassified kind is offered.
    ''' </summary>
    Private Function Riclassificato(ByVal f As GestioneBilancioForm) As Integer
        Assert.True(CType(Campo(f, "MIFlagBilRicl"), MenuItem).Visible)
        ' The reclassified kind is switched on before Nuovo, so Nuovo offers reclassifications
        ' instead of a plain balance.
        Menu(f, "MIFlagBilRicl")
        Clicca(f, "btnNuovo")
        Dim Zoom As AppWindows.ZoomForm = CType(Campo(f, "currZoomRiclassifiche"), AppWindows.ZoomForm)
        Application.DoEvents()
        ' The zoom lists reclassification 1 only, so its first row is chosen.
        Scegli(Zoom, 0)
        ' The new balance is found as the only one with Origine 2. That holds because the archive
        ' is emptied for each test.
        Dim Codice As Integer = CInt(Archivio.Valore(Societa, "SELECT Codice FROM BilanciTeste WHERE Origine = 2"))
        f.Close()
        Return Codice
    End Function

    Private Sub Strutture()
        Archivio.Esegui(Archivio.Catalogo, _
                 "INSERT INTO StruttureTeste (Codice, CodStruttura, DescStruttura, TipoCE, CodTradDef, StruttCompatibile, TabellaGlobale, EntitaLocale, TipoStruttura) VALUES (2, 'RIC', 'Schema sintetico', 0, 1, 0, 'T', 'T', 0)", _
                 "INSERT INTO StruttureRighe (Codice, Conto, Sottoconto, NaturaConto, TipoConto, Parametro, Escludi, Rettifiche, Somma, CodStile, Decimali, DecimaliSD, VediInConsolid) VALUES (2, 'A', '001', 'P', 'S', 0, 'F', 'T', 'T', 0, 2, 2, 'F')", _
                 "INSERT INTO StruttureRigheTrad (Codice, Conto, SottoConto, CodTraduzione, Descrizione) VALUES (2, 'A', '001', 1, 'Crediti')", _
                 "INSERT INTO StruttureRiclassificheTeste (Codice, Descrizione, StrutturaSrc, StrutturaDest, UsaSecondaDivisa) VALUES (1, 'CEE in sintetico', 1, 2, 'F')", _
                 "INSERT INTO StruttureRiclassifiche (Codice, ContoSrc, SottocontoSrc, ContoDest, SottocontoDest, Segno, Regola, AppRegolaSuSottoConto) VALUES (1, '10', '001', 'A', '001', 1, 0, 'T')", _
                 "INSERT INTO StruttureRiclassifiche (Codice, ContoSrc, SottocontoSrc, ContoDest, SottocontoDest, Segno, Regola, AppRegolaSuSottoConto) VALUES (1, '10', '002', 'A', '001', 1, 0, 'T')")
        Arc.Bilancio(Archivio.Azienda, 100, "Bilancio 2025", "T")
        Archivio.Esegui(Societa, "UPDATE BilanciRighe SET Importo = 100, ImportoSD = 100 WHERE BilancioID = 100 AND Conto = '10' AND Sottoconto = '001'", _
                 "UPDATE BilanciRighe SET Importo = 30, ImportoSD = 30 WHERE BilancioID = 100 AND Conto = '10' AND Sottoconto = '002'", _
                 "INSERT INTO BilanciRigheRettificate (BilancioID, Conto, Sottoconto, Importo, ImportoSD, Percentuale) VALUES (100, '10', '001', 100, 100, 0), (100, '10', '002', 30, 30, 0)")
    End Sub

    ''' <summary>
    ''' Catalog rows are deleted children first. The adjusted lines are deleted in the company
    ''' database, which the archive's emptying may not reach between tests.
    ''' </summary>
    Private Sub TogliStrutture()
        Archivio.Esegui(Archivio.Catalogo, "DELETE FROM StruttureRiclassifiche", "DELETE FROM StruttureRiclassificheTeste", "DELETE FROM StruttureRigheTrad WHERE Codice = 2", "DELETE FROM StruttureRighe WHERE Codice = 2", "DELETE FROM StruttureTeste WHERE Codice = 2")
        Archivio.Esegui(Societa, "DELETE FROM BilanciRigheRettificate")
    End Sub

    ''' <summary>
    ''' Stampe › Riclassifica of a reclassified balance prints each line of its source balance with
    ''' the account it goes to; on a balance of another kind the item is off.
    ''' </summary>
    <Fact>
    Public Sub StampaDellaRiclassifica()
        Strutture()
        Try
            Dim Messaggi As New Risposte()
            ' Riclassificato closes the form it is given. A second Apri on balance 100 then checks
            ' that the print is off on a balance of the plain kind.
            Dim Codice As Integer = Riclassificato(Apri(100))
            Using f As GestioneBilancioForm = Apri(100)
                Assert.False(CType(Campo(f, "MIRiclassifica"), MenuItem).Enabled)
            End Using
            Dim Viewer As frmReportView = Nothing
            Using f As GestioneBilancioForm = Apri(Codice)
                ' The handler is registered before the menu opens the viewer. It keeps the viewer
                ' and closes it with OK.
                QuandoAperta(Of frmReportView)(Sub(r) Viewer = r, DialogResult.OK)
                Menu(f, "MIRiclassifica")
            End Using
            Messaggi.Stop()
            ' A second viewer, built from the captured name, table and parameters with the Report
            ' folder as path, renders the print. The page text can then be read from pageView.
            Using Mostra As New frmReportView
                Mostra.rptPath = AppDomain.CurrentDomain.BaseDirectory & "\Report"
                Mostra.rptName = Viewer.rptName
                Mostra.rptTable = Viewer.rptTable
                Mostra.rptParameters = Viewer.rptParameters
                Mostra.Show()
                Dim Stampa As String = CType(Campo(Campo(Mostra, "CrystalReportViewer1"), "pageView"), TextBox).Text
                Assert.Contains("RICLASSIFICA - Società Uno - Bilancio 2025 (CEE - RIC)", Stampa)
                Assert.Contains("Conto / sottoconto  : 10 / 002  Crediti verso altri", Stampa)
                Assert.Contains("Importo             : 30,00", Stampa)
                Assert.Contains("Riclassificato in   : A / 001  Crediti", Stampa)
            End Using
        Finally
            TogliStrutture()
        End Try
    End Sub

    ''' <summary>
    ''' The Riclassifica print of a reclassified balance whose default translation is 2 describes the
    ''' source line and the account it goes to in that translation.
    ''' </summary>
    <Fact>
    Public Sub StampaDellaRiclassifica_NellaTraduzionePredefinita()
        Strutture()
        Try
            Dim Messaggi As New Risposte()
            Dim Codice As Integer = Riclassificato(Apri(100))
            ' The new balance's default translation is set to 2. The source line's description in
            ' translation 2 belongs to balance 100, and the destination's belongs to the new
            ' balance.
            Archivio.Esegui(Societa, "UPDATE BilanciTeste SET CodTradDef = 2 WHERE Codice = " & Codice, _
                     "INSERT INTO BilanciTraduzioni (BilancioID, Conto, SottoConto, CodTraduzione, Descrizione) VALUES (100, '10', '002', 2, 'Other receivables'), (" & Codice & ", 'A', '001', 2, 'Receivables')")
            Dim Viewer As frmReportView = Nothing
            Using f As GestioneBilancioForm = Apri(Codice)
                QuandoAperta(Of frmReportView)(Sub(r) Viewer = r, DialogResult.OK)
                Menu(f, "MIRiclassifica")
            End Using
            Messaggi.Stop()
            ' The print's data table is read directly, with no rendering. DescrizioneDest is the
            ' description of the destination account.
            Dim Riga As DataRow = Viewer.rptTable.Select("Conto = '10' AND Sottoconto = '002'")(0)
            Assert.Equal("Other receivables Receivables", Riga("Descrizione") & " " & Riga("DescrizioneDest"))
        Finally
            TogliStrutture()
        End Try
    End Sub

    ''' <summary>
    ''' Aggiorna riclassifica (the Riclassifica button's menu) gives the reclassified balance the
    ''' rules its reclassification has now, in place of those it was made with.
    ''' </summary>
    <Fact>
    Public Sub RiclassificaAggiornata()
        Strutture()
        Try
            Dim Messaggi As New Risposte()
            Dim Codice As Integer = Riclassificato(Apri(100))
            ' After the reclassified balance is made, the catalog sign of 10.002 is turned to -1.
            ' The update must copy it, while 10.001 keeps its sign of 1.
            Archivio.Esegui(Archivio.Catalogo, "UPDATE StruttureRiclassifiche SET Segno = -1 WHERE ContoSrc = '10' AND SottocontoSrc = '002'")
            Using f As GestioneBilancioForm = Apri(Codice)
                Menu(f, "miAggiornaRiclassifica")
            End Using
            Messaggi.Stop()
            Assert.Equal("10 001 A 001 1|10 002 A 001 -1", Archivio.Righe(Societa, "SELECT ContoSrc, SottocontoSrc, ContoDest, SottocontoDest, Segno FROM BilanciRiclassifiche WHERE Codice = " & Codice & " ORDER BY ContoSrc, SottocontoSrc"))
            ' The update shows no message.
            Assert.Empty(Messaggi.Testi)
        Finally
            TogliStrutture()
        End Try
    End Sub

    ''' <summary>Dettaglio › Note di bilancio keeps the text written for the balance.</summary>
    <Fact>
    Public Sub NoteDelBilancio()
        Arc.Bilancio(Archivio.Azienda, 100, "Bilancio 2025", "T")
        Using f As GestioneBilancioForm = Apri(100)
            ' The notes window gets its text and saves through its own button before the handler
            ' closes it with OK.
            QuandoAperta(Of NoteDiBilancio)(Sub(n)
                                                CType(Campo(n, "txtContenuto"), Control).Text = "Crediti verificati"
                                                CType(Campo(n, "btnSalva"), Button).PerformClick()
                                            End Sub, DialogResult.OK)
            Menu(f, "miNoteDiBilancio")
        End Using
        ' The notes are stored under the balance code, and the row is deleted so later tests find
        ' BilanciMemo empty.
        Assert.Equal("100 Crediti verificati", Archivio.Righe(Societa, "SELECT Codice, Contenuto FROM BilanciMemo"))
        Archivio.Esegui(Societa, "DELETE FROM BilanciMemo")
    End Sub

    ''' <summary>
    ''' Bilancio XBRL writes the balance, of a structure with a taxonomy, as an XBRL instance: its
    ''' accounts as facts of the taxonomy in the balance's period, the company's master data.
    ''' </summary>
    <Fact>
    Public Sub BilancioXBRL()
        ' Structure 1 gets taxonomy 60 for the accounts and taxonomy 61 for master data. The
        ' company's denomination is filed under AziendaID 901, and a period row is added.
        Archivio.Esegui(Archivio.Catalogo, "UPDATE StruttureTeste SET CodTassonomia = 60 WHERE Codice = 1",
                   "INSERT INTO XBRLTassonomieTeste (Codice, Descrizione, Versione, Tipo, TipoDati, Tassonomia, NameSpace, DataRilascio, Unit, NomeFileSchema) VALUES (60, 'Bilancio', 'v1', 'ese', 1, 'itcc-ci', 'http://www.infocamere.it/itnn/fr/itcc/ci/', '2018-11-04', 'iso4217', 'itcc-ci-ese-2018-11-04.xsd')",
                   "INSERT INTO XBRLTassonomieTeste (Codice, Descrizione, Versione, TipoDati) VALUES (61, 'Dati anagrafici', 'v1', 2)",
                   "INSERT INTO XBRLTassonomieRighe (Codice, TassonomiaID, TipoContenuto, TipoPeriodo) VALUES (60, 'itcc-ci_CreditiVersoClienti', 'M', 'i')",
                   "INSERT INTO XBRLTassonomieRighe (Codice, TassonomiaID, TipoContenuto, TipoPeriodo) VALUES (61, 'itcc-ci_DatiAnagraficiDenominazione', 'A', 'i')",
                   "INSERT INTO XBRLTassonomieDatiAnagrafici (AziendaID, Codice, TassonomiaID, TipoContenuto, Valore) VALUES (901, 61, 'itcc-ci_DatiAnagraficiDenominazione', 'A', 'Società Uno Spa')",
                   "INSERT INTO Periodi (Codice, TipoPeriodo, Mese, Esercizio, DataFine) VALUES (2, 0, 12, 2024, '20241231')")
        Try
            Arc.Bilancio(Archivio.Azienda, 100, "Bilancio 2025", "T")
            ' Account 10.000 carries 130 and, through ContoEsterno, the taxonomy element
            ' CreditiVersoClienti.
            Archivio.Esegui(Societa, "UPDATE BilanciRighe SET Importo = 130, ContoEsterno = 'itcc-ci_CreditiVersoClienti' WHERE BilancioID = 100 AND Conto = '10' AND Sottoconto = '000'")
            Env.MenuID = 1
            ' PeriodoB is set in the environment before the export runs.
            Env.EnvPeriodi.SetPeriodo(EnvPeriodo.PeriodoB, 12, 2024)
            Dim Istanza As String = Path.Combine(Arc.Cartella, "Bilancio.xbrl")
            ' First currency, no notes; no balance of last year: go on without it.
            Dim Messaggi As New Risposte(DialogResult.No, DialogResult.No, DialogResult.Yes)
            Using f As GestioneBilancioForm = Apri(100)
                Assert.True(CType(Campo(f, "MIBilancioXBRL"), MenuItem).Enabled)
                ' RispondiFile gives Istanza as the file chosen in the save dialog the export
                ' opens.
                RispondiFile(Istanza)
                Menu(f, "MIBilancioXBRL")
            End Using
            Messaggi.Stop()

            ' Exactly the three prepared answers are used.
            Assert.Equal(3, Messaggi.Testi.Count)
            Dim Xml As New Xml.XmlDocument
            Xml.Load(Istanza)
            Dim Ns As New Xml.XmlNamespaceManager(Xml.NameTable)
            Ns.AddNamespace("x", "http://www.xbrl.org/2003/instance")
            ' The facts use the taxonomy's NameSpace with a suffix added, not the NameSpace
            ' exactly as stored.
            Ns.AddNamespace("itcc-ci", "http://www.infocamere.it/itnn/fr/itcc/ci/2018-11-04")
            Dim Crediti As Xml.XmlElement = Xml.SelectSingleNode("/x:xbrl/itcc-ci:CreditiVersoClienti", Ns)
            ' The amount is written with four decimals. Its contextRef is an instant context named
            ' after the balance's period, not after PeriodoB.
            Assert.Equal("130.0000 i_31-12-2025", Crediti.InnerText & " " & Crediti.GetAttribute("contextRef"))
            Assert.Equal("Società Uno Spa", Xml.SelectSingleNode("/x:xbrl/itcc-ci:DatiAnagraficiDenominazione", Ns).InnerText)
        Finally
            ' The catalog is restored: structure 1 loses its taxonomy, and the taxonomy, master
            ' data and period rows are deleted.
            Archivio.Esegui(Archivio.Catalogo, "UPDATE StruttureTeste SET CodTassonomia = NULL WHERE Codice = 1", "DELETE FROM XBRLTassonomieTeste", "DELETE FROM XBRLTassonomieRighe",
                       "DELETE FROM XBRLTassonomieDatiAnagrafici", "DELETE FROM Periodi WHERE Codice = 2")
        End Try
    End Sub
End Class
