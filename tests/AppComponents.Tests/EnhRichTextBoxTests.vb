''' <summary>
''' The tag rules of the note editor's text box, on which the export to Word relies.
''' </summary>
Public Class EnhRichTextBoxTests

    <Fact>
    Public Sub TagsGoInAtTheCaretAndLfTagsOnALineOfTheirOwn()
        Using Box As New EnhRichTextBox
            Box.Text = "Testo"
            Box.SelectionStart = 5
            Box.InsertTag("< SegnaLibro >", Color.Fuchsia)
            Assert.Equal("Testo< SegnaLibro >", Box.Text)
            Assert.Equal(19, Box.SelectionStart)
            Box.Select(5, 1)
            Assert.Equal(Color.Fuchsia.ToArgb, Box.SelectionColor.ToArgb)

            Box.Select(Box.TextLength, 0)
            Box.InsertTagLf("< Interruzione di Pagina >", Color.Red)
            Assert.Equal("Testo< SegnaLibro >" & vbLf & "< Interruzione di Pagina >" & vbLf, Box.Text)
            ' At the start of a line no line feed goes before the tag.
            Box.InsertTagLf("< Elenco Tabelle >", Color.DarkViolet)
            Assert.Equal("Testo< SegnaLibro >" & vbLf & "< Interruzione di Pagina >" & vbLf & "< Elenco Tabelle >" & vbLf, Box.Text)
        End Using
    End Sub

    <Fact>
    Public Sub RemoveTagDeletesTheTagAroundTheIndexOnly()
        Using Box As New EnhRichTextBox
            Box.Text = "Prima < Formula : A+B > dopo"
            ' An index in plain text removes nothing.
            Box.RemoveTag(2)
            Box.RemoveTag(25)
            Assert.Equal("Prima < Formula : A+B > dopo", Box.Text)
            ' Any index inside the tag, brackets included, removes the whole tag.
            Box.RemoveTag(12)
            Assert.Equal("Prima  dopo", Box.Text)
            Assert.Equal(6, Box.SelectionStart)
            Box.Text = "< Commento >"
            Box.RemoveTag(11)
            Assert.Equal("", Box.Text)
        End Using
    End Sub

    <Fact>
    Public Sub RemoveBookMarkTakesOutEveryBookmarkAndNothingElse()
        Using Box As New EnhRichTextBox
            Box.Text = "a< SegnaLibro >b< Commento >c< SegnaLibro >"
            Box.RemoveBookMark()
            Assert.Equal("ab< Commento >c", Box.Text)
        End Using
    End Sub

End Class
