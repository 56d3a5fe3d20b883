''' <summary>
''' Bilancio Società: a description cleared by Modifica.
''' </summary>
<Collection("Archivio")>
Public Class DescrizioneVuotaTests
    Private ReadOnly Arc As Archivio
    Private ReadOnly Env As AppEnv

    Public Sub New(ByVal Arc As Archivio)
        Me.Arc = Arc
        Arc.Svuota()
        Env = Arc.NuovoAppEnv()
    End Sub

    ''' <summary>
    ''' A balance's description cleared by Modifica is saved empty, with no message, and Dettaglio
    ''' opens on the balance.
    ''' </summary>
    <Fact>
    Public Sub DescrizioneCancellataEDettaglio()
        Arc.Bilancio(Archivio.Azienda, 100, "Bilancio 2025", "T")
        Dim Messaggi As New Risposte()
        Using f As GestioneBilancioForm = Archivio.ApriBilancioSocieta(Env)
            Menu(f, "MIModifica")
            Scrivi(Campo(f, "ButtonEditDesc"), "")
            Conferma(f)
            Clicca(f, "btnDettaglio")
            Dim Dettaglio As DettaglioBilancio = Finestra(Of DettaglioBilancio)()
            Assert.NotNull(Dettaglio)
            Dettaglio.Close()
        End Using
        Messaggi.Stop()
        Assert.Equal("", Archivio.Valore(Archivio.Db(Archivio.Azienda), "SELECT DescBilancio FROM BilanciTeste"))
        Assert.Empty(Messaggi.Testi)
    End Sub
End Class
