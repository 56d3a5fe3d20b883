''' <summary>
''' Ordinary use of the Bilancio Società screen and its transcoding that once ended the program.
''' </summary>
<Collection("Archivio")>
Public Class UsoOrdinarioTests
    Private ReadOnly Arc As Archivio
    Private ReadOnly Env As AppEnv
    Private ReadOnly Eccezioni As New List(Of Exception)

    Public Sub New(ByVal Arc As Archivio)
        Me.Arc = Arc
        Arc.Svuota()
        Env = Arc.NuovoAppEnv()
    End Sub

    Private Sub Eccezione(ByVal sender As Object, ByVal e As Threading.ThreadExceptionEventArgs)
        Eccezioni.Add(e.Exception)
    End Sub

    ''' <summary>
    ''' The screen of a company with no balance is closed as a user closes it.
    ''' </summary>
    <Fact>
    Public Sub ChiusuraSenzaBilanci()
        AddHandler Application.ThreadException, AddressOf Eccezione
        Try
            Dim f As GestioneBilancioForm = Archivio.ApriBilancioSocieta(Env)
            f.Close()
            Application.DoEvents()
            Assert.True(f.IsDisposed)
        Finally
            RemoveHandler Application.ThreadException, AddressOf Eccezione
        End Try
        Assert.Empty(Eccezioni)
    End Sub

    ''' <summary>
    ''' Trascodifica maps an account of the imported data on an account of the balance that has no
    ''' sub-accounts: Conferma refuses the mapping with a message (Genera posts on sub-accounts) and
    ''' saves nothing.
    ''' </summary>
    <Fact>
    Public Sub TrascodificaDiUnContoSenzaSottoconti()
        Dim Societa As String = Archivio.Db(Archivio.Azienda)
        Arc.Bilancio(Archivio.Azienda, 100, "Bilancio 2025", "T")
        Archivio.Esegui(Societa, "INSERT INTO BilanciRighe (BilancioID, Conto, SottoConto, NaturaConto, TipoConto) VALUES (100, '30', '000', 'P', 'C')", _
                        "INSERT INTO BilanciTraduzioni (BilancioID, Conto, SottoConto, CodTraduzione, Descrizione) VALUES (100, '30', '000', 1, 'Patrimonio netto')")
        Arc.DatiBilancio(Archivio.Azienda, 100, 500, New Object() {"P01", "Capitale sociale", 1000D})
        Dim Messaggi As New Risposte()
        Dim f As GestioneBilancioForm = Archivio.ApriBilancioSocieta(Env)
        Try
            Clicca(f, "btnTrascodifica")
            Dim t As Trascodifica = Finestra(Of Trascodifica)()
            Clicca(t, "Inserisci")
            Scrivi(Campo(t, "txtContoDatiBil"), "P01")
            Scrivi(Campo(t, "LookUpConto"), "30")
            Conferma(t)
            Assert.Equal(0, CInt(Archivio.Valore(Societa, "SELECT COUNT(*) FROM Trascodifica")))
            Conferma(t, "Annulla")
            t.Close()
        Finally
            f.Close()
            Messaggi.Stop()
        End Try
        Assert.Equal({"Conto e sottoconto sono obbligatori."}, Messaggi.Testi)
    End Sub
End Class
