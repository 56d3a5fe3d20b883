''' <summary>
''' Bilancio Società: a description cleared by Modifica or after Nuovo.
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

    ''' <summary>
    ''' Nuovo fills in the description; erased, it is saved empty and Dettaglio opens on the new
    ''' balance. The optional fields nobody touched stay NULL.
    ''' </summary>
    <Fact>
    Public Sub NuovoConDescrizioneCancellataEDettaglio()
        Dim Messaggi As New Risposte()
        Using f As GestioneBilancioForm = Archivio.ApriBilancioSocieta(Env)
            Clicca(f, "btnNuovo")
            Scrivi(Campo(f, "ButtonEditDesc"), "")
            Scrivi(Campo(f, "chkPredefinito"), "T")
            Conferma(f)
            Clicca(f, "btnDettaglio")
            Dim Dettaglio As DettaglioBilancio = Finestra(Of DettaglioBilancio)()
            Assert.NotNull(Dettaglio)
            Dettaglio.Close()
        End Using
        Messaggi.Stop()
        Assert.Equal("", Archivio.Valore(Archivio.Db(Archivio.Azienda), "SELECT DescBilancio FROM BilanciTeste WHERE RiclassificaBilSrc IS NULL AND CodRiclassifica IS NULL AND ArrotondaDatiBilancio IS NULL"))
        Assert.Empty(Messaggi.Testi)
    End Sub
End Class
