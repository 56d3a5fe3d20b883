Public Class PreviewFormTests

    ''' <summary>
    ''' The preview shows the rows of the table with only the listed columns, in that order, and
    ''' its confirm button answers OK to the caller that waits on it.
    ''' </summary>
    <Fact>
    Public Sub PreviewShowsTheListedColumnsAndConfirmsWithOK()
        Using p As New PreviewForm
            Dim Righe As New MemoryTable("Righe", "Conto", New DataColumn("Conto", GetType(String)), New DataColumn("Importo", GetType(Decimal)), New DataColumn("Descrizione", GetType(String)))
            Righe.Table.Rows.Add("100", 10D, "Cassa")
            Righe.Table.Rows.Add("200", 20D, "Banca")
            p.ViewDef(Righe)
            p.VisibleColumnList = "Descrizione,Conto"

            Dim View As GridView = p.ZoomGrid.GridView2
            Assert.Equal(2, View.RowCount)
            Assert.Equal(0, View.Columns("Descrizione").VisibleIndex)
            Assert.Equal(1, View.Columns("Conto").VisibleIndex)
            Assert.Equal(-1, View.Columns("Importo").VisibleIndex)
            Assert.Equal("Banca", View.GetRowCellValue(1, View.Columns("Descrizione")))

            ClickWhenShown(p.Button1)
            Assert.Equal(DialogResult.OK, p.ShowDialog())
        End Using
    End Sub

End Class
