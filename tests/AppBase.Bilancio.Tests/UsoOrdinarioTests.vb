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
            Dim f As New GestioneBilancioForm(Env.EnvLanguage)
            f.MdiParent = Env.ApplContainer
            f.AppEnv = Env
            f.Show()
            Application.DoEvents()
            f.Close()
            Application.DoEvents()
            Assert.True(f.IsDisposed)
        Finally
            RemoveHandler Application.ThreadException, AddressOf Eccezione
        End Try
        Assert.Empty(Eccezioni)
    End Sub
End Class
