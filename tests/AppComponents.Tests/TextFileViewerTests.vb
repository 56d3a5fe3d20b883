''' <summary>
''' The preview of a file to import that the layout screens show (TracciatiRighe).
''' </summary>
Public Class TextFileViewerTests

    <Fact>
    Public Sub ASecondFileReplacesTheFirst()
        Dim Lungo As String = IO.Path.GetTempFileName()
        Dim Corto As String = IO.Path.GetTempFileName()
        IO.File.WriteAllLines(Lungo, {"0123456789ABCDEFGHIJ", "riga"})
        IO.File.WriteAllLines(Corto, {"12345"})
        Using Viewer As New TextFileViewer
            Viewer.FileName = Lungo
            Viewer.FileName = Corto
            ' With no divisions the section runs over the widest line shown.
            Assert.Equal(5, Viewer.GetCurrentSection().EndPosition)
        End Using
        IO.File.Delete(Lungo)
        IO.File.Delete(Corto)
    End Sub

End Class
