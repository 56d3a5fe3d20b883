' Keeps a table editor's grid, its cell records and the stored formulas in step when cells are
' merged or split, rows or columns are inserted, or rows are deleted. Double-clicking a formula
' field opens a formula dialog, and toolbar buttons open the row, column and cell-merge dialogs or
' recalculate the table. Each structural change follows one order: save the grid focus, suspend
' layout, change the view table, and write the cell, formula, element, label and header records
' between BeginTrans and CommitTrans. Then it restores the focus, rebuilds the view from prvCelle
' and refreshes the row and column display.
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports AppDBBaseClass.TabelleTeste
Imports AppDb
Imports AppComponents
Imports AppWindows
Imports DevExpress.XtraGrid
Imports AppObject
Imports DorleMex.XtraEditors
Imports DevExpress.XtraGrid.Views.Grid
Imports AppBase.Base.Costanti

Namespace AppBase
Partial Public Class TabelleCelle
    Inherits MultiplePageForm

    ''' <summary>
    ''' Raised by the merge dialog. A non-null Row means a merged region was defined with its
    ''' top-left cell at Riga/Col, and Nothing means the region anchored there was removed. If no
    ''' cell record matches the position, nothing changes.
    ''' </summary>
    Private Sub prvCelleUnione_DataChanged(ByRef Row As DataRow, ByVal Riga As Integer, ByVal Col As Integer) Handles prvCelleUnione.DataChanged
        Dim RegioneUnione As Rectangle

        Dim Rows() As DataRow = prvCelle.GetDataTable.Select("PosRiga=" & Riga.ToString & " And PosCol=" & Col.ToString)

        If Rows.Length > 0 Then

            If Not Row Is Nothing Then

                ' Storing the cell's own Codice in ThereIsUnion marks this cell as the anchor of a
                ' merged region.
                Rows(0).Item("ThereIsUnion") = Rows(0).Item("Codice")
                Rows(0).Item("Larghezza") = Row.Item("Larghezza")
                Rows(0).Item("Lunghezza") = Row.Item("Lunghezza")

                Dim CellRegion As ArrayList = prvVistaTab.GetIntCelleUnioneTab.GetCellRegion
                RegioneUnione = New Rectangle(Row.Item("PosCol"), Row.Item("PosRiga"), Row.Item("Larghezza"), Row.Item("Lunghezza"))
                CellRegion.Add(RegioneUnione)
                ' Marks the edited cell row unchanged, so these display-only edits are not pending
                ' changes in the DataTable.
                Rows(0).AcceptChanges()

                prvVistaTab.AggiornaVistaCella(Riga, Col)

            Else

                Dim CellRegion As ArrayList = prvVistaTab.GetIntCelleUnioneTab.GetCellRegion
                Dim tmpVistaTab As ArrayList = prvVistaTab.GetIntCelleUnioneTab.GetCellRegion
                ' The rectangle is rebuilt from the stored span before those fields are cleared.
                ' Rectangle is a structure compared by value, so IndexOf finds the entry that was
                ' added for this anchor.
                RegioneUnione = New Rectangle(Rows(0).Item("PosCol"), Rows(0).Item("PosRiga"), Rows(0).Item("Larghezza"), Rows(0).Item("Lunghezza"))
                CellRegion.RemoveAt(tmpVistaTab.IndexOf(RegioneUnione))

                Rows(0).Item("ThereIsUnion") = DBNull.Value

                ' The span is kept in locals because the fields are set to DBNull just below, and
                ' both ResetCellRegion and the refresh loop still need it.
                Dim Lun As Integer = Rows(0).Item("Lunghezza")
                Dim Lar As Integer = Rows(0).Item("Larghezza")

                Rows(0).Item("Larghezza") = DBNull.Value
                Rows(0).Item("Lunghezza") = DBNull.Value

                Rows(0).AcceptChanges()

                prvVistaTab.ResetCellRegion(Rows(0).Item("PosRiga"), Rows(0).Item("PosCol"), Lar, Lun)

                Dim i, j As Integer
                ' Redraws every cell the region used to cover. For example, an anchor at row 3
                ' with Lun 4 refreshes rows 3 to 6.
                For i = Rows(0).Item("PosRiga") To Rows(0).Item("PosRiga") + Lun - 1
                    For j = Rows(0).Item("PosCol") To Rows(0).Item("PosCol") + Lar - 1
                        prvVistaTab.AggiornaVistaCella(i, j)
                    Next
                Next

            End If

            ' Repaints the whole grid so the merged area is drawn again after the region list
            ' changes.
            Me.VistaTabGrid.GridView2.Invalidate()

        End If

    End Sub
    Private Sub Formula_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Formula.DoubleClick
        ApriFormulaSintassi(Me.Formula)
    End Sub

    ''' <summary>
    ''' Does nothing in Say (view-only) mode. TipoTabella must be one of the cases below, or FS
    ''' stays Nothing and the next property set throws. LAYOUT_STAMPA and NOTA need InfoEntitaColl to
    ''' be set.
    ''' </summary>
    Private Sub ApriFormulaSintassi(ByRef Controllo As BaseEdit, Optional ByRef preString As String = "")
        If DataEntryStatus = Operation.READ_RECORD Then Return

        Dim FS As FormulaSintassi
        Select Case TipoTabella
            ' Structure tables open the dialog in Strutture mode, keyed by the header's
            ' CodEntitaColl as the structure code.
            Case AppDBBaseClass.TabelleTeste.TipoTabella.STRUTTURA_BILANCIO, AppDBBaseClass.TabelleTeste.TipoTabella.STRUTTURA_NOTA, AppDBBaseClass.TabelleTeste.TipoTabella.STRUTTURA_LAYOUT_STAMPA
                FS = New FormulaSintassi(FormulaSintassi.DataEntryStatus.Strutture)
                FS.CodiceStruttura = prvTesteTab.Item("CodEntitaColl")
                FS.CodiceTraduzione = Me.CodTraduzione

            ' For a balance table, the header's CodEntitaColl is used as the balance ID.
            Case AppDBBaseClass.TabelleTeste.TipoTabella.BILANCIO
                FS = New FormulaSintassi(FormulaSintassi.DataEntryStatus.Tabelle)
                FS.BilancioID = prvTesteTab.Item("CodEntitaColl")
                FS.CodiceTraduzione = Me.CodTraduzione


            ' These types take the balance ID from the linked entity's Codice instead of the table
            ' header.
            Case AppDBBaseClass.TabelleTeste.TipoTabella.LAYOUT_STAMPA, AppDBBaseClass.TabelleTeste.TipoTabella.NOTA
                FS = New FormulaSintassi(FormulaSintassi.DataEntryStatus.Tabelle)
                FS.BilancioID = InfoEntitaColl.Item("Codice")
                FS.CodiceTraduzione = Me.CodTraduzione
        End Select


        FS.CodiceEntitaColl = Me.CodiceEntitaColl

        FS.TipoTabelle = TipoTabella
        ' A DBNull value is passed to the dialog as an empty expression.
        FS.Espressione = CStr(IIf(IsDBNull(Controllo.EditValue), "", Controllo.EditValue))
        FS.AppEnv = AppEnv
        FS.ShowDialog()

        ' An empty result from the dialog leaves the control's value as it was. Otherwise
        ' preString is put in front, so with "=" an expression X becomes "=X".
        If FS.Espressione <> "" Then
            Controllo.EditValue = preString & FS.Espressione
        End If

    End Sub

    Private Sub FormulaControllo_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles FormulaControllo.DoubleClick
        ApriFormulaSintassi(Me.FormulaControllo)
    End Sub

    Private Sub FormulaCambio_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles FormulaCambio.DoubleClick
        ApriFormulaSintassi(Me.FormulaCambio)
    End Sub

    ''' <summary>
    ''' Formulas typed in the grid's cell editor are stored with a leading "=", unlike the other
    ''' formula fields.
    ''' </summary>
    Private Sub prvCurrEditor_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles prvCurrEditor.DoubleClick
        ApriFormulaSintassi(prvCurrEditor, "=")
    End Sub

    ''' <summary>
    ''' Dispatches the custom toolbar buttons. Adding 1 to prvPosRiga or prvPosCol turns the
    ''' zero-based focused position into the one-based position that the dialogs and the insert and
    ''' delete routines use.
    ''' </summary>
    Protected Overridable Sub TabelleCelle_CustomButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles Me.CustomButtonClick
        If e.Button Is btnRighe Then
            prvTabelleRigheCol = New TabelleRigheCol(AppEnv.EnvLanguage)
            prvTabelleRigheCol.AppEnv = AppEnv
            prvTabelleRigheCol.CodiceTabella = Me.CodiceTabella
            prvTabelleRigheCol.Tipo = AppDBBaseClass.TabelleRigheCol.Tipo.Riga
            prvTabelleRigheCol.TipoTabella = Me.TipoTabella
            prvTabelleRigheCol.PosizioneCorrente = prvPosRiga + 1
            prvTabelleRigheCol.Show()
        ElseIf e.Button Is btnColonne Then
            prvTabelleRigheCol = New TabelleRigheCol(AppEnv.EnvLanguage)
            prvTabelleRigheCol.AppEnv = AppEnv
            prvTabelleRigheCol.CodiceTabella = Me.CodiceTabella
            prvTabelleRigheCol.Tipo = AppDBBaseClass.TabelleRigheCol.Tipo.Colonna
            prvTabelleRigheCol.TipoTabella = Me.TipoTabella
            prvTabelleRigheCol.PosizioneCorrente = prvPosCol + 1
            prvTabelleRigheCol.Show()
        ElseIf e.Button Is btnUnioneCelle Then
            ' prvCelleUnione is handled by prvCelleUnione_DataChanged, so each new dialog assigned
            ' here raises its changes into that handler.
            prvCelleUnione = New TabelleCelleUnione(AppEnv.EnvLanguage)
            prvCelleUnione.AppEnv = AppEnv
            prvCelleUnione.CodiceTabella = Me.CodiceTabella
            prvCelleUnione.TipoTabella = Me.TipoTabella
            prvCelleUnione.Show()
        ElseIf e.Button Is btnValorizza Then

            ' With automatic calculation off, AutoCalc is turned on only for this refresh and
            ' calculation, then turned off again. With it on, the view is already current, so the
            ' table is only calculated.
            If Me.CalcoloAutomatico.EditValue = False Then
                prvVistaTab.AutoCalc = True
                AggiornaVista(True)
                prvVistaTab.CalcolaTabella(prvCelle)
                prvVistaTab.AutoCalc = False
            Else
                prvVistaTab.CalcolaTabella(prvCelle)
            End If

        End If
    End Sub

    Private Sub TabelleCelle_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DoubleClick
        ' Double-clicking the form deletes the focused row after confirmation, without the wait
        ' cursor used by the menu item.
        If MsgBox("Sei sicuro di voler eliminare la riga corrente?", MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then EliminaRighe(prvPosRiga + 1, 1)
    End Sub

    ''' <summary>
    ''' Position is one-based, so +2 inserts after the focused row. For example, focused index 4
    ''' (position 5) inserts at position 6.
    ''' </summary>
    Private Sub MIInsertRowBelow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MIInsertRowBelow.Click
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        InserisciRighe(prvPosRiga + 2, 1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub MIInsertRowAbove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MIInsertRowAbove.Click
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        InserisciRighe(prvPosRiga + 1, 1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub MIInsertColLeft_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MIInsertColLeft.Click
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        InserisciColonne(prvPosCol + 1, 1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub MIInsertColRight_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MIInsertColRight.Click
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        InserisciColonne(prvPosCol + 2, 1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub MIDeleteRow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MIDeleteRow.Click
        If MsgBox("Sei sicuro di voler eliminare la riga corrente?", MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            EliminaRighe(prvPosRiga + 1, 1)
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If
    End Sub

    Private Sub MIDeleteColumn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MIDeleteColumn.Click
        If MsgBox("Sei sicuro di voler eliminare la colonna corrente?", MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            EliminaColonne(prvPosCol + 1, 1)
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Inserts NumeroRighe rows starting at the one-based position Posizione. Existing rows from
    ''' that position on shift down, and every formula reference is remapped to match.
    ''' </summary>
    Private Sub InserisciRighe(ByVal Posizione As Integer, ByVal NumeroRighe As Integer)
        Dim MemoFocusedRowHandle As Integer
        Dim MemoFocusedColumn As DevExpress.XtraGrid.Columns.GridColumn
        ' The grid focus is saved here and put back after the data changes, so the user stays on
        ' the same cell.
        MemoFocusedRowHandle = prvVistaTabView.FocusedRowHandle
        MemoFocusedColumn = prvVistaTabView.FocusedColumn

        prvVistaTabView.GridControl.SuspendLayout()

        ' Suspends notifications on the view's working table while rows are added. EndLoadData is
        ' called after the transaction.
        prvVistaTab.prvTempTab.BeginLoadData()

        ' The view table is changed before the database transaction starts.
        prvVistaTab.InserisciRighe(Posizione, NumeroRighe)

        Try
            ' The work from here on ends with CommitTrans, or with RollbackTrans in the Catch
            ' block.
            prvCelle.BeginTrans()
            prvCelle.InsertRows(Me.CodiceTabella, Posizione, NumeroRighe)
            prvCelle.GetDataTable.AcceptChanges()

            ' The arguments are a row position and delta, then a column position and delta. The
            ' column pair 999999 and 0 moves no column, so only references at or below Posizione
            ' shift by NumeroRighe.
            prvVistaTab.RimappaFormule(Posizione, NumeroRighe, 999999, 0)
            prvCelle.UpdateFormula()

            ' Formulas stored outside the cell table that point into this table are found by the
            ' header's CodInterno, CodEntitaColl and Tipo. Each one is rewritten with the same
            ' shift and saved.
            prvTabelleCelleFormEsterne = New TabelleCelleFormEsterne(prvConn, "TabelleCelleFormEsterne", prvTesteTab.Item("CodInterno"), prvTesteTab.Item("CodEntitaColl"), prvTesteTab.Item("Tipo"))

            prvTabelleCelleFormEsterne.GetTable()
            Do While Not prvTabelleCelleFormEsterne.NoMoreRows
                prvTabelleCelleFormEsterne.Item("Formula") = prvVistaTab.AggiornaFormula(prvTabelleCelleFormEsterne.Item("Formula"), Posizione, NumeroRighe, 999999, 0)
                prvTabelleCelleFormEsterne.GetNextRow()
            Loop
            prvTabelleCelleFormEsterne.Update()

            prvRighe.InsertElements(Me.CodiceTabella, Posizione, NumeroRighe)
            ' One label is created for each column of every new row. The updated EtichettaMax is
            ' returned and written back to the header.
            prvTesteTab.Item("EtichettaMax") = prvTabelleCelleEtichette.InsertElements(CodiceTabella, AppDBBaseClass.TabelleRigheCol.Tipo.Riga, Posizione, prvTesteTab.Item("NumColonne"), prvTesteTab.Item("EtichettaMax"))
            ' Hook for derived forms. It runs inside the transaction, after the element and label
            ' records are written and before the header is saved.
            InserisciRigheExt(Posizione, NumeroRighe)
            prvTesteTab.Update()
            ' Copies the updated counts into TestaTabella, so the caller's header matches the
            ' saved one.
            TestaTabella.Item("NumRighe") = prvTesteTab.Item("NumRighe")
            TestaTabella.Item("EtichettaMax") = prvTesteTab.Item("EtichettaMax")
            prvCelle.CommitTrans()
        Catch ex As Exception
            prvCelle.RollbackTrans()
            Throw ex
        End Try

        prvVistaTabView.FocusedRowHandle = MemoFocusedRowHandle
        prvVistaTabView.FocusedColumn = MemoFocusedColumn

        prvVistaTab.prvTempTab.EndLoadData()
        ' Rebuilds the view contents from the updated prvCelle before layout resumes.
        prvVistaTab.AggiornaVista(prvCelle, False)
        prvVistaTabView.GridControl.ResumeLayout()
        VistaCellInfo = prvVistaTab.LeggiInfoCella()
        RefreshRigaCol()
    End Sub

    Protected Overridable Sub InserisciRigheExt(ByVal Posizione As Integer, ByVal NumeroRighe As Integer)

    End Sub

    ''' <summary>
    ''' Unlike row insertion, this replaces the view's working table and rebinds the grid, because
    ''' adding columns changes the table's schema.
    ''' </summary>
    Private Sub InserisciColonne(ByVal Posizione As Integer, ByVal NumeroColonne As Integer)
        Dim MemoFocusedRowHandle As Integer
        Dim MemoFocusedColumn As DevExpress.XtraGrid.Columns.GridColumn
        MemoFocusedRowHandle = prvVistaTabView.FocusedRowHandle
        MemoFocusedColumn = prvVistaTabView.FocusedColumn
        prvVistaTabView.GridControl.SuspendLayout()

        prvVistaTab.prvTempTab = New DataTable()

        prvVistaTab.InserisciColonne(Posizione, NumeroColonne)

        VistaTabGrid.DataSource = prvVistaTab.GetTable

        Try
            prvCelle.BeginTrans()
            prvCelle.InsertColumns(Me.CodiceTabella, Posizione, NumeroColonne)
            prvCelle.GetDataTable.AcceptChanges()

            ' The row pair 999999 and 0 moves no row, so only column references at or after
            ' Posizione shift by NumeroColonne.
            prvVistaTab.RimappaFormule(999999, 0, Posizione, NumeroColonne)
            prvCelle.UpdateFormula()

            prvTabelleCelleFormEsterne = New TabelleCelleFormEsterne(prvConn, "TabelleCelleFormEsterne", prvTesteTab.Item("CodInterno"), prvTesteTab.Item("CodEntitaColl"), prvTesteTab.Item("Tipo"))

            prvTabelleCelleFormEsterne.GetTable()
            Do While Not prvTabelleCelleFormEsterne.NoMoreRows
                prvTabelleCelleFormEsterne.Item("Formula") = prvVistaTab.AggiornaFormula(prvTabelleCelleFormEsterne.Item("Formula"), 999999, 0, Posizione, NumeroColonne)
                prvTabelleCelleFormEsterne.GetNextRow()
            Loop
            prvTabelleCelleFormEsterne.Update()

            prvCol.InsertElements(Me.CodiceTabella, Posizione, NumeroColonne)
            ' One label is created for each row in every new column, using the header's NumRighe.
            prvTesteTab.Item("EtichettaMax") = prvTabelleCelleEtichette.InsertElements(CodiceTabella, AppDBBaseClass.TabelleRigheCol.Tipo.Colonna, Posizione, prvTesteTab.Item("NumRighe"), prvTesteTab.Item("EtichettaMax"))
            InserisciColonneExt(Posizione, NumeroColonne)
            prvTesteTab.Update()
            TestaTabella.Item("NumColonne") = prvTesteTab.Item("NumColonne")
            TestaTabella.Item("EtichettaMax") = prvTesteTab.Item("EtichettaMax")
            prvCelle.CommitTrans()
        Catch ex As Exception
            prvCelle.RollbackTrans()
            Throw ex
        End Try
        prvVistaTabView.FocusedRowHandle = MemoFocusedRowHandle
        prvVistaTabView.FocusedColumn = MemoFocusedColumn
        prvVistaTab.AggiornaVista(prvCelle, False)
        prvVistaTabView.GridControl.ResumeLayout()
        VistaCellInfo = prvVistaTab.LeggiInfoCella()
        ' After the rebind, each visible grid column gets a new word-wrapping memo editor from
        ' this template, with no border.
        Dim MypersistentMemoEdit As New DorleMex.XtraEditors.Persistent.PersistentMemoEdit()
        MypersistentMemoEdit.BorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.NoBorder
        MypersistentMemoEdit.WordWrap = True
        MypersistentMemoEdit.Style.WordWrap = True

        For i As Integer = 0 To VistaTabGrid.GridView2.VisibleColumnCount - 1
            VistaTabGrid.GridView2.Columns(i).ColumnEdit = MypersistentMemoEdit.CreateRepositoryItem
        Next

        RefreshRigaCol()
    End Sub

    Protected Overridable Sub InserisciColonneExt(ByVal Posizione As Integer, ByVal NumeroColonne As Integer)

    End Sub
    ''' <summary>
    ''' Works like InserisciRighe with a negative delta. For example, deleting 1 row at position 5
    ''' passes -1, so references below it move up by one.
    ''' </summary>
    Private Sub EliminaRighe(ByVal Posizione As Integer, ByVal NumeroRighe As Integer)
        Dim MemoFocusedRowHandle As Integer
        Dim MemoFocusedColumn As DevExpress.XtraGrid.Columns.GridColumn
        MemoFocusedRowHandle = prvVistaTabView.FocusedRowHandle
        MemoFocusedColumn = prvVistaTabView.FocusedColumn
        prvVistaTabView.GridControl.SuspendLayout()
        prvVistaTab.prvTempTab.BeginLoadData()
        prvVistaTab.EliminaRighe(Posizione, NumeroRighe)
        Try
            prvCelle.BeginTrans()
            prvCelle.DeleteRows(Me.CodiceTabella, Posizione, NumeroRighe)
            prvCelle.GetDataTable.AcceptChanges()

            prvVistaTab.RimappaFormule(Posizione, 0 - NumeroRighe, 999999, 0)
            prvCelle.UpdateFormula()

            prvTabelleCelleFormEsterne = New TabelleCelleFormEsterne(prvConn, "TabelleCelleFormEsterne", prvTesteTab.Item("CodInterno"), prvTesteTab.Item("CodEntitaColl"), prvTesteTab.Item("Tipo"))

            prvTabelleCelleFormEsterne.GetTable()
            Do While Not prvTabelleCelleFormEsterne.NoMoreRows
                prvTabelleCelleFormEsterne.Item("Formula") = prvVistaTab.AggiornaFormula(prvTabelleCelleFormEsterne.Item("Formula"), Posizione, 0 - NumeroRighe, 999999, 0)
                prvTabelleCelleFormEsterne.GetNextRow()
            Loop
            prvTabelleCelleFormEsterne.Update()

            ' Only the row element records are removed here. The label records and EtichettaMax
            ' are left unchanged, and only NumRighe is copied back to TestaTabella.
            prvRighe.RemoveElements(Me.CodiceTabella, Posizione, NumeroRighe)
            EliminaRigheExt(Posizione, NumeroRighe)
            prvTesteTab.Update()
            TestaTabella.Item("NumRighe") = prvTesteTab.Item("NumRighe")
            prvCelle.CommitTrans()
        Catch ex As Exception
            prvCelle.RollbackTrans()
            Throw ex
        End Try
        prvVistaTabView.FocusedRowHandle = MemoFocusedRowHandle
        prvVistaTabView.FocusedColumn = MemoFocusedColumn

        prvVistaTab.prvTempTab.EndLoadData()
        prvVistaTab.AggiornaVista(prvCelle, False)
        prvVistaTabView.GridControl.ResumeLayout()
        VistaCellInfo = prvVistaTab.LeggiInfoCella()
        RefreshRigaCol()
    End Sub

    ''' <summary>
    ''' Hook for derived forms, run inside the delete transaction before the header is saved.
    ''' </summary>
    Protected Overridable Sub EliminaRigheExt(ByVal Posizione As Integer, ByVal NumeroRighe As Integer)

    End Sub

End Class
End Namespace
