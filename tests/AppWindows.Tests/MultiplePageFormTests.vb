Imports Operation = AppWindows.MultiplePageForm.Operation

Public Class MultiplePageFormTests

    ''' <summary>
    ''' An insert on a master row asks which level it is for; a sub-account takes the key of the
    ''' focused account, is edited in its own panel and is written with the detail table.
    ''' </summary>
    <Fact>
    Public Sub DetailRowInsertedOnAMasterRowBelongsToItAndIsSaved()
        Using f As New ContiForm
            f.Show()
            f.ListGrid.MasterView.FocusedRowHandle = 1
            f.InsertDetail = True

            f.Command(Operation.NEW_RECORD)
            Assert.Equal(Operation.NEW_RECORD, f.Status)
            Assert.Contains("Ambiguos Conti_Sottoconti", f.Changes)
            Assert.True(f.DatiSottoconto.Visible)
            Assert.False(f.RicercaPanel.Visible)
            Assert.Equal(2, f.Sottoconti("Conto"))
            Assert.False(f.SDescrizione.Properties.ReadOnly)
            Assert.True(f.Descrizione.Properties.ReadOnly)

            Type(f.SSottoconto, "2")
            Type(f.SDescrizione, "Banca due")
            f.Command(Operation.SAVE_RECORD)

            Assert.Equal(Operation.READ_RECORD, f.Status)
            Assert.Equal(1, f.Sottoconti.Saved)
            Dim Row As DataRow = f.Sottoconti.Table.Select("Conto = 2 AND Sottoconto = 2").Single
            Assert.Equal("Banca due", Row("Descrizione"))
            Assert.Equal(DataRowState.Unchanged, Row.RowState)
            Assert.True(f.SDescrizione.Properties.ReadOnly)
            f.ListGrid.MasterView.SetMasterRowExpanded(1, True)
            Assert.Equal(2, f.ListGrid.ChildView("Conti_Sottoconti").RowCount)
        End Using
    End Sub

    ''' <summary>
    ''' The commands follow the focused level: on a sub-account row RowChanged reports CHILD with
    ''' the detail table on that row, a modify edits the sub-account, a save refused by the row
    ''' check keeps the form editing and an undo restores the row.
    ''' </summary>
    <Fact>
    Public Sub CommandsOnADetailRowWorkOnTheDetailLevel()
        Using f As New ContiForm
            Dim Errors As Integer
            AddHandler f.RowValidatingError, Sub(e As AppDbValidatingErrorEventArgs) Errors += 1
            f.Show()
            f.ListGrid.MasterView.SetMasterRowExpanded(0, True)
            f.ListGrid.ChildView("Conti_Sottoconti").FocusedRowHandle = 1
            FocusView(f.ListGrid, 1)
            Assert.Equal("CHILD Cassa filiale", f.Changes.Last)

            f.Command(Operation.MODIFY_RECORD)
            Assert.True(f.DatiSottoconto.Visible)
            Assert.False(f.SDescrizione.Properties.ReadOnly)
            Type(f.SDescrizione, "Cassa chiusa")
            f.Sottoconti.Valid = False
            f.Command(Operation.SAVE_RECORD)
            Assert.Equal(1, Errors)
            Assert.Equal(Operation.MODIFY_RECORD, f.Status)
            Assert.Equal(0, f.Sottoconti.Saved)

            f.Command(Operation.UNDO_RECORD)
            Assert.Equal(Operation.READ_RECORD, f.Status)
            Assert.Equal("Cassa filiale", f.Sottoconti.Table.Rows(1)("Descrizione"))
            Assert.Equal(0, f.Conti.Saved + f.Sottoconti.Saved)
        End Using
    End Sub

    ''' <summary>
    ''' Deleting an account takes its sub-accounts along, and both tables are written.
    ''' </summary>
    <Fact>
    Public Sub DeletedMasterRowTakesItsDetailRowsAlong()
        Using f As New ContiForm
            f.Show()
            f.ListGrid.MasterView.FocusedRowHandle = 0
            AnswerNextMessageBox(DialogResult.Yes)
            f.Command(Operation.DELETE_RECORD)

            Assert.Equal(Operation.READ_RECORD, f.Status)
            Assert.Equal("Banca,Capitale", String.Join(",", From r As DataRow In f.Conti.Table.Rows Select r("Descrizione")))
            Assert.Equal("Banca uno", String.Join(",", From r As DataRow In f.Sottoconti.Table.Rows Select r("Descrizione")))
            Assert.Equal(1, f.Conti.Saved)
            Assert.Equal(1, f.Sottoconti.Saved)
        End Using
    End Sub

End Class
