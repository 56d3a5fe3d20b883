''' <summary>
''' The pick-from-list window over the Attributi table of the stand-in.
''' </summary>
<Collection("SqlServer")>
Public Class ZoomFormTests
    Private ReadOnly Db As TestDatabase

    Public Sub New(ByVal Db As TestDatabase)
        Me.Db = Db
        Db.Attributi({1, "TAG", "Taglia", 1}, {2, "COL", "Colore", 2}, {3, "MAT", "Materiale", 2})
    End Sub

    ''' <summary>
    ''' The window lists the rows of its query with the listed columns; a double click on a row
    ''' hands that row to the caller, which waits on the window, and closes it with OK.
    ''' </summary>
    <Fact>
    Public Sub DoubleClickedRowIsReturnedToTheCaller()
        Using z As New ZoomForm
            Dim Picked As DataRow = Nothing
            AddHandler z.SelectedRow, Sub(Row As DataRow) Picked = Row
            z.Connection = Db.Conn
            z.ZoomName = "Attributi"
            z.FieldsNameList = "Codice,Descrizione"
            z.WhereString = "Tipo = 2"
            z.ViewDef = "Attributi"
            z.VisibleColumnList = "Descrizione"

            Dim View As GridView = z.ZoomGrid.GridView2
            Assert.Equal(2, View.RowCount)
            Assert.Equal(0, View.Columns("Descrizione").VisibleIndex)
            Assert.Equal(-1, View.Columns("Codice").VisibleIndex)

            Dim t As New Timer With {.Interval = 50}
            AddHandler t.Tick, Sub()
                                   t.Stop()
                                   View.FocusedRowHandle = 1
                                   DoubleClick(z.ZoomGrid, 0)
                               End Sub
            t.Start()
            Assert.Equal(DialogResult.OK, z.ShowDialog())
            Assert.Equal("Materiale", Picked("Descrizione"))
            Assert.Same(Picked, z.RowSelected)
        End Using
    End Sub

End Class
