''' <summary>
''' The "?" menu of Bilancio.NET started as a user starts it.
''' </summary>
<Collection("Programma")>
Public Class InformazioniTests

    Public Sub New(ByVal Prg As Programma)
    End Sub

    ''' <summary>
    ''' With Logo_Small.png in the program's folder, ? › Informazioni opens the about box showing
    ''' that picture.
    ''' </summary>
    <Fact>
    Public Sub Bilancio_InformazioniConLogo_Small()
        Dim Logo As String = Programma.Percorso("Bilancio", "Logo_Small.png")
        ' The picture is 40 by 20, so the size checked in the about box shows it came from this
        ' file.
        Using Immagine As New Bitmap(40, 20)
            Immagine.Save(Logo, Imaging.ImageFormat.Png)
        End Using
        Try
            Programma.Esegui("Bilancio", "NotaUE.NET.exe", GetType(InformazioniTests), "Informazioni")
        Finally
            ' The logo is deleted even when the run fails, so other tests started from the same
            ' folder don't find it.
            File.Delete(Logo)
        End Try
    End Sub

    Public Shared Sub Informazioni()
        Programma.Impostazioni("Merger.NET")
        Guida.Quando("LoginNotaNeutro", Sub(Accesso) Guida.Accedi(Accesso, "admin", "admin"))
        Guida.Quando("AppMainNota", Sub(Principale As Object)
                                        Guida.Scegli(Principale.AppMenu.GetBarItem("Informazioni"))
                                        ' Figlie returns the sorted, comma-joined child names, so
                                        ' this passes only when the about box is the single window
                                        ' open inside the main one.
                                        Assert.Equal("AbautBox", Guida.Figlie(Principale))
                                        Dim Informazioni As Form = Principale.ActiveMdiChild
                                        ' The size comparison is against the 40 by 20 bitmap the
                                        ' test wrote.
                                        Assert.Equal(New Size(40, 20), DirectCast(Guida.Controllo(Informazioni, "PictureBox1"), PictureBox).BackgroundImage.Size)
                                        Principale.Close()
                                    End Sub)
    End Sub

End Class
