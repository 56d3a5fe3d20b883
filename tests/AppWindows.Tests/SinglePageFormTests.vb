Imports Operation = AppWindows.SinglePageForm.Operation

''' <summary>
''' A SinglePageForm over the Attributi table of 003 on the SQL Server stand-in: the toolbar
''' commands write through the table class, and its checks stop a save.
''' </summary>
<Collection("SqlServer")>
Public Class SinglePageFormTests
    Private ReadOnly Db As TestDatabase

    Public Sub New(ByVal Db As TestDatabase)
        Me.Db = Db
        Db.Attributi({1, "TAG", "Taglia", 1}, {2, "COL", "Colore", 1})
    End Sub

    <Fact>
    Public Sub NewRowIsSaved()
        Using f As New AttributiForm(Db.Conn)
            f.Show()
            f.Command(Operation.NEW_RECORD)
            Assert.False(f.Descrizione.Properties.ReadOnly)
            Type(f.Codice, "3")
            Type(f.CodInterno, "MAT")
            Type(f.Descrizione, "Materiale")
            Type(f.Tipo, "2")
            f.Command(Operation.SAVE_RECORD)

            Assert.Equal(Operation.READ_RECORD, f.Status)
            Assert.Equal({"AfterUpdate"}, f.Events)
            Assert.True(f.Descrizione.Properties.ReadOnly)
            Assert.Equal("1 TAG Taglia,2 COL Colore,3 MAT Materiale", Db.Rows)
        End Using
    End Sub

    <Fact>
    Public Sub EditedRowIsSaved()
        Using f As New AttributiForm(Db.Conn)
            f.Show()
            f.ListGrid.GridView2.FocusedRowHandle = 1
            f.Command(Operation.MODIFY_RECORD)
            Type(f.Descrizione, "Colore base")
            f.Command(Operation.SAVE_RECORD)

            Assert.Equal(Operation.READ_RECORD, f.Status)
            Assert.Equal("1 TAG Taglia,2 COL Colore base", Db.Rows)
        End Using
    End Sub

    <Fact>
    Public Sub DeletedRowLeavesTheTable()
        Using f As New AttributiForm(Db.Conn)
            f.Show()
            f.ListGrid.GridView2.FocusedRowHandle = 0
            AnswerNextMessageBox(DialogResult.Yes)
            f.Command(Operation.DELETE_RECORD)

            Assert.Equal({"AfterDelete False"}, f.Events)
            Assert.Equal("2 COL Colore", Db.Rows)
            Assert.Equal(1, f.ListGrid.GridView2.RowCount)
        End Using
    End Sub

    ''' <summary>
    ''' A handler that cancels BeforeUpdate keeps the new row out of the table and the form in
    ''' insert mode; an undo then drops it.
    ''' </summary>
    <Fact>
    Public Sub CancelledBeforeUpdateKeepsTheRowOut()
        Using f As New AttributiForm(Db.Conn)
            f.Show()
            f.CancelUpdate = True
            f.Command(Operation.NEW_RECORD)
            Type(f.Codice, "3")
            Type(f.CodInterno, "MAT")
            Type(f.Descrizione, "Materiale")
            f.Command(Operation.SAVE_RECORD)

            Assert.Equal(Operation.NEW_RECORD, f.Status)
            Assert.Empty(f.Events)
            Assert.Equal("1 TAG Taglia,2 COL Colore", Db.Rows)

            f.Command(Operation.UNDO_RECORD)
            Assert.Equal(Operation.READ_RECORD, f.Status)
            Assert.Equal(2, f.ListGrid.GridView2.RowCount)
        End Using
    End Sub

    ''' <summary>
    ''' An undone new row of an empty list leaves the table with no current row, as a delete of
    ''' the last row does, not with the removed row.
    ''' </summary>
    <Fact>
    Public Sub UndoneNewRowOfAnEmptyListLeavesNoCurrentRow()
        Db.Attributi()
        Using f As New AttributiForm(Db.Conn)
            f.Show()
            f.Command(Operation.NEW_RECORD)
            f.Command(Operation.UNDO_RECORD)
            Assert.Null(f.Attributi.GetCurrentRow)
        End Using
    End Sub

    ''' <summary>
    ''' The table's check refuses a row without a description (error code 1), and a second
    ''' attribute with the same internal code breaks its unique index: each raises its event, writes
    ''' nothing and leaves the form editing the row.
    ''' </summary>
    <Theory>
    <InlineData("MAT", "", "RowValidatingError 1")>
    <InlineData("COL", "Colore bis", "RowIndexViolatedError")>
    Public Sub RefusedRowRaisesItsErrorAndIsNotWritten(ByVal Interno As String, ByVal Testo As String, ByVal Evento As String)
        Using f As New AttributiForm(Db.Conn)
            f.Show()
            f.Command(Operation.NEW_RECORD)
            Type(f.Codice, "3")
            Type(f.CodInterno, Interno)
            Type(f.Descrizione, Testo)
            Type(f.Tipo, "1")
            f.Command(Operation.SAVE_RECORD)

            Assert.Equal({Evento}, f.Events)
            Assert.Equal(Operation.NEW_RECORD, f.Status)
            Assert.Equal("1 TAG Taglia,2 COL Colore", Db.Rows)
        End Using
    End Sub

    <Fact>
    Public Sub DropDownButtonOpensTheMenuItIsGiven()
        Using f As New AttributiForm(Db.Conn), Menu As New ContextMenu
            Assert.Same(Menu, f.AddDropDownButton("Stampe", Nothing, Menu).DropDownMenu)
        End Using
    End Sub

End Class
