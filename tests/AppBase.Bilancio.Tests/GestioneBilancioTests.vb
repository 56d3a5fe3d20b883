''' <summary>
''' The Bilancio Società screen opened as the main window's menu opens it (F23), on the company
''' database of the stand-in.
''' </summary>
<Collection("Archivio")>
Public Class GestioneBilancioTests
    Private ReadOnly Arc As Archivio
    Private ReadOnly Env As AppEnv

    Public Sub New(ByVal Arc As Archivio)
        Me.Arc = Arc
        For Each Azienda As Integer In New Integer() {Archivio.Azienda, Archivio.AltraAzienda}
            Arc.Dati(Archivio.Db(Azienda), "DELETE FROM BilanciTeste", "DELETE FROM BilanciRighe", "DELETE FROM BilanciTraduzioni", "DELETE FROM BilanciFormule", "DELETE FROM Trascodifica", _
                     "DELETE FROM DefinizioneDatiExt", "DELETE FROM BilanciDatiBilancio", "DELETE FROM DatiBilancio", "DELETE FROM DatiExtErroriImp")
        Next
        Env = Arc.NuovoAppEnv()
    End Sub

    Private Function ApriBilancioSocieta() As GestioneBilancioForm
        Dim f As New GestioneBilancioForm(Env.EnvLanguage)
        f.MdiParent = Env.ApplContainer
        f.AppEnv = Env
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>
    ''' Nuovo fills the header from the company's default balance parameters; Conferma saves it
    ''' under the next balance code, as the default of its structure and type, with the rows of
    ''' its structure.
    ''' </summary>
    <Fact>
    Public Sub NuovoBilancioConLeRigheDellaStruttura()
        Dim Messaggi As New Risposte()
        Using f As GestioneBilancioForm = ApriBilancioSocieta()
            Clicca(f, "btnNuovo")
            Assert.Empty(Messaggi.Testi)
            Assert.Equal("Bilancio d'esercizio", CType(Campo(f, "ButtonEditDesc"), DorleMex.XtraEditors.ButtonEdit).EditValue)
            Scrivi(Campo(f, "ButtonEditDesc"), "Bilancio 2025")
            Scrivi(Campo(f, "chkPredefinito"), "T")
            Conferma(f)

            Dim Codice As Object = Arc.Valore(Archivio.Db(Archivio.Azienda), "SELECT Codice FROM BilanciTeste")
            Assert.Equal("Bilancio 2025 1 1 EUR T 0 1", Arc.Righe(Archivio.Db(Archivio.Azienda), "SELECT DescBilancio, CodStruttura, Periodo, CodPrimaDivisa, Predefinito, Origine, CodTradDef FROM BilanciTeste"))
            Assert.Equal(6, CInt(Arc.Valore(Archivio.Db(Archivio.Azienda), "SELECT COUNT(*) FROM BilanciRighe WHERE BilancioID=" & Codice)))
            Assert.Equal("10 001 Crediti verso clienti", Arc.Righe(Archivio.Db(Archivio.Azienda), "SELECT Conto, SottoConto, Descrizione FROM BilanciTraduzioni WHERE Conto='10' AND SottoConto='001'"))
        End Using
    End Sub

    Private ReadOnly Property Societa() As String
        Get
            Return Archivio.Db(Archivio.Azienda)
        End Get
    End Property

    Private Sub Seleziona(ByVal f As GestioneBilancioForm, ByVal Codice As Integer)
        Dim Vista As DevExpress.XtraGrid.Views.Grid.GridView = f.ListGrid.GridView2
        For i As Integer = 0 To Vista.RowCount - 1
            If CInt(Vista.GetDataRow(i)("Codice")) = Codice Then Vista.FocusedRowHandle = i
        Next
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Modifica saves the new description; Elimina, confirmed twice because the balance has a
    ''' transcoding, deletes it with its rows and its transcoding.
    ''' </summary>
    <Fact>
    Public Sub ModificaEdEliminaBilancio()
        Arc.Bilancio(Archivio.Azienda, 100, "Bilancio 2025", "T")
        Arc.Bilancio(Archivio.Azienda, 101, "Bilancio 2025 bis", "F")
        Arc.Dati(Societa, "INSERT INTO Trascodifica (CodiceBilancio, ContoDatiBil, Conto, SottoConto, CapoConto, Segno, Regola, AppRegolaSuSottoConto) VALUES (101, 'C01', '10', '001', 'F', 1, 0, 'T')")
        Dim Messaggi As New Risposte(DialogResult.Yes, DialogResult.Yes)
        Using f As GestioneBilancioForm = ApriBilancioSocieta()
            Seleziona(f, 100)
            Menu(f, "MIModifica")
            Scrivi(Campo(f, "ButtonEditDesc"), "Bilancio 2025 definitivo")
            Conferma(f)
            Seleziona(f, 101)
            Menu(f, "MIElimina")
        End Using
        Messaggi.Stop()

        Assert.Equal("100 Bilancio 2025 definitivo T", Arc.Righe(Societa, "SELECT Codice, DescBilancio, Predefinito FROM BilanciTeste"))
        Assert.Equal(0, CInt(Arc.Valore(Societa, "SELECT COUNT(*) FROM BilanciRighe WHERE BilancioID=101")))
        Assert.Equal(0, CInt(Arc.Valore(Societa, "SELECT COUNT(*) FROM Trascodifica")))
        Assert.Equal(2, Messaggi.Testi.Count)
    End Sub

    ''' <summary>
    ''' The default balance of a structure and type cannot be deleted while another balance of the
    ''' same structure and type is there.
    ''' </summary>
    <Fact>
    Public Sub IlPredefinitoNonSiEliminaFinceCeNeSonoAltri()
        Arc.Bilancio(Archivio.Azienda, 100, "Bilancio 2025", "T")
        Arc.Bilancio(Archivio.Azienda, 101, "Bilancio 2025 bis", "F")
        Dim Messaggi As New Risposte()
        Using f As GestioneBilancioForm = ApriBilancioSocieta()
            Seleziona(f, 100)
            Menu(f, "MIElimina")
        End Using
        Messaggi.Stop()

        Assert.Equal(2, CInt(Arc.Valore(Societa, "SELECT COUNT(*) FROM BilanciTeste")))
        Assert.Equal({"Il bilancio predefinito non può essere cancellato finché esistono altri bilanci con la stessa struttura e lo stesso tipo."}, Messaggi.Testi.ToArray)
    End Sub

    ''' <summary>
    ''' Dati Bilancio imports a file through a layout of balance data: the rows go under a new data
    ''' set of the balance; Elimina removes the data set with its rows.
    ''' </summary>
    <Fact>
    Public Sub DatiBilancioImportatiEdEliminati()
        Arc.Bilancio(Archivio.Azienda, 100, "Bilancio 2025", "T")
        Dim NomeFile As String = Path.Combine(Arc.Cartella, "Saldi.csv")
        File.WriteAllLines(NomeFile, {"1;C01;Clienti Italia;1.500,50", "2;C02;Clienti estero;300", "3;F01;Fornitori;-900"})
        Dim Messaggi As New Risposte(DialogResult.OK, DialogResult.Yes)
        Using f As GestioneBilancioForm = ApriBilancioSocieta()
            Clicca(f, "btnDatiBilancio")
            Dim Importa As ImportaDatiExt = Finestra(Of ImportaDatiExt)()
            Scrivi(Campo(Importa, "LookUpTracciato"), Archivio.Tracciato)
            Scrivi(Campo(Importa, "ButtonEditFile"), NomeFile)
            Scrivi(Campo(Importa, "txtDescrizione"), "Saldi di dicembre")
            CType(Campo(Importa, "btnImporta"), Button).PerformClick()

            Dim Definizione As Object = Arc.Valore(Societa, "SELECT DatiBilancioID FROM BilanciDatiBilancio WHERE BilancioID=100")
            Assert.Equal("Saldi di dicembre B 901 Saldi.csv 1", Arc.Righe(Societa, "SELECT Descrizione, Tipo, CodTracciato, NomeFile, Periodo FROM DefinizioneDatiExt WHERE Codice=" & Definizione))
            Assert.Equal("C01 1500.50000|C02 300.00000|F01 -900.00000", Arc.Righe(Societa, "SELECT CodConto, Importo FROM DatiBilancio WHERE CodDefinizione=" & Definizione & " ORDER BY CodConto"))
            Assert.Equal(1, CType(Campo(Importa, "AppGrid1"), AppComponents.AppGrid).GridView2.RowCount)

            CType(Campo(Importa, "btnElimina"), Button).PerformClick()
            Importa.Close()
        End Using
        Messaggi.Stop()

        Assert.Equal(0, CInt(Arc.Valore(Societa, "SELECT COUNT(*) FROM DatiBilancio")))
        Assert.Equal(0, CInt(Arc.Valore(Societa, "SELECT COUNT(*) FROM BilanciDatiBilancio")))
        Assert.Equal(0, CInt(Arc.Valore(Societa, "SELECT COUNT(*) FROM DefinizioneDatiExt")))
    End Sub

    ''' <summary>
    ''' Trascodifica maps an account of the imported data on a sub-account of the balance: the
    ''' mapping is saved with its sign and rule and shows the amount it takes.
    ''' </summary>
    <Fact>
    Public Sub TrascodificaDiUnConto()
        Arc.Bilancio(Archivio.Azienda, 100, "Bilancio 2025", "T")
        Arc.DatiBilancio(Archivio.Azienda, 100, 500, New Object() {"C01", "Clienti Italia", 1500.5D}, New Object() {"C02", "Clienti estero", 300D})
        Dim Messaggi As New Risposte()
        Using f As GestioneBilancioForm = ApriBilancioSocieta()
            Clicca(f, "btnTrascodifica")
            Dim t As Trascodifica = Finestra(Of Trascodifica)()
            Clicca(t, "Inserisci")
            Scrivi(Campo(t, "txtContoDatiBil"), "C01")
            Scrivi(Campo(t, "LookUpConto"), "10")
            Scrivi(Campo(t, "LookUpSottoConto"), "001")
            Scrivi(Campo(t, "LookUpSegno"), CShort(-1))
            Scrivi(Campo(t, "LookUpRegola"), CShort(0))
            Conferma(t)

            Assert.Equal("100 C01 10 001 F -1 0 T", Arc.Righe(Societa, "SELECT CodiceBilancio, ContoDatiBil, Conto, SottoConto, CapoConto, Segno, Regola, AppRegolaSuSottoConto FROM Trascodifica"))
            Assert.Equal(-1500.5D, CDec(t.ListGrid.GridView2.GetDataRow(0)("Importo")))
            t.Close()
        End Using
        Messaggi.Stop()
        Assert.Empty(Messaggi.Testi)
    End Sub

    ''' <summary>
    ''' The transcoding of another balance, of another company, is copied over the balance's own;
    ''' Cancella trascodifica then deletes it.
    ''' </summary>
    <Fact>
    Public Sub TrascodificaCopiataECancellata()
        Arc.Bilancio(Archivio.Azienda, 100, "Bilancio 2025", "T")
        Arc.Bilancio(Archivio.AltraAzienda, 200, "Bilancio Due", "T")
        Arc.Dati(Societa, "INSERT INTO Trascodifica (CodiceBilancio, ContoDatiBil, Conto, SottoConto, CapoConto, Segno, Regola, AppRegolaSuSottoConto) VALUES (100, 'X99', '20', '002', 'F', 1, 0, 'T')")
        Arc.Dati(Archivio.Db(Archivio.AltraAzienda), _
                 "INSERT INTO Trascodifica (CodiceBilancio, ContoDatiBil, Conto, SottoConto, CapoConto, Segno, Regola, AppRegolaSuSottoConto) VALUES (200, 'C01', '10', '001', 'F', 1, 0, 'T')", _
                 "INSERT INTO Trascodifica (CodiceBilancio, ContoDatiBil, Conto, SottoConto, CapoConto, Segno, Regola, AppRegolaSuSottoConto) VALUES (200, 'F', '20', '001', 'T', -1, 1, 'T')")
        Dim Messaggi As New Risposte(DialogResult.Yes)
        Using f As GestioneBilancioForm = ApriBilancioSocieta()
            Menu(f, "MICopiaTrascodifica")
            Dim Selettore As SelezionaBilancio = Finestra(Of SelezionaBilancio)()
            Scegli(Selettore, Arc.RigaBilancio(Archivio.AltraAzienda, 200))
            Selettore.Close()
            Assert.Equal("100 C01 10 001 F 1 0|100 F 20 001 T -1 1", Arc.Righe(Societa, "SELECT CodiceBilancio, ContoDatiBil, Conto, SottoConto, CapoConto, Segno, Regola FROM Trascodifica ORDER BY ContoDatiBil"))

            Menu(f, "MICancellaTrascodifica")
        End Using
        Messaggi.Stop()

        Assert.Equal(0, CInt(Arc.Valore(Societa, "SELECT COUNT(*) FROM Trascodifica")))
        Assert.Equal({"Cancellare la trascodifica del bilancio?"}, Messaggi.Testi.ToArray)
    End Sub

    ''' <summary>
    ''' Copia bilancio takes a balance of another company into the working period, with its rows
    ''' and translations, as the default when no other balance of its structure and type is.
    ''' </summary>
    <Fact>
    Public Sub BilancioCopiatoDaUnAltraSocieta()
        Arc.Bilancio(Archivio.AltraAzienda, 200, "Bilancio Due", "T")
        Arc.Dati(Archivio.Db(Archivio.AltraAzienda), "UPDATE BilanciRighe SET Importo = 125 WHERE BilancioID = 200 AND Conto = '10' AND Sottoconto = '001'")
        Dim Messaggi As New Risposte()
        Using f As GestioneBilancioForm = ApriBilancioSocieta()
            Menu(f, "MICopiaBilancio")
            Dim Selettore As SelezionaBilancio = Finestra(Of SelezionaBilancio)()
            Scegli(Selettore, Arc.RigaBilancio(Archivio.AltraAzienda, 200))
            Selettore.Close()
            Assert.Equal(1, f.ListGrid.GridView2.RowCount)
        End Using
        Messaggi.Stop()

        Dim Codice As Object = Arc.Valore(Societa, "SELECT Codice FROM BilanciTeste")
        Assert.StartsWith("Bilancio Due", CStr(Arc.Valore(Societa, "SELECT DescBilancio FROM BilanciTeste")))
        Assert.Equal("1 T 1", Arc.Righe(Societa, "SELECT Periodo, Predefinito, CodStruttura FROM BilanciTeste"))
        Assert.Equal("125.00000", Arc.Righe(Societa, "SELECT Importo FROM BilanciRighe WHERE BilancioID=" & Codice & " AND Conto='10' AND Sottoconto='001'"))
        Assert.Equal(6, CInt(Arc.Valore(Societa, "SELECT COUNT(*) FROM BilanciTraduzioni WHERE BilancioID=" & Codice)))
    End Sub

    ''' <summary>
    ''' Esporta writes the balance lines to a fixed-width text file and to an Excel workbook, and
    ''' the whole balance to XML; a balance imported from that XML comes back under a new code
    ''' with its rows, transcoding and amounts.
    ''' </summary>
    <Fact>
    Public Sub BilancioEsportatoEReimportato()
        Arc.Bilancio(Archivio.Azienda, 100, "Bilancio 2025", "T")
        Arc.Dati(Societa, "UPDATE BilanciRighe SET Importo = 1234.5, ImportoSD = 1234.5 WHERE BilancioID = 100 AND Conto = '10' AND Sottoconto = '001'", _
                 "INSERT INTO Trascodifica (CodiceBilancio, ContoDatiBil, Conto, SottoConto, CapoConto, Segno, Regola, AppRegolaSuSottoConto) VALUES (100, 'C01', '10', '001', 'F', 1, 0, 'T')")
        Dim Testo As String = Path.Combine(Arc.Cartella, "Bilancio.txt")
        Dim Excel As String = Path.Combine(Arc.Cartella, "Bilancio.xls")
        Dim Xml As String = Path.Combine(Arc.Cartella, "Bilancio.xml")
        Dim Messaggi As New Risposte(DialogResult.OK, DialogResult.OK, DialogResult.Yes, DialogResult.OK, DialogResult.OK)
        Using f As GestioneBilancioForm = ApriBilancioSocieta()
            RispondiFile(Testo, 1)
            Menu(f, "MIEsporta")
            RispondiFile(Excel, 2)
            Menu(f, "MIEsporta")
            RispondiFile(Xml, 3)
            Menu(f, "MIEsporta")

            Menu(f, "MIImportaBil")
            RispondiFile(Xml)
            Clicca(f, "btnNuovo")
            Assert.Equal(2, f.ListGrid.GridView2.RowCount)
        End Using
        Messaggi.Stop()

        Dim Righe() As String = File.ReadAllLines(Testo)
        Assert.Equal(6, Righe.Length)
        Assert.Equal("".PadRight(20) & " 10     001 " & "Crediti verso clienti".PadRight(100) & " " & "1234,50000".PadLeft(20) & " " & "1234,50000".PadLeft(20), Righe(1))
        Assert.True(New FileInfo(Excel).Length > 0)
        Dim Nuovo As Object = Arc.Valore(Societa, "SELECT Codice FROM BilanciTeste WHERE Codice <> 100")
        Assert.Equal("Bilancio 2025 0 T", Arc.Righe(Societa, "SELECT DescBilancio, Origine, Predefinito FROM BilanciTeste WHERE Codice=" & Nuovo))
        Assert.Equal("F", Arc.Valore(Societa, "SELECT Predefinito FROM BilanciTeste WHERE Codice=100"))
        Assert.Equal("1234.50000", Arc.Righe(Societa, "SELECT Importo FROM BilanciRighe WHERE BilancioID=" & Nuovo & " AND Conto='10' AND Sottoconto='001'"))
        Assert.Equal("C01 10 001", Arc.Righe(Societa, "SELECT ContoDatiBil, Conto, SottoConto FROM Trascodifica WHERE CodiceBilancio=" & Nuovo))
        Assert.Equal({"Esportazione completata.", "Esportazione completata.", Messaggi.Testi(2), "Esportazione completata.", "Importazione del bilancio completata."}, Messaggi.Testi.ToArray)
    End Sub

    ''' <summary>
    ''' Stampe, Trascodifica dati di bilancio: the viewer gets the report file of the program's
    ''' Report folder with each mapping and the amount of its account in the imported data.
    ''' </summary>
    <Fact>
    Public Sub StampaDellaTrascodifica()
        Arc.Bilancio(Archivio.Azienda, 100, "Bilancio 2025", "T")
        Arc.DatiBilancio(Archivio.Azienda, 100, 500, New Object() {"C01", "Clienti Italia", 1500.5D})
        Arc.Dati(Societa, "INSERT INTO Trascodifica (CodiceBilancio, ContoDatiBil, Conto, SottoConto, CapoConto, Segno, Regola, AppRegolaSuSottoConto) VALUES (100, 'C01', '10', '001', 'F', 1, 0, 'T')")
        Dim Viewer As frmReportView = Nothing
        ' The viewer reads the folder of the program, here the test runner's: the report is shown
        ' again from the folder the build puts beside the program.
        Dim Messaggi As New Risposte()
        Using f As GestioneBilancioForm = ApriBilancioSocieta()
            QuandoAperta(Of frmReportView)(Sub(r) Viewer = r, DialogResult.OK)
            Menu(f, "MITDB")
        End Using
        Messaggi.Stop()
        Using Mostra As New frmReportView
            Mostra.rptPath = AppDomain.CurrentDomain.BaseDirectory & "\Report"
            Mostra.rptName = Viewer.rptName
            Mostra.rptTable = Viewer.rptTable
            Mostra.rptParameters = Viewer.rptParameters
            Mostra.Show()
            Dim Stampa As String = CType(Campo(Campo(Mostra, "CrystalReportViewer1"), "pageView"), TextBox).Text

            Assert.Equal("rptTrascodifica.rpt", Viewer.rptName)
            Assert.Contains("TRASCODIFICA DATI DI BILANCIO - Società Uno", Stampa)
            Assert.Contains("Conto dati bilancio : C01  Clienti Italia", Stampa)
            Assert.Contains("Conto / sottoconto  : 10 / 001", Stampa)
            Assert.Contains("Importo             : 1.500,50", Stampa)
        End Using
    End Sub

End Class
