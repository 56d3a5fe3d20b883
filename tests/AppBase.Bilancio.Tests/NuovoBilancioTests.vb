''' <summary>
''' Nuovo on the Bilancio Società screen (F23) when the company already has a balance.
''' </summary>
<Collection("Archivio")>
Public Class NuovoBilancioTests
    Private ReadOnly Arc As Archivio
    Private ReadOnly Env As AppEnv

    Public Sub New(ByVal Arc As Archivio)
        Me.Arc = Arc
        Arc.Svuota()
        Env = Arc.NuovoAppEnv()
    End Sub

    ''' <summary>
    ''' The company has a balance, not its default one: Nuovo opens the new header with its
    ''' defaults, as on an empty list, and Annulla leaves the balance there was alone.
    ''' </summary>
    <Fact>
    Public Sub NuovoConUnBilancio_ApreLaNuovaTestata()
        Arc.Bilancio(Archivio.Azienda, 100, "Bilancio 2024", "F")
        Dim Messaggi As New Risposte()
        Using f As GestioneBilancioForm = Archivio.ApriBilancioSocieta(Env)
            Clicca(f, "btnNuovo")
            Assert.Equal("Bilancio d'esercizio", CType(Campo(f, "ButtonEditDesc"), DorleMex.XtraEditors.ButtonEdit).EditValue)
            Conferma(f, "Annulla")
        End Using
        Messaggi.Stop()
        Assert.Equal("Bilancio 2024", Archivio.Righe(Archivio.Db(Archivio.Azienda), "SELECT DescBilancio FROM BilanciTeste"))
    End Sub
End Class
