''' <summary>
''' What the screens of balances refuse or list, as a new user meets them.
''' </summary>
<Collection("Archivio")>
Public Class VerificheTests
    Private ReadOnly Arc As Archivio
    Private ReadOnly Env As AppEnv

    Public Sub New(ByVal Arc As Archivio)
        Me.Arc = Arc
        Arc.Svuota()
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
    ''' A new balance left off as the default of its structure and type, with no other default,
    ''' is refused with its message: nothing is saved and the form stays in edit mode.
    ''' </summary>
    <Fact>
    Public Sub NuovoBilancioSenzaPredefinitoRifiutato()
        Dim Messaggi As New Risposte()
        Using f As GestioneBilancioForm = ApriBilancioSocieta()
            Clicca(f, "btnNuovo")
            Scrivi(Campo(f, "ButtonEditDesc"), "Bilancio 2025")
            Scrivi(Campo(f, "chkPredefinito"), "F")
            Conferma(f)
            Application.DoEvents()

            Assert.Equal({"Per ogni struttura e tipo di bilancio deve esserci un bilancio predefinito."}, Messaggi.Testi.ToArray)
            Assert.Equal(0, CInt(Archivio.Valore(Archivio.Db(Archivio.Azienda), "SELECT COUNT(*) FROM BilanciTeste")))
            Assert.Equal(0, CInt(Archivio.Valore(Archivio.Db(Archivio.Azienda), "SELECT COUNT(*) FROM BilanciRighe")))
            Assert.True(CType(Campo(f, "ConfToolBar"), ToolBar).Visible)
        End Using
        Messaggi.Stop()
    End Sub
End Class
