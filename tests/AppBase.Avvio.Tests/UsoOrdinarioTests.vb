''' <summary>
''' Ordinary input on the screens of Impostazioni and Modifica that once ended the program or was
''' lost: a new style and its font, a historical-rate header, a detail row on a new period, the
''' detail with no row closed alone or with the main window.
''' </summary>
<Collection("Programma")>
Public Class UsoOrdinarioTests

    Private ReadOnly Eccezioni As New List(Of Exception)

    Public Sub New(ByVal Prg As Programma)
    End Sub

    Private Sub Eccezione(ByVal sender As Object, ByVal e As Threading.ThreadExceptionEventArgs)
        Eccezioni.Add(e.Exception)
    End Sub

    Private Shared Function FinestraPrincipale() As Principale
        Dim Env As AppEnv = Programma.Accedi("admin", "admin")
        Dim Principale As New Principale
        Env.ApplContainer = Principale
        Principale.AppEnv = Env
        Principale.Show()
        Application.DoEvents()
        Return Principale
    End Function

    ''' <summary>
    ''' A new style takes the font, size, flags and background of the default style: its font button opens the
    ''' font dialog on them, and the style is saved with them.
    ''' </summary>
    <Fact>
    Public Sub Stili_NuovoStileEIlSuoCarattere()
        Using Risposte As New Schermo
            Dim Principale As Principale = FinestraPrincipale()
            Try
                Principale.Comando(7)
                Dim Stili As Form = Principale.Figlia("Stili")
                Schermo.Premi(Stili, "CmdToolBar", 0)
                Schermo.Testo(Stili, "Nome") = "Titolo"
                Dim Carattere As Font = Nothing
                Dim Orologio As New Timer With {.Interval = 50}
                AddHandler Orologio.Tick, Sub()
                                              For Each Finestra As Form In New ArrayList(Application.OpenForms)
                                                  If Finestra.Modal AndAlso Finestra.GetType.Name = "DialogForm" Then
                                                      Orologio.Stop()
                                                      Carattere = DirectCast(Stili.GetType.GetProperty("FontDialog1", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(Stili, Nothing), FontDialog).Font
                                                      Finestra.DialogResult = DialogResult.OK
                                                  End If
                                              Next
                                          End Sub
                Orologio.Start()
                Dim Pulsante As DorleMex.XtraEditors.ButtonEdit = Schermo.Controllo(Stili, "NomeFont")
                Pulsante.Focus()
                GetType(DorleMex.XtraEditors.ButtonEdit).GetMethod("RaiseButtonClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Pulsante, New Object() {0, 0, 0})
                Assert.Equal(8.25F, Carattere.Size)
                Schermo.Premi(Stili, "ConfToolBar", 0)
                Assert.Empty(Risposte.Messaggi)
                Assert.Equal("Titolo 8.25 F F F F 255,255,255", Join(Programma.Righe(Programma.Catalogo, "SELECT Nome, SizeFont, Grassetto, Corsivo, Sottolineato, Barrato, BackColor FROM Stili WHERE Codice > 0"), "|"))
            Finally
                Principale.Close()
                Programma.Esegui(Programma.Catalogo, "DELETE FROM Stili WHERE Codice > 0")
            End Try
        End Using
    End Sub

    ''' <summary>The company, structure and second currency of a historical-rate header.</summary>
    Private Shared Sub DatiCambioStorico(ByVal ParamArray Altro() As String)
        Programma.Esegui(Programma.Catalogo, "INSERT INTO Aziende (Codice, CodAzienda, RagioneSociale) VALUES (958, '958', 'Storico S.p.A.')", _
                         "INSERT INTO StruttureTeste (Codice, CodStruttura, DescStruttura, TipoCE, CodTradDef, StruttCompatibile, TabellaGlobale, EntitaLocale, TipoStruttura) VALUES (958, 'CEE', 'Schema CEE', 0, 1, 0, 'T', 'T', 0)", _
                         "INSERT INTO Divise (Codice, Descrizione, NumeroDecimali, TabellaGlobale, EntitaLocale) VALUES ('USD', 'Dollaro', 2, 'T', 'T')")
        Programma.Esegui(Programma.Catalogo, Altro)
    End Sub

    Private Shared Sub TogliCambioStorico()
        Programma.Esegui(Programma.Catalogo, "DELETE FROM CambioStoricoTeste", "DELETE FROM Aziende WHERE Codice = 958", "DELETE FROM StruttureTeste WHERE Codice = 958", "DELETE FROM Divise WHERE Codice = 'USD'")
    End Sub

    ''' <summary>
    ''' A historical-rate header of a company, a structure and two currencies is saved.
    ''' </summary>
    <Fact>
    Public Sub CambioStorico_NuovaTestata()
        DatiCambioStorico()
        Using Risposte As New Schermo
            Dim Principale As Principale = FinestraPrincipale()
            Try
                Principale.Comando(28)
                Dim Cambio As Form = Principale.Figlia("CambioStorico")
                Schermo.Premi(Cambio, "CmdToolBar", 0)
                Schermo.Scegli(Cambio, "luAzienda", 958)
                Schermo.Scegli(Cambio, "luStruttura", 958)
                Schermo.Scegli(Cambio, "luPrimaDivisa", "EUR")
                Schermo.Scegli(Cambio, "luSecondaDivisa", "USD")
                Schermo.Premi(Cambio, "ConfToolBar", 0)
                Assert.Empty(Risposte.Messaggi)
                Assert.Equal("958 958 EUR USD", Join(Programma.Righe(Programma.Catalogo, "SELECT AziendaID, StrutturaBilancioID, PrimaDivisaID, SecondaDivisaID FROM CambioStoricoTeste"), "|"))
            Finally
                Principale.Close()
                TogliCambioStorico()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' A user's historical-rate headers are those of the companies given to him, the user passed as a
    ''' parameter of the query.
    ''' </summary>
    <Fact>
    Public Sub CambioStorico_TestateDelleAziendeDellUtente()
        DatiCambioStorico("INSERT INTO CambioStoricoTeste (Codice, AziendaID, StrutturaBilancioID, PrimaDivisaID, SecondaDivisaID) VALUES (1, 958, 958, 'EUR', 'USD')", _
                          "INSERT INTO UtentiAziende (UserID, AziendaID) VALUES (7, 958)")
        Try
            Dim Testate As New AppBase.DECambioStorico(Programma.Accedi("rossi", "segreta").EnvConnGlobal.Conn, "CambioStorico", "7")
            Testate.GetTable()
            Assert.Equal("958 Storico S.p.A.", Testate("CodAzienda") & " " & Testate("RagioneSociale"))
            Assert.Equal(1, Testate.RecordCount)
        Finally
            Programma.Esegui(Programma.Catalogo, "DELETE FROM UtentiAziende WHERE AziendaID = 958")
            TogliCambioStorico()
        End Try
    End Sub

    ''' <summary>
    ''' The detail of a historical-rate header with no row yet, shown on its amounts' panel, as
    ''' Cambio Storico's Dettaglio opens it.
    ''' </summary>
    Private Shared Function DettaglioSenzaRighe(ByVal Principale As Principale) As Form
        DatiCambioStorico("INSERT INTO CambioStoricoTeste (Codice, AziendaID, StrutturaBilancioID, PrimaDivisaID, SecondaDivisaID) VALUES (1, 958, 958, 'EUR', 'USD')")
        Principale.Comando(28)
        Dim Cambio As Form = Principale.Figlia("CambioStorico")
        Dim Strumenti As ToolBar = Schermo.Controllo(Cambio, "CmdToolBar")
        Schermo.Premi(Cambio, "CmdToolBar", Strumenti.Buttons.Count - 1)
        Dim Dettaglio As Form = Principale.Figlia("CambioStoricoDettaglio")
        DirectCast(Schermo.Controllo(Dettaglio, "DatiCambioStorico").Tag, Button).PerformClick()
        Return Dettaglio
    End Function

    ''' <summary>
    ''' The detail of a historical-rate header with no row yet closes.
    ''' </summary>
    <Fact>
    Public Sub CambioStorico_DettaglioSenzaRigheChiuso()
        Using Risposte As New Schermo
            Dim Principale As Principale = FinestraPrincipale()
            Try
                Dim Dettaglio As Form = DettaglioSenzaRighe(Principale)
                AddHandler Application.ThreadException, AddressOf Eccezione
                Dettaglio.Close()
                Application.DoEvents()
                RemoveHandler Application.ThreadException, AddressOf Eccezione
                Assert.Empty(Eccezioni)
                Assert.True(Dettaglio.IsDisposed)
                Assert.Empty(Risposte.Messaggi)
            Finally
                Principale.Close()
                TogliCambioStorico()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' A detail row for a month with no period yet, saved after answering Yes to creating the
    ''' period, is stored on the new period, which ends on the month's last day.
    ''' </summary>
    <Fact>
    Public Sub CambioStorico_RigaSuUnPeriodoNuovo()
        Using Risposte As New Schermo
            Dim Principale As Principale = FinestraPrincipale()
            Try
                Programma.Esegui(Programma.Catalogo, "INSERT INTO CambioStoricoMasterRow (Codice, Conto, Sottoconto) VALUES (1, '10', '001')",
                                 "INSERT INTO StruttureRigheTrad (Codice, Conto, SottoConto, CodTraduzione, Descrizione) VALUES (958, '10', '001', 1, 'Crediti')")
                Dim Dettaglio As Form = DettaglioSenzaRighe(Principale)
                Schermo.Premi(Dettaglio, "CmdToolBar", 0)
                Schermo.Scegli(Dettaglio, "luAnno", CShort(2028))
                Schermo.Scegli(Dettaglio, "luMese", 2)
                Schermo.Testo(Dettaglio, "txtImporto") = "100"
                Schermo.Premi(Dettaglio, "ConfToolBar", 0)
                Assert.Equal("2 2028 29", Join(Programma.Righe(Programma.Catalogo, "SELECT P.Mese, P.Esercizio, DAY(P.DataFine) FROM CambioStoricoRighe R INNER JOIN Periodi P ON R.PeriodoID = P.Codice"), "|"))
            Finally
                Principale.Close()
                TogliCambioStorico()
                Programma.Esegui(Programma.Catalogo, "DELETE FROM CambioStoricoMasterRow", "DELETE FROM CambioStoricoRighe", "DELETE FROM StruttureRigheTrad WHERE Codice = 958", "DELETE FROM Periodi WHERE Esercizio = 2028")
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' The main window closes while that detail is open in it.
    ''' </summary>
    <Fact>
    Public Sub Uscita_ConIlDettaglioSenzaRigheAperto()
        Using Risposte As New Schermo
            Dim Principale As Principale = FinestraPrincipale()
            Try
                DettaglioSenzaRighe(Principale)
                AddHandler Application.ThreadException, AddressOf Eccezione
                Principale.Close()
                Application.DoEvents()
                RemoveHandler Application.ThreadException, AddressOf Eccezione
                Assert.Empty(Eccezioni)
                Assert.True(Principale.IsDisposed)
            Finally
                TogliCambioStorico()
            End Try
        End Using
    End Sub
End Class
