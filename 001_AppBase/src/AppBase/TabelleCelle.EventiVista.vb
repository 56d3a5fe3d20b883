' Paints and drives the grid view of the table's cells. The cell painter reads each cell's bit
' flags from VistaCellInfo to choose alignment, background, merged-cell text area and borders. F2
' and Escape open and cancel the in-place memo editor while switching the form between new, modify
' and undo states. Focus changes in the view and record changes in the cell list each drive the
' other through PosizionaCella, with SpostaSuVista held True around programmatic moves so the two
' sides don't keep re-triggering each other. Grid handles are 0-based, while PosRiga, PosCol and
' the VistaCellInfo indices are 1-based, so each conversion adds or subtracts 1.
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports System.Collections.Generic
Imports System.Drawing.Drawing2D
Imports DorleMex.XtraEditors.Repository

Namespace AppBase
Partial Public Class TabelleCelle
    Inherits AppWindows.MultiplePageForm



    ''' <summary>
    ''' Owner-draws every cell except the focused one: it fills the background by priority (error
    ''' flag, then formula or taxonomy highlighting, then the cell style), draws the text, and then
    ''' draws the right and bottom edge lines.
    ''' </summary>
    Private Sub prvVistaTabView_CustomDrawCell(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.RowCellCustomDrawEventArgs) Handles prvVistaTabView.CustomDrawCell
        Dim selezionanuovacella As Boolean
        ' The focused cell only records its top-left corner in editortop and editorleft; it is
        ' left to the grid's own painting because the method exits without setting e.Handled.
        If e.RowHandle = prvVistaTabView.FocusedRowHandle AndAlso Not prvVistaTabView.FocusedColumn Is Nothing AndAlso e.Column.ColumnHandle = prvVistaTabView.FocusedColumn.ColumnHandle Then selezionanuovacella = True
        If selezionanuovacella Then
            editortop = e.Bounds.Top
            editorleft = e.Bounds.Left
            Exit Sub
        End If
        Dim i, j As Integer
        Dim infocelladati As Integer
        Dim stile As VistaTabella.CellStyle
        Dim tipo As Double
        ' Converts grid handles to the 1-based row and column used by VistaCellInfo and by
        ' PosRiga/PosCol.
        i = e.RowHandle + 1
        j = e.Column.ColumnHandle + 1
        infocelladati = VistaCellInfo(i, j)
        'allineamento
        tipo = (infocelladati And &H60) / &H20
        ' Bits &H20 and &H40 form a two-bit alignment code: &H40 gives 64/32 = 2 (Far), &H60 gives
        ' 3 (Center), and 0 or &H20 give Near.
        If tipo = 2 Then
            prvAllineamento.Alignment = StringAlignment.Far
        ElseIf tipo = 3 Then
            prvAllineamento.Alignment = StringAlignment.Center
        Else
            prvAllineamento.Alignment = StringAlignment.Near
        End If

        ' Bit &H2 marks part of a merged area; selrect holds the 1-based origin column (X) and row
        ' (Y) and the span in columns and rows.
        If infocelladati And &H2 Then
            ' cella da unire
            Dim selrect As Rectangle
            selrect = prvVistaTab.LeggiInfoCellaUnione(i, j)
            'stile cella
            stile = prvVistaTab.LeggiStileCella(selrect.Y, selrect.X)
            'errore
            If infocelladati And &H100 Then
                ' Each fill starts one pixel left and reaches two pixels wider and higher,
                ' covering the cell's edge lines, which are drawn again at the end of this method.
                e.Graphics.FillRectangle(sfondoerrore, e.Bounds.X - 1, e.Graphics.ClipBounds.Y, e.Bounds.Width + 2, e.Bounds.Height + 2)
            ElseIf EvidenziaFormule = 1 Then
                Dim tabrighe() As DataRow
                ' Formula highlighting looks up the cell at its own position i, j, not at the
                ' merge origin; an error flag always takes precedence over it.
                tabrighe = prvCelle.SelectRow("PosRiga=" & i & " And PosCol=" & j)
                If tabrighe.Length > 0 AndAlso tabrighe(0)("Formula") & "" <> "" Then
                    e.Graphics.FillRectangle(sfondoFormule, e.Bounds.X - 1, e.Graphics.ClipBounds.Y, e.Bounds.Width + 2, e.Bounds.Height + 2)
                Else
                    e.Graphics.FillRectangle(stile.BackColorBrush, e.Bounds.X - 1, e.Graphics.ClipBounds.Y, e.Bounds.Width + 2, e.Bounds.Height + 2)
                End If
            ElseIf EvidenziaFormule = 2 Then
                Dim tabrighe() As DataRow
                ' In taxonomy mode any row stored at this position is enough for highlighting,
                ' whatever its content.
                tabrighe = Me.TabelleCelleTassonomie.SelectRow("PosRiga=" & i & " And PosCol=" & j)
                If tabrighe.Length > 0 Then
                    e.Graphics.FillRectangle(sfondoTassonomie, e.Bounds.X - 1, e.Graphics.ClipBounds.Y, e.Bounds.Width + 2, e.Bounds.Height + 2)
                Else
                    e.Graphics.FillRectangle(stile.BackColorBrush, e.Bounds.X - 1, e.Graphics.ClipBounds.Y, e.Bounds.Width + 2, e.Bounds.Height + 2)
                End If
            Else
                e.Graphics.FillRectangle(stile.BackColorBrush, e.Bounds.X - 1, e.Graphics.ClipBounds.Y, e.Bounds.Width + 2, e.Bounds.Height + 2)
            End If

            Dim newrect As RectangleF
            Dim keyNewrect As Integer
            ' Packs origin row and column into one key, e.g. row 3, column 2 gives 3 * 65536 Or 2
            ' = 196610; keys stay distinct while the column is below 65536.
            keyNewrect = selrect.Y * 65536 Or selrect.X
            ' The merged rectangle is computed once, from whichever piece is drawn first, assuming
            ' equal column widths and row heights. Example: width 80, VisibleIndex 3 (column 4)
            ' and origin column 2 give an offset of (3 - 2 + 1) * 80 = 160 pixels to the left.
            If Not CelleUnioneRect.Contains(keyNewrect) Then
                ' aggiungo la cella da unire al dict dela celle da unire
                newrect = New RectangleF(e.Bounds.X - 1 - (e.Column.VisibleIndex - selrect.X + 1) * e.Bounds.Width, _
                                         e.Graphics.ClipBounds.Y - (e.RowHandle - selrect.Y + 1) * e.Bounds.Height, _
                                         e.Bounds.Width * selrect.Width + 2, _
                                         e.Bounds.Height * selrect.Height + 2)
                CelleUnioneRect.Add(keyNewrect, newrect)
            End If
            ' The text is the origin cell's content, in the origin cell's style, laid out over the
            ' whole merged rectangle rather than this cell's bounds.
            e.Graphics.DrawString(prvVistaTab.ContenutoCella(selrect.Y, selrect.X), stile.Font, stile.ForeColorBrush, CelleUnioneRect(selrect.Y * 65536 Or selrect.X), prvAllineamento)

            ' Handled stops the grid from painting its default content over this drawing.
            e.Handled = True

        Else
            'stile cella
            stile = prvVistaTab.LeggiStileCella(i, j)
            'errore
            If infocelladati And &H100 Then
                e.Graphics.FillRectangle(sfondoerrore, e.Bounds.X - 1, e.Graphics.ClipBounds.Y, e.Bounds.Width + 2, e.Bounds.Height + 2)
            ElseIf EvidenziaFormule = 1 Then
                Dim tabrighe() As DataRow
                tabrighe = prvCelle.SelectRow("PosRiga=" & i & " And PosCol=" & j)
                If tabrighe.Length > 0 AndAlso tabrighe(0)("Formula") & "" <> "" Then
                    e.Graphics.FillRectangle(sfondoFormule, e.Bounds.X - 1, e.Graphics.ClipBounds.Y, e.Bounds.Width + 2, e.Bounds.Height + 2)
                Else
                    e.Graphics.FillRectangle(stile.BackColorBrush, e.Bounds.X - 1, e.Graphics.ClipBounds.Y, e.Bounds.Width + 2, e.Bounds.Height + 2)
                End If
            ElseIf EvidenziaFormule = 2 Then
                Dim tabrighe() As DataRow
                tabrighe = Me.TabelleCelleTassonomie.SelectRow("PosRiga=" & i & " And PosCol=" & j)
                If tabrighe.Length > 0 Then
                    e.Graphics.FillRectangle(sfondoTassonomie, e.Bounds.X - 1, e.Graphics.ClipBounds.Y, e.Bounds.Width + 2, e.Bounds.Height + 2)
                Else
                    e.Graphics.FillRectangle(stile.BackColorBrush, e.Bounds.X - 1, e.Graphics.ClipBounds.Y, e.Bounds.Width + 2, e.Bounds.Height + 2)
                End If
            Else
                e.Graphics.FillRectangle(stile.BackColorBrush, e.Bounds.X - 1, e.Graphics.ClipBounds.Y, e.Bounds.Width + 2, e.Bounds.Height + 2)
            End If

            ' A plain cell shows the grid's DisplayText inside its own bounds.
            e.Graphics.DrawString(e.DisplayText, stile.Font, stile.ForeColorBrush, New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height), prvAllineamento)
            e.Handled = True
        End If
        ' disegnino griglia
        If ((infocelladati And &H2000) = 0 And (infocelladati And &H80000) Or (infocelladati And &H1) = 0) Then e.Graphics.DrawLine(GrayGrid, e.Bounds.X + e.Bounds.Width, e.Graphics.ClipBounds.Y, e.Bounds.X + e.Bounds.Width, e.Graphics.ClipBounds.Y + e.Bounds.Height + 2)
        ' The gray right edge above and this gray bottom edge share one rule. And binds tighter
        ' than Or, and a True comparison converts to -1, so (x = 0) And (flags And &H80000) is
        ' nonzero exactly when both hold. A gray line is drawn when the black-border bit (&H2000
        ' right, &H400 bottom) is clear and its companion bit (&H80000, &H20000) is set, or
        ' whenever bit &H1 is clear.
        If ((infocelladati And &H400) = 0 And (infocelladati And &H20000) Or (infocelladati And &H1) = 0) Then e.Graphics.DrawLine(GrayGrid, e.Bounds.X - 1, e.Graphics.ClipBounds.Y + e.Bounds.Height + 1, e.Bounds.Width + e.Bounds.X + 1, e.Graphics.ClipBounds.Y + e.Bounds.Height + 1)
        ' Black borders are drawn after the gray lines, so on the same edge black covers gray.
        If (infocelladati And &H2000) Then e.Graphics.DrawLine(BlackGrid, e.Bounds.X + e.Bounds.Width, e.Graphics.ClipBounds.Y, e.Bounds.X + e.Bounds.Width, e.Graphics.ClipBounds.Y + e.Bounds.Height + 2)
        If (infocelladati And &H400) Then e.Graphics.DrawLine(BlackGrid, e.Bounds.X - 1, e.Graphics.ClipBounds.Y + e.Bounds.Height + 1, e.Bounds.Width + e.Bounds.X + 1, e.Graphics.ClipBounds.Y + e.Bounds.Height + 1)

    End Sub

    ''' <summary>
    ''' Every cell opens the same 200 by 50 memo editor with a white background, black text and a
    ''' simple border, whatever the cell's style. AcceptsReturn False leaves Enter to the grid
    ''' instead of inserting a new line.
    ''' </summary>
    Private Sub prvVistaTabView_ShownEditor(ByVal sender As Object, ByVal e As System.EventArgs) Handles prvVistaTabView.ShownEditor
        prvCurrEditor = CType(prvVistaTabView.ActiveEditor, DorleMex.XtraEditors.MemoEdit)
        CType(prvVistaTabView.ActiveEditor, DorleMex.XtraEditors.MemoEdit).Properties.AcceptsReturn = False
        prvCurrEditor.Width = 200
        prvCurrEditor.Height = 50
        prvCurrEditor.SelectionLength = 0
        prvCurrEditor.Properties.BorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.Simple
        prvCurrEditor.Properties.Style.BackColor = Color.White
        prvCurrEditor.Properties.Style.ForeColor = Color.Black
    End Sub


    Private Sub MemoEdit1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MemoEdit1.Leave
    End Sub

    ''' <summary>
    ''' F2 starts editing the focused cell and Escape cancels it; other keys pass through untouched.
    ''' </summary>
    Private Sub prvVistaTabView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles prvVistaTabView.KeyDown
        If e.KeyCode = Keys.F2 Then
            e.Handled = True
            ' Entering the editor is enabled only for this edit; the Escape branch removes the
            ' flag again.
            prvVistaTabView.BehaviorOptions = prvVistaTabView.BehaviorOptions Or DevExpress.XtraGrid.Views.Grid.BehaviorOptionsFlags.AllowEnterEditor

            ' The edited position is saved apart from prvPosRiga/prvPosCol, which keep following
            ' focus while the editor is open.
            prvEditorPosCol = prvPosCol
            prvEditorPosRiga = prvPosRiga
            ShowInsertPanel = False
            prvEditorStatus = 1
            'cambiare stato e memorizzare la posizione
            If CmdToolBar.Buttons(0).Enabled Then
                ' Button 0 is enabled by PosizionaCella only when no cell is stored at the focused
                ' position, so an empty position starts a new record and a stored one is modified.
                ' SpostaSuVista stays True during NEW_RECORD so that record change does not move
                ' the view focus.
                SpostaSuVista = True
                SetDataEntryStatus(Operation.NEW_RECORD)
                SpostaSuVista = False
            Else
                SetDataEntryStatus(Operation.MODIFY_RECORD)
            End If
            ShowInsertPanel = True


            prvVistaTabView.ShowEditor()
            ' The editor is prefilled only after ShowEditor, since ActiveEditor exists only from
            ' then on: empty for a new cell, the stored content for a modified one.
            If OperationSelected = Operation.NEW_RECORD Then
                CType(prvVistaTabView.ActiveEditor, DorleMex.XtraEditors.MemoEdit).EditValue = ""
            ElseIf OperationSelected = Operation.MODIFY_RECORD Then
                CType(prvVistaTabView.ActiveEditor, DorleMex.XtraEditors.MemoEdit).EditValue = ReadCellContent()
            End If
        End If
        If e.KeyCode = Keys.Escape Then
            e.Handled = True
            ' The HiddenEditor handler is detached while the editor is hidden here, so cancelling
            ' skips prvVistaTabView_HiddenEditor; it is attached again before the view is
            ' refreshed.
            RemoveHandler prvVistaTabView.HiddenEditor, AddressOf prvVistaTabView_HiddenEditor
            SetDataEntryStatus(Operation.UNDO_RECORD)
            prvVistaTabView.HideEditor()
            prvEditorStatus = 0
            VistaTabGrid.GridView2.BehaviorOptions = VistaTabGrid.GridView2.BehaviorOptions And (Not DevExpress.XtraGrid.Views.Grid.BehaviorOptionsFlags.AllowEnterEditor)
            AddHandler prvVistaTabView.HiddenEditor, AddressOf prvVistaTabView_HiddenEditor
            ' After the undo, the view is rebuilt from the stored cells.
            prvVistaTab.AggiornaVista(prvCelle)
        End If
    End Sub

    Private Sub TabelleCelle_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click

    End Sub

    ''' <summary>
    ''' prvPosRiga and prvPosCol follow the focused cell of the view (0-based).
    ''' </summary>
    Private Sub VistaTabView_FocusedRowChanged(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs)
        prvPosRiga = e.FocusedRowHandle
        PosizionaCella()
    End Sub

    Private Sub VistaTabView_FocusedColumnChanged(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.FocusedColumnChangedEventArgs)
        ' A null focused column is ignored, so prvPosCol keeps the last real column.
        If e.FocusedColumn Is Nothing Then Exit Sub
        prvPosCol = e.FocusedColumn.ColumnHandle
        PosizionaCella()
    End Sub

    Private Sub RedrawHeaderAfterFocusedColumnChanged(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.FocusedColumnChangedEventArgs)
        ' The focused column's caption is drawn bold, so the headers are painted again.
        prvVistaTabView.Invalidate()
    End Sub

    ''' <summary>
    ''' While no record is edited, the cell stored at the focused position becomes the current
    ''' record of the form; SpostaSuVista marks a move that comes from the record itself. Inserisci
    ''' is offered on an empty position, Modifica and Elimina on a stored cell.
    ''' </summary>
    Private Sub PosizionaCella()
        If prvCelle Is Nothing Then Exit Sub
        ' Focus handles are 0-based, so 1 is added to match the stored PosRiga and PosCol.
        Dim Celle() As DataRow = prvCelle.SelectRow("PosRiga=" & (prvPosRiga + 1).ToString & " And PosCol=" & (prvPosCol + 1).ToString)
        ' The record follows focus only in read state and only when the move did not come from the
        ' record itself; otherwise Find and TabelleCelle_RowChanged would keep moving each other.
        If Celle.Length > 0 AndAlso Not SpostaSuVista AndAlso DataEntryStatus = Operation.READ_RECORD Then
            SpostaSuVista = True
            ' The cell's key is the table code plus its 1-based row and column.
            LevelBindManager(0).Find(New Object() {CodiceTabella, prvPosRiga + 1, prvPosCol + 1})
            SpostaSuVista = False
        End If
        ' These toolbar buttons are enabled from whether a stored cell exists at the position, so
        ' exactly one of insert or modify/delete is offered.
        CmdToolBar.Buttons(0).Enabled = Celle.Length = 0
        CmdToolBar.Buttons(1).Enabled = Celle.Length > 0
        CmdToolBar.Buttons(2).Enabled = Celle.Length > 0
        MostraCampoPerTipo()
        MostraBordo()
    End Sub

    ''' <summary>
    ''' The focused cell of the view follows the current record of the cell list.
    ''' </summary>
    Private Sub TabelleCelle_RowChanged(ByRef sender As Object, ByVal rowtype As RowType) Handles Me.RowChanged
        If prvVistaTab Is Nothing Then Exit Sub
        Dim Riga As DataRow = prvCelle.GetCurrentRow
        ' Focus moves only for a live row that lies inside the current view size; otherwise only
        ' the buttons and panels below are refreshed.
        If Not SpostaSuVista AndAlso DataEntryStatus = Operation.READ_RECORD AndAlso Not Riga Is Nothing AndAlso _
           Riga.RowState <> DataRowState.Deleted AndAlso Riga.RowState <> DataRowState.Detached AndAlso _
           Riga("PosRiga") <= prvVistaTab.NumeroRighe AndAlso Riga("PosCol") <= prvVistaTab.NumeroColonne Then
            SpostaSuVista = True
            ' SpostaSuVista stays True while focus is set, so any PosizionaCella run from the
            ' resulting focus events skips its Find.
            prvVistaTabView.FocusedRowHandle = Riga("PosRiga") - 1
            prvVistaTabView.FocusedColumn = prvVistaTabView.Columns(Riga("PosCol") - 1)
            SpostaSuVista = False
        End If
        ' Runs even when focus did not move, so buttons and fields match the new current record.
        PosizionaCella()
    End Sub

    ''' <summary>
    ''' Back on the view, the cells edited on the property panel are shown again.
    ''' </summary>
    Private Sub VistaTabella_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VistaTabella.VisibleChanged
        If prvVistaTab Is Nothing OrElse Not VistaTabella.Visible Then Exit Sub
        AggiornaVista()
        ' The cell flags are reloaded after AggiornaVista, so the painter reads flags for the
        ' refreshed content; Invalidate then repaints every cell with them.
        VistaCellInfo = prvVistaTab.LeggiInfoCella()
        prvVistaTabView.Invalidate()
        PosizionaCella()
    End Sub

    ''' <summary>
    ''' On the property panel the fields are those of the current cell's content type.
    ''' </summary>
    Private Sub TabellaCelle_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabellaCelle.VisibleChanged
        If prvCelle Is Nothing OrElse Not TabellaCelle.Visible Then Exit Sub
        MostraCampoPerTipo()
    End Sub
#Region " Windows Form Designer generated code "

#End Region

End Class
End Namespace
