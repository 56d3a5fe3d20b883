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
        Arc.Svuota()
        Env = Arc.NuovoAppEnv()
    End Sub

    ''' <summary>
    ''' Nuovo fills the header from the company's default balance parameters; Conferma saves it
    ''' under the next balance code, as the default of its structure and type, with the rows of
    ''' its structure.
    ''' </summary>
    <Fact>
    Public Sub NuovoBilancioConLeRigheDellaStruttura()
        Dim Messaggi As New Risposte()
        Using f As GestioneBilancioForm = Archivio.ApriBilancioSocieta(Env)
            Clicca(f, "btnNuovo")
            Assert.Empty(Messaggi.Testi)
            Assert.Equal("Bilancio d'esercizio", CType(Campo(f, "ButtonEditDesc"), DorleMex.XtraEditors.ButtonEdit).EditValue)
            Scrivi(Campo(f, "ButtonEditDesc"), "Bilancio 2025")
            Scrivi(Campo(f, "chkPredefinito"), "T")
            Conferma(f)

            Dim Codice As Object = Archivio.Valore(Archivio.Db(Archivio.Azienda), "SELECT Codice FROM BilanciTeste")
            Assert.Equal("Bilancio 2025 1 1 EUR T 0 1", Archivio.Righe(Archivio.Db(Archivio.Azienda), "SELECT DescBilancio, CodStruttura, Periodo, CodPrimaDivisa, Predefinito, Origine, CodTradDef FROM BilanciTeste"))
            Assert.Equal(6, CInt(Archivio.Valore(Archivio.Db(Archivio.Azienda), "SELECT COUNT(*) FROM BilanciRighe WHERE BilancioID=" & Codice)))
            Assert.Equal("10 001 Crediti verso clienti", Archivio.Righe(Archivio.Db(Archivio.Azienda), "SELECT Conto, SottoConto, Descrizione FROM BilanciTraduzioni WHERE Conto='10' AND SottoConto='001'"))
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
        Archivio.Esegui(Societa, "INSERT INTO Trascodifica (CodiceBilancio, ContoDatiBil, Conto, SottoConto, CapoConto, Segno, Regola, AppRegolaSuSottoConto) VALUES (101, 'C01', '10', '001', 'F', 1, 0, 'T')")
        Dim Messaggi As New Risposte(DialogResult.Yes, DialogResult.Yes)
        Using f As GestioneBilancioForm = Archivio.ApriBilancioSocieta(Env)
            Seleziona(f, 100)
            Menu(f, "MIModifica")
            Scrivi(Campo(f, "ButtonEditDesc"), "Bilancio 2025 definitivo")
            Conferma(f)
            Seleziona(f, 101)
            Menu(f, "MIElimina")
        End Using
        Messaggi.Stop()

        Assert.Equal("100 Bilancio 2025 definitivo T", Archivio.Righe(Societa, "SELECT Codice, DescBilancio, Predefinito FROM BilanciTeste"))
        Assert.Equal(0, CInt(Archivio.Valore(Societa, "SELECT COUNT(*) FROM BilanciRighe WHERE BilancioID=101")))
        Assert.Equal(0, CInt(Archivio.Valore(Societa, "SELECT COUNT(*) FROM Trascodifica")))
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
        Using f As GestioneBilancioForm = Archivio.ApriBilancioSocieta(Env)
            Seleziona(f, 100)
            Menu(f, "MIElimina")
        End Using
        Messaggi.Stop()

        Assert.Equal(2, CInt(Archivio.Valore(Societa, "SELECT COUNT(*) FROM BilanciTeste")))
        Assert.Equal({"Il bilancio predefinito non può essere cancellato finché esistono altri bilanci con la stessa struttura e lo stesso tipo."}, Messaggi.Testi.ToArray)
    End Sub

    ''' <summary>
    ''' Leaving the holding on a balance with no scope (Ambito null, taken as the company's own)
    ''' makes it the default when no other balance of its structure and type is.
    ''' </summary>
    <Fact>
    Public Sub IlBilancioSenzaAmbitoDiventaPredefinito()
        Arc.Bilancio(Archivio.Azienda, 100, "Bilancio 2025", "F")
        Archivio.Esegui(Societa, "UPDATE BilanciTeste SET Ambito = NULL WHERE Codice = 100")
        Dim Messaggi As New Risposte()
        Using f As GestioneBilancioForm = Archivio.ApriBilancioSocieta(Env)
            Seleziona(f, 100)
            Menu(f, "MIModifica")
            Scrivi(f.LookUpEditHolding, f.LookUpEditHolding.EditValue)
            Scrivi(Campo(f, "ButtonEditDesc"), "Bilancio 2025")
            Conferma(f)
        End Using
        Messaggi.Stop()

        Assert.Equal("T", Archivio.Valore(Societa, "SELECT Predefinito FROM BilanciTeste WHERE Codice=100"))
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
        Using f As GestioneBilancioForm = Archivio.ApriBilancioSocieta(Env)
            Clicca(f, "btnDatiBilancio")
            Dim Importa As ImportaDatiExt = Finestra(Of ImportaDatiExt)()
            Scrivi(Campo(Importa, "LookUpTracciato"), Archivio.Tracciato)
            Scrivi(Campo(Importa, "ButtonEditFile"), NomeFile)
            Scrivi(Campo(Importa, "txtDescrizione"), "Saldi di dicembre")
            CType(Campo(Importa, "btnImporta"), Button).PerformClick()

            Dim Definizione As Object = Archivio.Valore(Societa, "SELECT DatiBilancioID FROM BilanciDatiBilancio WHERE BilancioID=100")
            Assert.Equal("Saldi di dicembre B 901 Saldi.csv 1", Archivio.Righe(Societa, "SELECT Descrizione, Tipo, CodTracciato, NomeFile, Periodo FROM DefinizioneDatiExt WHERE Codice=" & Definizione))
            Assert.Equal("C01 1500.50000|C02 300.00000|F01 -900.00000", Archivio.Righe(Societa, "SELECT CodConto, Importo FROM DatiBilancio WHERE CodDefinizione=" & Definizione & " ORDER BY CodConto"))
            Assert.Equal(1, CType(Campo(Importa, "AppGrid1"), AppComponents.AppGrid).GridView2.RowCount)

            CType(Campo(Importa, "btnElimina"), Button).PerformClick()
            Importa.Close()
        End Using
        Messaggi.Stop()

        Assert.Equal(0, CInt(Archivio.Valore(Societa, "SELECT COUNT(*) FROM DatiBilancio")))
        Assert.Equal(0, CInt(Archivio.Valore(Societa, "SELECT COUNT(*) FROM BilanciDatiBilancio")))
        Assert.Equal(0, CInt(Archivio.Valore(Societa, "SELECT COUNT(*) FROM DefinizioneDatiExt")))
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
        Using f As GestioneBilancioForm = Archivio.ApriBilancioSocieta(Env)
            Clicca(f, "btnTrascodifica")
            Dim t As Trascodifica = Finestra(Of Trascodifica)()
            Clicca(t, "Inserisci")
            Scrivi(Campo(t, "txtContoDatiBil"), "C01")
            Scrivi(Campo(t, "LookUpConto"), "10")
            Scrivi(Campo(t, "LookUpSottoConto"), "001")
            Scrivi(Campo(t, "LookUpSegno"), CShort(-1))
            Scrivi(Campo(t, "LookUpRegola"), CShort(0))
            Conferma(t)

            Assert.Equal("100 C01 10 001 F -1 0 T", Archivio.Righe(Societa, "SELECT CodiceBilancio, ContoDatiBil, Conto, SottoConto, CapoConto, Segno, Regola, AppRegolaSuSottoConto FROM Trascodifica"))
            Assert.Equal(-1500.5D, CDec(t.ListGrid.GridView2.GetDataRow(0)("Importo")))
            t.Close()
        End Using
        Messaggi.Stop()
        Assert.Empty(Messaggi.Testi)
    End Sub

    ''' <summary>
    ''' Elimina of the only mapping of the transcoding, confirmed, deletes it.
    ''' </summary>
    <Fact>
    Public Sub TrascodificaUnicaVoceEliminata()
        Arc.Bilancio(Archivio.Azienda, 100, "Bilancio 2025", "T")
        Archivio.Esegui(Societa, "INSERT INTO Trascodifica (CodiceBilancio, ContoDatiBil, Conto, SottoConto, CapoConto, Segno, Regola, AppRegolaSuSottoConto) VALUES (100, 'C01', '10', '001', 'F', 1, 0, 'T')")
        Dim Messaggi As New Risposte(DialogResult.Yes)
        Using f As GestioneBilancioForm = Archivio.ApriBilancioSocieta(Env)
            Clicca(f, "btnTrascodifica")
            Dim t As Trascodifica = Finestra(Of Trascodifica)()
            Clicca(t, "Elimina")
            t.Close()
        End Using
        Messaggi.Stop()
        Assert.Equal(0, CInt(Archivio.Valore(Societa, "SELECT COUNT(*) FROM Trascodifica")))
    End Sub

    ''' <summary>
    ''' The missing-data flags of an account and its sub-accounts stay while a mapping on them still
    ''' lacks its data (C01 is found, X99 on 10 001 and X98 on 10 002 are not): a found mapping
    ''' saved keeps them, and deleting X99 clears only the flag of 10 001.
    ''' </summary>
    <Fact>
    Public Sub TrascodificaDatiAssentiDiAltreVoci()
        Arc.Bilancio(Archivio.Azienda, 100, "Bilancio 2025", "T")
        Arc.DatiBilancio(Archivio.Azienda, 100, 500, New Object() {"C01", "Clienti Italia", 1500.5D})
        Archivio.Esegui(Societa, "INSERT INTO Trascodifica (CodiceBilancio, ContoDatiBil, Conto, SottoConto, CapoConto, Segno, Regola, AppRegolaSuSottoConto) " & _
                 "VALUES (100, 'C01', '10', '001', 'F', 1, 0, 'T'), (100, 'X99', '10', '001', 'F', 1, 0, 'T'), (100, 'X98', '10', '002', 'F', 1, 0, 'T')")
        Dim Conn As AppDbConnection = Env.EnvConnLocal.Conn
        Dim Conti As New TrasRigheBilancio(Conn, "TrasConti", True, False, 100, 1)
        Dim SottoConti As New TrasRigheBilancio(Conn, "TrasSottoConti", False, True, 100, 1)
        Dim Piano As New DEPianoConti(Conn, "PianoConti", 100)
        Conti.GetTable()
        SottoConti.GetTable()
        Piano.GetTable()
        Dim t As New DETrascodifica(Conn, "Trascodifica", 100, Piano, Nothing, Conti, SottoConti)
        t.GetTable()
        Dim Flag As Func(Of DataRow(), String) = Function(Righe) String.Join(",", Righe.Select(Function(r) r("DatiAssenti") & ""))
        t.SeekRow(New Object() {100, "C01", "10", "001"})
        t.Item("Segno") = -1
        t.Update()
        Assert.Equal("10 10,10", Flag(Conti.GetDataTable.Select("Conto='10'")) & " " & Flag(SottoConti.GetDataTable.Select("Conto='10'", "Sottoconto")))
        t.SeekRow(New Object() {100, "X99", "10", "001"})
        t.Delete()
        Assert.Equal("10 ,10", Flag(Conti.GetDataTable.Select("Conto='10'")) & " " & Flag(SottoConti.GetDataTable.Select("Conto='10'", "Sottoconto")))
    End Sub

    ''' <summary>
    ''' Genera calculates the balance from its imported data through the transcoding: each
    ''' sub-account takes the signed sum of the accounts mapped on it (the accounts' rows take their
    ''' formulas, none here); the balance's detail then opens on the figures.
    ''' </summary>
    <Fact>
    Public Sub GeneraDaiDatiTrascodificati()
        Arc.Bilancio(Archivio.Azienda, 100, "Bilancio 2025", "T")
        Arc.DatiBilancio(Archivio.Azienda, 100, 500, New Object() {"C01", "Clienti Italia", 1500.5D}, New Object() {"C02", "Clienti estero", 300D}, New Object() {"F01", "Fornitori", -900D})
        Archivio.Esegui(Societa, _
                 "INSERT INTO Trascodifica (CodiceBilancio, ContoDatiBil, Conto, SottoConto, CapoConto, Segno, Regola, AppRegolaSuSottoConto) VALUES (100, 'C01', '10', '001', 'F', 1, 0, 'T')", _
                 "INSERT INTO Trascodifica (CodiceBilancio, ContoDatiBil, Conto, SottoConto, CapoConto, Segno, Regola, AppRegolaSuSottoConto) VALUES (100, 'C02', '10', '002', 'F', 1, 0, 'T')", _
                 "INSERT INTO Trascodifica (CodiceBilancio, ContoDatiBil, Conto, SottoConto, CapoConto, Segno, Regola, AppRegolaSuSottoConto) VALUES (100, 'F01', '20', '001', 'F', -1, 0, 'T')")
        Dim Messaggi As New Risposte()
        Using f As GestioneBilancioForm = Archivio.ApriBilancioSocieta(Env)
            Clicca(f, "btnGenera")
            Dim Dettaglio As DettaglioBilancio = Finestra(Of DettaglioBilancio)()
            Dettaglio.Close()
        End Using
        Messaggi.Stop()

        Assert.Equal("10 001 1500.50|10 002 300.00|20 001 900.00|20 002 0.00", _
                     Archivio.Righe(Societa, "SELECT Conto, SottoConto, CAST(Importo AS decimal(18,2)) FROM BilanciRighe WHERE BilancioID=100 AND SottoConto<>'000' ORDER BY Conto, SottoConto"))
        Assert.Empty(Messaggi.Testi)
    End Sub

    ''' <summary>
    ''' Aggiorna da struttura shows in a preview the rows the structure added or removed since the
    ''' balance was made; accepted and confirmed, the balance takes them, with their translations.
    ''' </summary>
    <Fact>
    Public Sub AggiornatoDallaStruttura()
        Arc.Bilancio(Archivio.Azienda, 100, "Bilancio 2025", "T")
        Archivio.Esegui(Archivio.Catalogo, _
                 "INSERT INTO StruttureRighe (Codice, Conto, Sottoconto, NaturaConto, TipoConto, Parametro, Escludi, Rettifiche, Somma, CodStile, Decimali, DecimaliSD, VediInConsolid) " & _
                 "VALUES (1, '20', '003', 'P', 'S', 0, 'F', 'T', 'T', 0, 2, 2, 'F')", _
                 "INSERT INTO StruttureRigheTrad (Codice, Conto, SottoConto, CodTraduzione, Descrizione) VALUES (1, '20', '003', 1, 'Debiti verso banche')")
        Try
            Dim Anteprima As New List(Of String)
            Dim Messaggi As New Risposte(DialogResult.Yes)
            Using f As GestioneBilancioForm = Archivio.ApriBilancioSocieta(Env)
                QuandoAperta(Of AppWindows.PreviewForm)(Sub(p)
                                                            Dim Vista As DevExpress.XtraGrid.Views.Grid.GridView = p.ZoomGrid.GridView2
                                                            For i As Integer = 0 To Vista.RowCount - 1
                                                                Dim Riga As DataRow = Vista.GetDataRow(i)
                                                                Anteprima.Add(Riga("Conto") & " " & Riga("Sottoconto") & " " & Riga("StatoAggiornamento").ToString)
                                                            Next
                                                        End Sub, DialogResult.OK)
                Menu(f, "MIAggiornaStruttura")
            End Using
            Messaggi.Stop()

            Assert.Equal({"10 000 0", "10 001 0", "10 002 0", "20 000 0", "20 001 0", "20 002 0", "20 003 " & CInt(AggiornaBilancio.StatoAggiornamento.Nuovo)}, Anteprima.ToArray)
            Assert.Equal(1, Messaggi.Testi.Count)
            Assert.Equal("20 003 Debiti verso banche", Archivio.Righe(Societa, "SELECT r.Conto, r.SottoConto, t.Descrizione FROM BilanciRighe r INNER JOIN BilanciTraduzioni t ON t.BilancioID = r.BilancioID AND t.Conto = r.Conto AND t.SottoConto = r.SottoConto WHERE r.BilancioID=100 AND r.Conto='20' AND r.SottoConto='003'"))
            Assert.Equal(7, CInt(Archivio.Valore(Societa, "SELECT COUNT(*) FROM BilanciRighe WHERE BilancioID=100")))
        Finally
            Archivio.Esegui(Archivio.Catalogo, "DELETE FROM StruttureRigheTrad WHERE Codice=1 AND Conto='20' AND SottoConto='003'", "DELETE FROM StruttureRighe WHERE Codice=1 AND Conto='20' AND Sottoconto='003'")
        End Try
    End Sub

    ''' <summary>
    ''' Aggregato on an aggregated balance: the balances of the companies that make it up are
    ''' chosen, and OK adds their amounts into it, one digit dropped (RiduzioneCifreImporti 1); Genera
    ''' later aggregates again by the saved rules.
    ''' </summary>
    <Fact>
    Public Sub BilancioAggregatoDaDueSocieta()
        Arc.Bilancio(Archivio.Azienda, 100, "Bilancio 2025", "T")
        Arc.Bilancio(Archivio.AltraAzienda, 200, "Bilancio Due", "T")
        Arc.Bilancio(Archivio.Azienda, 300, "Aggregato 2025", "F", CInt(Origine.Bilancio_Composto))
        Archivio.Esegui(Societa, "UPDATE BilanciRighe SET Importo = 100 WHERE BilancioID = 100 AND Conto = '10' AND Sottoconto = '001'")
        Archivio.Esegui(Archivio.Db(Archivio.AltraAzienda), "UPDATE BilanciRighe SET Importo = 25 WHERE BilancioID = 200 AND Conto = '10' AND Sottoconto = '001'")
        Dim Messaggi As New Risposte()
        Using f As GestioneBilancioForm = Archivio.ApriBilancioSocieta(Env)
            Seleziona(f, 300)
            Clicca(f, "btnAggregato")
            Dim Parametri As ParametriAggregatore = Finestra(Of ParametriAggregatore)()
            CType(Campo(Parametri, "btnAggiungi"), Button).PerformClick()
            Dim Selettore As SelezionaBilancio = Finestra(Of SelezionaBilancio)()
            Scegli(Selettore, Arc.RigaBilancio(Archivio.Azienda, 100))
            Scegli(Selettore, Arc.RigaBilancio(Archivio.AltraAzienda, 200))
            Selettore.Close()
            CType(Campo(Parametri, "chkPrimaColonna"), CheckBox).Checked = True
            CType(Campo(Parametri, "btnOK"), Button).PerformClick()

            Assert.Equal("300 901 100 1|300 902 200 1", Archivio.Righe(Societa, "SELECT BilancioID, CodAzienda, CodBilancio, CAST(Fattore AS int) FROM RegoleAggregazione ORDER BY CodAzienda"))
            Assert.Equal("12.50#Aggregazione completata.", Archivio.Righe(Societa, "SELECT CAST(Importo AS decimal(18,2)) FROM BilanciRighe WHERE BilancioID = 300 AND Conto = '10' AND Sottoconto = '001'") & "#" & String.Join("|", Messaggi.Testi.ToArray))

            Archivio.Esegui(Archivio.Db(Archivio.AltraAzienda), "UPDATE BilanciRighe SET Importo = 40 WHERE BilancioID = 200 AND Conto = '10' AND Sottoconto = '001'")
            Clicca(f, "btnGenera")
            Assert.Equal("14.00", Archivio.Righe(Societa, "SELECT CAST(Importo AS decimal(18,2)) FROM BilanciRighe WHERE BilancioID = 300 AND Conto = '10' AND Sottoconto = '001'"))
        End Using
        Messaggi.Stop()
        Assert.Equal("Aggregazione completata.", Messaggi.Testi(0))
    End Sub

    ''' <summary>
    ''' A second, synthetic structure (A: receivables) and the reclassification of the test
    ''' structure into it: both sub-accounts of 10 go into A/001.
    ''' </summary>
    Private Sub StrutturaRiclassificata()
        Archivio.Esegui(Archivio.Catalogo, _
                 "INSERT INTO StruttureTeste (Codice, CodStruttura, DescStruttura, TipoCE, CodTradDef, StruttCompatibile, TabellaGlobale, EntitaLocale, TipoStruttura) VALUES (2, 'RIC', 'Schema sintetico', 0, 1, 0, 'T', 'T', 0)", _
                 "INSERT INTO StruttureRighe (Codice, Conto, Sottoconto, NaturaConto, TipoConto, Parametro, Escludi, Rettifiche, Somma, CodStile, Decimali, DecimaliSD, VediInConsolid) VALUES (2, 'A', '000', 'P', 'C', 0, 'F', 'T', 'T', 0, 2, 2, 'F')", _
                 "INSERT INTO StruttureRighe (Codice, Conto, Sottoconto, NaturaConto, TipoConto, Parametro, Escludi, Rettifiche, Somma, CodStile, Decimali, DecimaliSD, VediInConsolid) VALUES (2, 'A', '001', 'P', 'S', 0, 'F', 'T', 'T', 0, 2, 2, 'F')", _
                 "INSERT INTO StruttureRigheTrad (Codice, Conto, SottoConto, CodTraduzione, Descrizione) VALUES (2, 'A', '000', 1, 'Attivo')", _
                 "INSERT INTO StruttureRigheTrad (Codice, Conto, SottoConto, CodTraduzione, Descrizione) VALUES (2, 'A', '001', 1, 'Crediti')", _
                 "INSERT INTO StruttureRiclassificheTeste (Codice, Descrizione, StrutturaSrc, StrutturaDest, UsaSecondaDivisa) VALUES (1, 'CEE in sintetico', 1, 2, 'F')", _
                 "INSERT INTO StruttureRiclassifiche (Codice, ContoSrc, SottocontoSrc, ContoDest, SottocontoDest, Segno, Regola, AppRegolaSuSottoConto) VALUES (1, '10', '001', 'A', '001', 1, 0, 'T')", _
                 "INSERT INTO StruttureRiclassifiche (Codice, ContoSrc, SottocontoSrc, ContoDest, SottocontoDest, Segno, Regola, AppRegolaSuSottoConto) VALUES (1, '10', '002', 'A', '001', 1, 0, 'T')")
    End Sub

    Private Sub TogliStrutturaRiclassificata()
        Archivio.Esegui(Archivio.Catalogo, "DELETE FROM StruttureRiclassifiche", "DELETE FROM StruttureRiclassificheTeste", "DELETE FROM StruttureRigheTrad WHERE Codice = 2", "DELETE FROM StruttureRighe WHERE Codice = 2", "DELETE FROM StruttureTeste WHERE Codice = 2")
    End Sub

    ''' <summary>
    ''' Nuovo, with the reclassified kind chosen, on the selected balance: the only
    ''' reclassification is chosen in its zoom; returns the new balance's code.
    ''' </summary>
    Private Function NuovoRiclassificato(ByVal f As GestioneBilancioForm, ByVal Origine As Integer) As Integer
        Seleziona(f, Origine)
        Menu(f, "MIFlagBilRicl")
        Clicca(f, "btnNuovo")
        Dim Zoom As AppWindows.ZoomForm = CType(Campo(f, "currZoomRiclassifiche"), AppWindows.ZoomForm)
        Application.DoEvents()
        Assert.Equal(1, Zoom.ZoomGrid.GridView2.RowCount)
        Scegli(Zoom, 0)
        Return CInt(Archivio.Valore(Societa, "SELECT Codice FROM BilanciTeste WHERE Origine = 2"))
    End Function

    ''' <summary>
    ''' Nuovo with the reclassified kind chosen makes, from the selected balance, a balance of the
    ''' destination structure of the chosen reclassification, with its mappings; Genera then fills
    ''' it from the source balance's amounts.
    ''' </summary>
    <Fact>
    Public Sub BilancioRiclassificatoGenerato()
        StrutturaRiclassificata()
        Try
            Arc.Bilancio(Archivio.Azienda, 100, "Bilancio 2025", "T")
            Archivio.Esegui(Societa, "UPDATE BilanciRighe SET Importo = 100 WHERE BilancioID = 100 AND Conto = '10' AND Sottoconto = '001'", _
                     "UPDATE BilanciRighe SET Importo = 30 WHERE BilancioID = 100 AND Conto = '10' AND Sottoconto = '002'")
            Dim Messaggi As New Risposte()
            Using f As GestioneBilancioForm = Archivio.ApriBilancioSocieta(Env)
                Dim Codice As Integer = NuovoRiclassificato(f, 100)
                Assert.Equal("Bilancio 2025 (CEE - RIC) 2 100 1 T", Archivio.Righe(Societa, "SELECT DescBilancio, CodStruttura, RiclassificaBilSrc, CodRiclassifica, Predefinito FROM BilanciTeste WHERE Codice = " & Codice))
                Assert.Equal("A 000|A 001", Archivio.Righe(Societa, "SELECT Conto, SottoConto FROM BilanciRighe WHERE BilancioID = " & Codice & " ORDER BY Conto, SottoConto"))
                Assert.Equal("10 001 A 001|10 002 A 001", Archivio.Righe(Societa, "SELECT ContoSrc, SottocontoSrc, ContoDest, SottocontoDest FROM BilanciRiclassifiche WHERE Codice = " & Codice & " ORDER BY ContoSrc, SottocontoSrc"))

                Seleziona(f, Codice)
                Clicca(f, "btnGenera")
                Assert.Equal("130.00", Archivio.Righe(Societa, "SELECT CAST(Importo AS decimal(18,2)) FROM BilanciRighe WHERE BilancioID = " & Codice & " AND Conto = 'A' AND Sottoconto = '001'"))
            End Using
            Messaggi.Stop()
            ' The source balance was never adjusted: its own amounts are reclassified.
            Assert.Equal({"Il bilancio di origine non ha il bilancio rettificato: la riclassifica usa gli importi del bilancio."}, Messaggi.Testi.ToArray)
        Finally
            TogliStrutturaRiclassificata()
        End Try
    End Sub

    ''' <summary>
    ''' Riclassifica on a reclassified balance: a source sub-account is linked to a destination one
    ''' with its sign, a rule removed, and Salva keeps the balance's own mappings so.
    ''' </summary>
    <Fact>
    Public Sub RegoleDelRiclassificatoModificate()
        StrutturaRiclassificata()
        Try
            Arc.Bilancio(Archivio.Azienda, 100, "Bilancio 2025", "T")
            Dim Messaggi As New Risposte()
            Using f As GestioneBilancioForm = Archivio.ApriBilancioSocieta(Env)
                Dim Codice As Integer = NuovoRiclassificato(f, 100)
                Seleziona(f, Codice)
                Clicca(f, "btnRiclassifica")
                Dim r As Riclassifica = Finestra(Of Riclassifica)()
                Dim Origine As AppComponents.AppGrid = CType(Campo(r, "GridOrigine"), AppComponents.AppGrid)
                Dim Destinazione As AppComponents.AppGrid = CType(Campo(r, "GridDestinazione"), AppComponents.AppGrid)
                Dim Regole As AppComponents.AppGrid = CType(Campo(r, "AppGrid1"), AppComponents.AppGrid)
                Assert.Equal({"10 001 1", "10 002 1", "20 001 0", "20 002 0"}, Righe(Origine, "Conto", "Sottoconto", "NumContiRicl"))
                Assert.Equal({"A 001"}, Righe(Destinazione, "Conto", "Sottoconto"))

                Vai(Origine, "Sottoconto", "001", "Conto", "20")
                Vai(Destinazione, "Sottoconto", "001")
                Scrivi(Campo(r, "LookUpSegno"), CShort(-1))
                CType(Campo(r, "btnCollega"), Button).PerformClick()
                Vai(Regole, "SottocontoSrc", "002")
                CType(Campo(r, "btnRimuovi"), Button).PerformClick()
                CType(Campo(r, "btnSalva"), Button).PerformClick()

                Assert.Equal("10 001 A 001 1|20 001 A 001 -1", Archivio.Righe(Societa, "SELECT ContoSrc, SottocontoSrc, ContoDest, SottocontoDest, Segno FROM BilanciRiclassifiche WHERE Codice = " & Codice & " ORDER BY ContoSrc, SottocontoSrc"))
                Assert.Equal({"10 001 1", "10 002 0", "20 001 1", "20 002 0"}, Righe(Origine, "Conto", "Sottoconto", "NumContiRicl"))
                r.Close()
            End Using
            Messaggi.Stop()
            Assert.Empty(Messaggi.Testi)
        Finally
            TogliStrutturaRiclassificata()
        End Try
    End Sub

    ''' <summary>The rows a grid shows, each as the given columns' values joined by spaces.</summary>
    Private Shared Function Righe(ByVal Griglia As AppComponents.AppGrid, ByVal ParamArray Colonne() As String) As String()
        Dim Vista As DevExpress.XtraGrid.Views.Grid.GridView = CType(Griglia.MainView, DevExpress.XtraGrid.Views.Grid.GridView)
        Dim Elenco As New List(Of String)
        For i As Integer = 0 To Vista.RowCount - 1
            Dim Riga As DataRow = Vista.GetDataRow(i)
            Elenco.Add(String.Join(" ", (From c In Colonne Select Valore = Riga(c).ToString).ToArray))
        Next
        Return Elenco.ToArray
    End Function

    ''' <summary>Focuses the first row of a grid with the given values (column, value pairs).</summary>
    Private Shared Sub Vai(ByVal Griglia As AppComponents.AppGrid, ByVal ParamArray Valori() As String)
        Dim Vista As DevExpress.XtraGrid.Views.Grid.GridView = CType(Griglia.MainView, DevExpress.XtraGrid.Views.Grid.GridView)
        For i As Integer = 0 To Vista.RowCount - 1
            Dim Riga As DataRow = Vista.GetDataRow(i)
            Dim Trovata As Boolean = True
            For j As Integer = 0 To Valori.Length - 1 Step 2
                If Riga(Valori(j)).ToString <> Valori(j + 1) Then Trovata = False
            Next
            If Trovata Then
                Vista.FocusedRowHandle = i
                Return
            End If
        Next
        Throw New ArgumentException(String.Join(" ", Valori))
    End Sub

    ''' <summary>
    ''' The transcoding of another balance, of another company, is copied over the balance's own;
    ''' Cancella trascodifica then deletes it.
    ''' </summary>
    <Fact>
    Public Sub TrascodificaCopiataECancellata()
        Arc.Bilancio(Archivio.Azienda, 100, "Bilancio 2025", "T")
        Arc.Bilancio(Archivio.AltraAzienda, 200, "Bilancio Due", "T")
        Archivio.Esegui(Societa, "INSERT INTO Trascodifica (CodiceBilancio, ContoDatiBil, Conto, SottoConto, CapoConto, Segno, Regola, AppRegolaSuSottoConto) VALUES (100, 'X99', '20', '002', 'F', 1, 0, 'T')")
        Archivio.Esegui(Archivio.Db(Archivio.AltraAzienda), _
                 "INSERT INTO Trascodifica (CodiceBilancio, ContoDatiBil, Conto, SottoConto, CapoConto, Segno, Regola, AppRegolaSuSottoConto) VALUES (200, 'C01', '10', '001', 'F', 1, 0, 'T')", _
                 "INSERT INTO Trascodifica (CodiceBilancio, ContoDatiBil, Conto, SottoConto, CapoConto, Segno, Regola, AppRegolaSuSottoConto) VALUES (200, 'F', '20', '001', 'T', -1, 1, 'T')")
        Dim Messaggi As New Risposte(DialogResult.Yes)
        Using f As GestioneBilancioForm = Archivio.ApriBilancioSocieta(Env)
            Menu(f, "MICopiaTrascodifica")
            Dim Selettore As SelezionaBilancio = Finestra(Of SelezionaBilancio)()
            Scegli(Selettore, Arc.RigaBilancio(Archivio.AltraAzienda, 200))
            Selettore.Close()
            Assert.Equal("100 C01 10 001 F 1 0|100 F 20 001 T -1 1", Archivio.Righe(Societa, "SELECT CodiceBilancio, ContoDatiBil, Conto, SottoConto, CapoConto, Segno, Regola FROM Trascodifica ORDER BY ContoDatiBil"))

            Menu(f, "MICancellaTrascodifica")
        End Using
        Messaggi.Stop()

        Assert.Equal(0, CInt(Archivio.Valore(Societa, "SELECT COUNT(*) FROM Trascodifica")))
        Assert.Equal({"Cancellare la trascodifica del bilancio?"}, Messaggi.Testi.ToArray)
    End Sub

    ''' <summary>
    ''' Copia bilancio takes a balance of another company into the working period, with its rows
    ''' and translations, as the default when no other balance of its structure and type is.
    ''' </summary>
    <Fact>
    Public Sub BilancioCopiatoDaUnAltraSocieta()
        Arc.Bilancio(Archivio.AltraAzienda, 200, "Bilancio Due", "T")
        Archivio.Esegui(Archivio.Db(Archivio.AltraAzienda), "UPDATE BilanciRighe SET Importo = 125 WHERE BilancioID = 200 AND Conto = '10' AND Sottoconto = '001'")
        Dim Messaggi As New Risposte()
        Using f As GestioneBilancioForm = Archivio.ApriBilancioSocieta(Env)
            Menu(f, "MICopiaBilancio")
            Dim Selettore As SelezionaBilancio = Finestra(Of SelezionaBilancio)()
            Scegli(Selettore, Arc.RigaBilancio(Archivio.AltraAzienda, 200))
            Selettore.Close()
            Assert.Equal(1, f.ListGrid.GridView2.RowCount)
        End Using
        Messaggi.Stop()

        Dim Codice As Object = Archivio.Valore(Societa, "SELECT Codice FROM BilanciTeste")
        Assert.StartsWith("Bilancio Due", CStr(Archivio.Valore(Societa, "SELECT DescBilancio FROM BilanciTeste")))
        Assert.Equal("1 T 1", Archivio.Righe(Societa, "SELECT Periodo, Predefinito, CodStruttura FROM BilanciTeste"))
        Assert.Equal("125.00000", Archivio.Righe(Societa, "SELECT Importo FROM BilanciRighe WHERE BilancioID=" & Codice & " AND Conto='10' AND Sottoconto='001'"))
        Assert.Equal(6, CInt(Archivio.Valore(Societa, "SELECT COUNT(*) FROM BilanciTraduzioni WHERE BilancioID=" & Codice)))
    End Sub

    ''' <summary>
    ''' Copia bilancio of a balance of the working company with no adjustments and no adjusted
    ''' balance asks nothing.
    ''' </summary>
    <Fact>
    Public Sub BilancioSenzaRettificatoCopiatoSenzaDomande()
        Arc.Bilancio(Archivio.Azienda, 100, "Bilancio 2025", "T")
        Dim Messaggi As New Risposte()
        Using f As GestioneBilancioForm = Archivio.ApriBilancioSocieta(Env)
            Menu(f, "MICopiaBilancio")
            Dim Selettore As SelezionaBilancio = Finestra(Of SelezionaBilancio)()
            Scegli(Selettore, Arc.RigaBilancio(Archivio.Azienda, 100))
            Selettore.Close()
            Assert.Equal(2, f.ListGrid.GridView2.RowCount)
        End Using
        Messaggi.Stop()

        Assert.Empty(Messaggi.Testi)
    End Sub

    ''' <summary>
    ''' Esporta writes the balance lines to a fixed-width text file and to an Excel workbook, and
    ''' the whole balance to XML; a balance imported from that XML comes back under a new code
    ''' with its rows, transcoding and amounts.
    ''' </summary>
    <Fact>
    Public Sub BilancioEsportatoEReimportato()
        Arc.Bilancio(Archivio.Azienda, 100, "Bilancio 2025", "T")
        Archivio.Esegui(Societa, "UPDATE BilanciRighe SET Importo = 1234.5, ImportoSD = 1234.5 WHERE BilancioID = 100 AND Conto = '10' AND Sottoconto = '001'", _
                 "INSERT INTO Trascodifica (CodiceBilancio, ContoDatiBil, Conto, SottoConto, CapoConto, Segno, Regola, AppRegolaSuSottoConto) VALUES (100, 'C01', '10', '001', 'F', 1, 0, 'T')")
        Dim Testo As String = Path.Combine(Arc.Cartella, "Bilancio.txt")
        Dim Excel As String = Path.Combine(Arc.Cartella, "Bilancio.xls")
        Dim Xml As String = Path.Combine(Arc.Cartella, "Bilancio.xml")
        Dim Messaggi As New Risposte(DialogResult.OK, DialogResult.OK, DialogResult.Yes, DialogResult.OK, DialogResult.OK)
        Using f As GestioneBilancioForm = Archivio.ApriBilancioSocieta(Env)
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
        Dim Nuovo As Object = Archivio.Valore(Societa, "SELECT Codice FROM BilanciTeste WHERE Codice <> 100")
        Assert.Equal("Bilancio 2025 0 T", Archivio.Righe(Societa, "SELECT DescBilancio, Origine, Predefinito FROM BilanciTeste WHERE Codice=" & Nuovo))
        Assert.Equal("F", Archivio.Valore(Societa, "SELECT Predefinito FROM BilanciTeste WHERE Codice=100"))
        Assert.Equal("1234.50000", Archivio.Righe(Societa, "SELECT Importo FROM BilanciRighe WHERE BilancioID=" & Nuovo & " AND Conto='10' AND Sottoconto='001'"))
        Assert.Equal("C01 10 001", Archivio.Righe(Societa, "SELECT ContoDatiBil, Conto, SottoConto FROM Trascodifica WHERE CodiceBilancio=" & Nuovo))
        Assert.Equal({"Esportazione completata.", "Esportazione completata.", Messaggi.Testi(2), "Esportazione completata.", "Importazione del bilancio completata."}, Messaggi.Testi.ToArray)
    End Sub

    ''' <summary>
    ''' The company's XBRL master data, made twice by the same reader, is again one row with one
    ''' column per taxonomy item.
    ''' </summary>
    <Fact>
    Public Sub AnagraficaXBRL_CreataDueVolte()
        Archivio.Esegui(Archivio.Catalogo, "DELETE FROM XBRLTassonomieRighe WHERE Codice = 3", _
                 "INSERT INTO XBRLTassonomieRighe (Codice, TassonomiaID, TipoDati, AnagraficaAssociata) VALUES (3, 'Denominazione', 2, 'RagioneSociale')")
        Dim Anagrafica As Object = Activator.CreateInstance(GetType(ImportaEsportaBilanci).Assembly.GetType("AppBase.ImpExpAnagraficaXBRL"), Env.EnvConnGlobal.Conn, "IE_AnagraficaXBRL", Archivio.Azienda)
        Anagrafica.CreateTableAnagraficaXBRL(True)
        Dim Tabella As DataTable = Anagrafica.CreateTableAnagraficaXBRL(True)
        Assert.Equal("1 1 Società Uno", Tabella.Columns.Count & " " & Tabella.Rows.Count & " " & Tabella.Rows(0)("Denominazione"))
    End Sub

    ''' <summary>
    ''' An intercompany adjustment exported to XML with all the balance's information comes back
    ''' with its source and destination companies.
    ''' </summary>
    <Fact>
    Public Sub RettificaIntercompanyReimportata()
        Arc.Bilancio(Archivio.Azienda, 100, "Bilancio 2025", "T")
        Archivio.Esegui(Societa, "INSERT INTO RettificheTeste (BilancioID, Numero, Tipo, Descrizione, EffettoSuPN, EffettoSuU, Abilita) VALUES (100, 2, 100, 'Elisione crediti verso Società Due', 0, 0, 'T')", _
                 "INSERT INTO RettificheRighe (Codice, BilancioID, Numero, Conto, Sottoconto, TipoConto, Dare, Avere, Escludi, CodAziendaDa, CodAziendaA) VALUES (900, 100, 2, '10', '002', 'S', 0, 50, 'F', 901, 902)")
        Dim Xml As String = Path.Combine(Arc.Cartella, "Rettifiche.xml")
        Try
            Dim Messaggi As New Risposte(DialogResult.Yes, DialogResult.OK, DialogResult.OK)
            Using f As GestioneBilancioForm = Archivio.ApriBilancioSocieta(Env)
                RispondiFile(Xml, 3)
                Menu(f, "MIEsporta")
                Menu(f, "MIImportaBil")
                RispondiFile(Xml)
                Clicca(f, "btnNuovo")
            End Using
            Messaggi.Stop()

            Assert.Equal("901 902", Archivio.Righe(Societa, "SELECT CodAziendaDa, CodAziendaA FROM RettificheRighe WHERE BilancioID <> 100"))
        Finally
            Archivio.Esegui(Societa, "DELETE FROM RettificheRighe", "DELETE FROM RettificheTeste", "DELETE FROM Aziende")
        End Try
    End Sub

    ''' <summary>
    ''' Stampe, Trascodifica dati di bilancio: the viewer gets the report file of the program's
    ''' Report folder with each mapping and the amount of its account in the imported data.
    ''' </summary>
    <Fact>
    Public Sub StampaDellaTrascodifica()
        Arc.Bilancio(Archivio.Azienda, 100, "Bilancio 2025", "T")
        Arc.DatiBilancio(Archivio.Azienda, 100, 500, New Object() {"C01", "Clienti Italia", 1500.5D})
        Archivio.Esegui(Societa, "INSERT INTO Trascodifica (CodiceBilancio, ContoDatiBil, Conto, SottoConto, CapoConto, Segno, Regola, AppRegolaSuSottoConto) VALUES (100, 'C01', '10', '001', 'F', 1, 0, 'T')")
        Dim Viewer As frmReportView = Nothing
        ' The viewer reads the folder of the program, here the test runner's: the report is shown
        ' again from the folder the build puts beside the program.
        Dim Messaggi As New Risposte()
        Using f As GestioneBilancioForm = Archivio.ApriBilancioSocieta(Env)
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

    ''' <summary>The report a viewer was given, as the viewer shows it from the report files the build puts beside the program.</summary>
    Private Function Stampa(ByVal Viewer As frmReportView) As String
        Using Mostra As New frmReportView
            Mostra.rptPath = AppDomain.CurrentDomain.BaseDirectory & "\Report"
            Mostra.rptName = Viewer.rptName
            Mostra.rptTable = Viewer.rptTable
            Mostra.rptParameters = Viewer.rptParameters
            Mostra.Show()
            Return CType(Campo(Campo(Mostra, "CrystalReportViewer1"), "pageView"), TextBox).Text
        End Using
    End Function

    ''' <summary>The report a menu item of Stampe opens, answered as the given messages.</summary>
    Private Function StampaDelMenu(ByVal f As GestioneBilancioForm, ByVal Voce As String, ByVal NomeReport As String) As String
        Dim Viewer As frmReportView = Nothing
        QuandoAperta(Of frmReportView)(Sub(r) Viewer = r, DialogResult.OK)
        Menu(f, Voce)
        Assert.Equal(NomeReport, Viewer.rptName)
        Return Stampa(Viewer)
    End Function

    ''' <summary>
    ''' The other reports of Stampe: the transcoded balance (after its options), the adjustments
    ''' (all of them, then the intercompany ones), the adjustments by account, and the data on
    ''' accounts no longer in the balance; each shows its rows through its report file.
    ''' </summary>
    <Fact>
    Public Sub StampeDelBilancio()
        Arc.Bilancio(Archivio.Azienda, 100, "Bilancio 2025", "T")
        Arc.DatiBilancio(Archivio.Azienda, 100, 500, New Object() {"C01", "Clienti Italia", 1500.5D}, New Object() {"X99", "Conto chiuso", 70D})
        Archivio.Esegui(Societa, _
                 "INSERT INTO Trascodifica (CodiceBilancio, ContoDatiBil, Conto, SottoConto, CapoConto, Segno, Regola, AppRegolaSuSottoConto) VALUES (100, 'C01', '10', '001', 'F', 1, 0, 'T')", _
                 "INSERT INTO Trascodifica (CodiceBilancio, ContoDatiBil, Conto, SottoConto, CapoConto, Segno, Regola, AppRegolaSuSottoConto) VALUES (100, 'X99', '30', '001', 'F', 1, 0, 'T')", _
                 "INSERT INTO RettificheTeste (BilancioID, Numero, Tipo, Descrizione, EffettoSuPN, EffettoSuU, Abilita) VALUES (100, 1, 0, 'Svalutazione crediti', -200, -200, 'T')", _
                 "INSERT INTO RettificheRighe (Codice, BilancioID, Numero, Conto, Sottoconto, TipoConto, Dare, Avere, Escludi, CodAziendaDa) VALUES (1, 100, 1, '10', '001', 'S', 0, 200, 'F', 901)", _
                 "INSERT INTO RettificheTeste (BilancioID, Numero, Tipo, Descrizione, EffettoSuPN, EffettoSuU, Abilita) VALUES (100, 2, 100, 'Elisione crediti verso Società Due', 0, 0, 'T')", _
                 "INSERT INTO RettificheRighe (Codice, BilancioID, Numero, Conto, Sottoconto, TipoConto, Dare, Avere, Escludi, CodAziendaDa, CodAziendaA) VALUES (2, 100, 2, '10', '002', 'S', 0, 50, 'F', 901, 902)")
        Try
            Dim Messaggi As New Risposte(DialogResult.No, DialogResult.No)
            Using f As GestioneBilancioForm = Archivio.ApriBilancioSocieta(Env)
                QuandoAperta(Of ParametriReportTrascodifica)(Sub(p)
                                                             End Sub, DialogResult.OK)
                Dim Testo As String = StampaDelMenu(f, "MIBT", "rptBilancioTrascodifica.rpt")
                Assert.Contains("BILANCIO TRASCODIFICATO - Società Uno", Testo)
                Assert.Contains("Conto / sottoconto  : 10 / 001  Crediti verso clienti", Testo)
                Assert.Contains("Conto dati bilancio : C01  Clienti Italia", Testo)
                Assert.Contains("Importo             : 1.500,50", Testo)

                Testo = StampaDelMenu(f, "MIR", "rptRettifiche.rpt")
                Assert.Contains("RETTIFICHE - Società Uno - Bilancio 2025", Testo)
                Assert.Contains("Rettifica 1  Svalutazione crediti   Società: S901", Testo)
                Assert.Contains("Conto / sottoconto  : 10 / 001  Crediti verso clienti", Testo)
                Assert.Contains("Dare                : 0,00   Avere: 200,00", Testo)
                Assert.DoesNotContain("Elisione", Testo)

                Testo = StampaDelMenu(f, "MIRI", "rptRettificheI.rpt")
                Assert.Contains("RETTIFICHE INTERCOMPANY - Società Uno - Bilancio 2025", Testo)
                Assert.Contains("Rettifica 2  Elisione crediti verso Società Due   Società: S902", Testo)
                Assert.Contains("Conto / sottoconto  : 10 / 002  Crediti verso altri", Testo)
                Assert.DoesNotContain("Svalutazione", Testo)

                Testo = StampaDelMenu(f, "MIRC", "rptRettifichePerConto.rpt")
                Assert.Contains("RETTIFICHE PER CONTO - Società Uno - Bilancio 2025", Testo)
                Assert.Contains("Conto               : 10  Crediti", Testo)
                Assert.Contains("Rettifica 1  Svalutazione crediti   Società: S901", Testo)

                Testo = StampaDelMenu(f, "MIDBCE", "rptDatiBilancioContiEliminati.rpt")
                Assert.Contains("DATI DI BILANCIO SU CONTI NON PRESENTI NEL BILANCIO - Società Uno", Testo)
                Assert.Contains("Conto dati bilancio : X99  Conto chiuso", Testo)
                Assert.Contains("Conto / sottoconto  : 30 / 001", Testo)
                Assert.DoesNotContain("C01", Testo)
            End Using
            Messaggi.Stop()
            ' The viewers the screen opens look in the test runner's folder, where no report is.
            Assert.Equal({"Stampare solo le rettifiche abilitate?", "Stampare solo le rettifiche abilitate?"}, _
                         (From t In Messaggi.Testi Where Not t.StartsWith("Report non trovato")).ToArray)
        Finally
            Archivio.Esegui(Societa, "DELETE FROM RettificheRighe", "DELETE FROM RettificheTeste", "DELETE FROM Aziende")
        End Try
    End Sub

    ''' <summary>
    ''' Cancella trascodifica on a balance after a Copia trascodifica into another one: the balance
    ''' selected then is emptied, and the other keeps its copy.
    ''' </summary>
    <Fact>
    Public Sub CancellaLaTrascodificaDelBilancioSelezionato()
        Arc.Bilancio(Archivio.Azienda, 100, "Bilancio 2025", "T")
        Arc.Bilancio(Archivio.Azienda, 101, "Bilancio 2025 bis", "F")
        Archivio.Esegui(Societa, "INSERT INTO Trascodifica (CodiceBilancio, ContoDatiBil, Conto, SottoConto, CapoConto, Segno, Regola, AppRegolaSuSottoConto) VALUES (100, 'C01', '10', '001', 'F', 1, 0, 'T')")
        Dim Messaggi As New Risposte(DialogResult.Yes)
        Using f As GestioneBilancioForm = Archivio.ApriBilancioSocieta(Env)
            Seleziona(f, 101)
            Menu(f, "MICopiaTrascodifica")
            Dim Selettore As SelezionaBilancio = Finestra(Of SelezionaBilancio)()
            Scegli(Selettore, Arc.RigaBilancio(Archivio.Azienda, 100))
            Selettore.Close()
            Seleziona(f, 100)
            Menu(f, "MICancellaTrascodifica")
        End Using
        Messaggi.Stop()

        Assert.Equal("101 C01", Archivio.Righe(Societa, "SELECT CodiceBilancio, ContoDatiBil FROM Trascodifica"))
    End Sub

    ''' <summary>
    ''' Copia bilancio: the balance picker shows, under a company's period, each balance with the
    ''' description of its structure.
    ''' </summary>
    <Fact>
    Public Sub IlSelettoreMostraLaStrutturaDelBilancio()
        Arc.Bilancio(Archivio.AltraAzienda, 200, "Bilancio Due", "T")
        Dim Messaggi As New Risposte()
        Using f As GestioneBilancioForm = Archivio.ApriBilancioSocieta(Env)
            Menu(f, "MICopiaBilancio")
            Dim Selettore As SelezionaBilancio = Finestra(Of SelezionaBilancio)()
            Dim Griglia As AppComponents.AppGrid = CType(Campo(Selettore, "AppGrid1"), AppComponents.AppGrid)
            Vai(Griglia, "Codice", CStr(Archivio.AltraAzienda))
            Griglia.GridView2.SetMasterRowExpanded(Griglia.GridView2.FocusedRowHandle, True)
            Griglia.ChildView("AziendePeriodi").SetMasterRowExpanded(0, True)
            Dim Bilanci As DevExpress.XtraGrid.Views.Grid.GridView = Griglia.ChildView("PeriodiBilanci")
            Assert.Equal("Schema CEE", Bilanci.GetRowCellDisplayText(0, Bilanci.Columns("CodStruttura")))
            Selettore.Close()
        End Using
        Messaggi.Stop()
        Assert.Empty(Messaggi.Testi)
    End Sub

End Class
