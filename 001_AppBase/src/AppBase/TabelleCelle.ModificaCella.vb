' This partial form edits the cells of a table shown in a grid. The in-cell editor text is
' converted to and from the fields of the current cell row (TipoContenuto, Contenuto, Valore1,
' Formula). The detail controls write border bits, formula and content type back to that same row.
' Every handler works on prvCelle's current row, so the record shown must be the one being
' changed. When the editor closes, SaveCellContent runs first, then the data-entry status is set
' and the view refreshed. Double clicks on headers open the row/column dialog, whose DataChanged
' event is merged into the local row and column tables and redrawn.
Imports AppComponents
Imports AppWindows
Imports AppDBBaseClass
Imports AppDb
Imports System.Math
Imports System.ComponentModel
Imports DevExpress.XtraGrid.Views.Grid
Imports DorleMex.XtraEditors
Imports System.Data.SqlClient
Imports DevExpress.XtraGrid.Views.Base

Namespace AppBase
Partial Public Class TabelleCelle
    Inherits MultiplePageForm


#Region "Campi privati"



    'Tipo di contenuto della cella probabilmente modificato attraverso la formula
#End Region

#Region "Controlli"
#End Region

#Region "Dichiarazioni"

#End Region

#Region "resource"
#End Region

#Region "Funzioni private"

    ''' <summary>
    ''' Builds the editor text as the inverse of SaveCellContent. A cell with a formula shows "="
    ''' plus the formula. Otherwise type 1 shows Contenuto and types 2 and 3 show Valore1, with
    ''' DBNull shown as "". For example, Formula "X" gives "=X". Any other TipoContenuto leaves
    ''' OutStr unset, so Nothing is returned.
    ''' </summary>
    Private Function ReadCellContent() As String
        '*******************************************************
        'Funzione che legge il dato nella cella corrente e 
        'determina il corrispondete testo
        'che viene poi visualizzato nella riga editor
        '********************************************************
        Dim OutStr As String

        Select Case prvCelle.Item("TipoContenuto")
            Case 1
                ' OrElse short-circuits, so the comparison with "" only runs when Formula holds a
                ' real value and not DBNull.
                If IsDBNull(prvCelle.Item("Formula")) OrElse prvCelle.Item("Formula") = "" Then
                    OutStr = IIf(IsDBNull(prvCelle.Item("Contenuto")), "", prvCelle.Item("Contenuto"))
                Else
                    OutStr = "=" & IIf(IsDBNull(prvCelle.Item("Formula")), "", prvCelle.Item("Formula"))
                End If
            Case 2, 3
                If IsDBNull(prvCelle.Item("Formula")) OrElse prvCelle.Item("Formula") = "" Then
                    ' Valore1 goes through ToString, so a numeric value appears in the editor in
                    ' the format of the current culture.
                    OutStr = IIf(IsDBNull(prvCelle.Item("Valore1")), "", prvCelle.Item("Valore1").ToString)
                Else
                    'Ho solo una formula a cui far riferimento
                    OutStr = "=" & IIf(IsDBNull(prvCelle.Item("Formula")), "", prvCelle.Item("Formula"))
                End If
        End Select

        Return OutStr

    End Function


    ''' <summary>
    ''' The first character decides how the text is stored: "'" forces text, "=" stores a formula
    ''' typed by DetTipoFormula, "£" forces a number, and anything else becomes a number if
    ''' IsNumeric and text otherwise. It returns False only for an undetermined formula or a
    ''' non-numeric "£" text, and in both cases the row is left untouched. str must not be empty,
    ''' because Chars(0) throws on "". The caller here checks for that first.
    ''' </summary>
    Private Function SaveCellContent(ByRef str As String) As Boolean
        '*******************************************************
        'Funzione che assegna il contenuto nella cella corrente 
        'in base al valore presente nella stringa
        '9 gennaio 2008
        '********************************************************

        Dim Esiste As Boolean = True
        Select Case str.Chars(0)
            Case "'"
                ' "'abc" stores "abc" as text and clears all three formula fields, so
                ' ReadCellContent shows the plain text again.
                prvCelle.Item("TipoContenuto") = 1
                prvCelle.Item("Contenuto") = str.Substring(1)
                prvCelle.Item("Formula") = ""
                prvCelle.Item("FormulaControllo") = ""
                prvCelle.Item("FormulaCambio") = ""


            Case "="
                ' The formula is passed without its "=". Only TipoContenuto and Formula change;
                ' Contenuto, Valore1 and the other formula fields keep their values.
                Select Case prvVistaTab.DetTipoFormula(str.Substring(1))
                    Case AppObject.TipoFormula.Stringa
                        prvCelle.Item("TipoContenuto") = 1
                    Case AppObject.TipoFormula.Numero
                        prvCelle.Item("TipoContenuto") = 3
                    Case Else
                        Esiste = False
                        ' The jump skips the Formula assignment, so a formula of undetermined type
                        ' changes nothing in the row.
                        GoTo End_Label
                End Select

                prvCelle.Item("Formula") = str.Substring(1)


            Case "£"
                ' "£100" sets type 3 with Valore1 "100". "£abc" fails and writes nothing.
                If IsNumeric(str.Substring(1)) Then
                    prvCelle.Item("TipoContenuto") = 3
                    prvCelle.Item("Valore1") = str.Substring(1)
                    prvCelle.Item("Formula") = ""
                Else
                    Esiste = False

                End If
            Case Else
                If IsNumeric(str) Then
                    ' A number typed into a type 2 cell keeps type 2, while any other type, or
                    ' DBNull, becomes 3. For example, "42" in a type 1 cell gives type 3 with
                    ' Valore1 42.
                    If IsDBNull(prvCelle.Item("TipoContenuto")) OrElse prvCelle.Item("TipoContenuto") <> 2 Then prvCelle.Item("TipoContenuto") = 3
                    prvCelle.Item("Valore1") = str
                    prvCelle.Item("Formula") = ""
                Else
                    ' Plain text switches the cell to type 1 and clears Formula, but leaves
                    ' Valore1 as it was.
                    prvCelle.Item("TipoContenuto") = 1
                    prvCelle.Item("Contenuto") = str
                    prvCelle.Item("Formula") = ""
                End If
        End Select


End_Label:
        Return Esiste
    End Function

#End Region

#Region "Funzioni di gestione del testata"

    Private Sub MemoEdit1_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MemoEdit1.VisibleChanged

    End Sub

    Private Sub MemoEdit1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MemoEdit1.KeyDown

    End Sub

    Private Sub PrimaDivisa_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Only the change to checked acts. The view switches to first-currency amounts and is rebuilt
    ''' from prvCelle between BeginUpdate and EndUpdate, so the grid repaints once rather than for
    ''' each cell.
    ''' </summary>
    Private Sub PrimaDivisa_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        If PrimaDivisa.CheckState = CheckState.Checked Then
            prvVistaTab.TipoImporto = AppObject.Analizzatore.TipiImporto.PRIMA_DIVISA

            prvVistaTabView.BeginUpdate()
            prvVistaTab.AggiornaVista(prvCelle)
            prvVistaTabView.EndUpdate()
        End If

    End Sub

    ''' <summary>
    ''' Same as the first-currency handler, but it switches the rebuilt view to second-currency
    ''' amounts.
    ''' </summary>
    Private Sub SecondaDivisa_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        If SecondaDivisa.CheckState = CheckState.Checked Then
            prvVistaTab.TipoImporto = AppObject.Analizzatore.TipiImporto.SECONDA_DIVISA
            prvVistaTabView.BeginUpdate()
            prvVistaTab.AggiornaVista(prvCelle)
            prvVistaTabView.EndUpdate()
        End If

    End Sub

    ''' <summary>
    ''' Runs when the in-cell editor closes, for example after Enter in prvCurrEditor_KeyDown. On a
    ''' failed save it shows ErrorMsg1 and returns before prvEditorStatus, the view refresh and the
    ''' BehaviorOptions change, so the row keeps its previous content.
    ''' </summary>
    Private Sub prvVistaTabView_HiddenEditor(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Concatenating with "" turns DBNull into "", so both Nothing and DBNull count as an empty
        ' editor.
        If Not prvCurrEditor.EditValue Is Nothing AndAlso prvCurrEditor.EditValue & "" <> "" Then


            If SaveCellContent(prvCurrEditor.EditValue) Then
                SetDataEntryStatus(Operation.SAVE_RECORD)
            Else
                MsgBox(CStr(ResourceMgr.GetObject("ErrorMsg1")), vbCritical)
                Exit Sub
            End If
        Else
            ' An empty editor value does not touch the cell; the edit is undone.
            SetDataEntryStatus(Operation.UNDO_RECORD)

        End If

        ' Reached only after a successful save or an undo.
        prvEditorStatus = 0

        AggiornaVista()

        'Inibisce il disegno del controllo editor all'interno della cella
        VistaTabGrid.GridView2.BehaviorOptions = VistaTabGrid.GridView2.BehaviorOptions And Not CType(16, BehaviorOptionsFlags)
    End Sub


#End Region

#Region "Gestione eventi"

    Private Sub prvCurrEditor_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles prvCurrEditor.Validated

    End Sub

    Private Sub prvCurrEditor_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles prvCurrEditor.Validating

    End Sub


    ''' <summary>
    ''' Rejects any character that is not a letter by cancelling validation, which keeps the focus
    ''' in DescCol. Nothing is written when there is no current cell row. An empty text skips the
    ''' loop and writes 0 to PosCol.
    ''' </summary>
    Private Sub DescCol_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles DescCol.Validating
        'Verifico che la stringa inserita per la colonna sia nella forma A, AA, AB, AC 


        Dim ValCol As Integer
        If prvCelle.GetCurrentRow Is Nothing Then Exit Sub
        Dim str As String = DescCol.EditValue
        For k As Integer = 0 To str.Length - 1
            If Not Char.IsLetter(str.Chars(k)) Then
                MsgBox(CStr(ResourceMgr.GetObject("ErrorMsg2")), vbCritical)
                e.Cancel = True
                Exit For
            Else
                ' Letters are read as the view's column headings count them, the first letter
                ' the highest digit and A worth 1: "B" gives 2, "AA" 1*26 + 1 = 27 and "AB" 28.
                ValCol = ValCol * 26 + (Asc(Char.ToUpper(str.Chars(k))) - 64)
            End If
        Next

        prvCelle.Item("PosCol") = ValCol

    End Sub

    ''' <summary>
    ''' Repaints the grid during a window move, but only while the table view is visible.
    ''' </summary>
    Private Sub TabelleCelle_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LocationChanged
        'Durante lo spostamento della finestra verificare che non venga visualizzato nessun controllo

        If VistaTabella.Visible Then VistaTabGrid.ListDataGrid.Invalidate()

    End Sub

    ''' <summary>
    ''' Button 0 opens TabelleCelleTestoTrad for the current cell, passing the table type and code,
    ''' the row and column position and the default translation code. Show is modeless, so this form
    ''' stays usable while it is open. Any other button only shows a message box.
    ''' </summary>
    Private Sub Contenuto_ButtonClick(ByVal sender As Object, ByVal e As DorleMex.XtraEditors.Controls.ButtonClickEventArgs) Handles Contenuto.ButtonClick

        If e.Button = 0 Then
            'Apertura di una nuova videata per la formattazione del tipo di contenuto delle celle
            CelleTrad = New TabelleCelleTestoTrad(AppEnv.EnvLanguage)
            CelleTrad.AppEnv = AppEnv
            CelleTrad.TipoTabella = TipoTabella
            CelleTrad.CodiceTabella = CodiceTabella
            CelleTrad.Riga = prvCelle.Item("PosRiga")
            CelleTrad.Col = prvCelle.Item("PosCol")
            CelleTrad.CodTradPredef = CodTraduzione

            CelleTrad.Show()

        Else
            MsgBox("Espressione")
        End If
    End Sub

    Private Sub prvCurrEditor_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles prvCurrEditor.KeyDown

        ' Enter without Shift closes the editor, which raises HiddenEditor and saves the cell.
        ' e.Handled keeps the key from reaching the memo, while Shift+Enter passes through to it.
        If e.KeyCode = Keys.Enter And Not e.Shift Then
            e.Handled = True
            prvVistaTabView.HideEditor()
        End If

    End Sub

    Private Sub prvVistaTabView_TopRowChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles prvVistaTabView.TopRowChanged
        ' Cleared whenever the first visible row changes, so nothing gathered for the previous
        ' scroll position is kept.
        CelleUnioneRect.Clear()
    End Sub

    ''' <summary>
    ''' Mirrors a change made in the row/column dialog into prvCol or prvRighe, matching rows by
    ''' Posizione. A Row of Nothing means the definition was deleted. Afterwards only the affected
    ''' column or row of the view is rebuilt, and the grid is repainted.
    ''' </summary>
    Private Sub prvTabelleRigheCol_DataChanged(ByRef Row As System.Data.DataRow, ByVal Tipo As AppDBBaseClass.TabelleRigheCol.Tipo, ByVal Posizione As Integer) Handles prvTabelleRigheCol.DataChanged
        Dim Obj As AppDBBaseClass.TabelleRigheCol
        Dim DatiRighe() As DataRow

        'Aggiornamento delle informazioni sulle colonne o sulle righe
        If Tipo = AppDBBaseClass.TabelleRigheCol.Tipo.Colonna Then
            Obj = prvCol
        Else
            Obj = prvRighe
        End If

        ' The filter is built from an integer, so it needs no quoting. Only the first match is
        ' used. A deletion expects a local row to exist at this position.
        DatiRighe = Obj.GetDataTable.Select("Posizione=" & Posizione.ToString)
        If Row Is Nothing Then
            'Dato eliminato
            DatiRighe(0).Delete()
            DatiRighe(0).AcceptChanges()
        Else
            ' When there is no local row yet, a new one is built with the key fields Codice, Tipo
            ' and Posizione copied from the dialog row. It stays Detached until it is added below.
            If DatiRighe.Length = 0 Then
                ReDim DatiRighe(0)
                DatiRighe(0) = Obj.GetDataTable.NewRow
                DatiRighe(0).Item("Codice") = Row.Item("Codice")
                DatiRighe(0).Item("Tipo") = Row.Item("Tipo")
                DatiRighe(0).Item("Posizione") = Row.Item("Posizione")
            End If
            DatiRighe(0).Item("CodStile") = Row.Item("CodStile")
            DatiRighe(0).Item("Dimensione") = Row.Item("Dimensione")
            DatiRighe(0).Item("NumeroDecimali") = Row.Item("NumeroDecimali")
            DatiRighe(0).Item("Sezione") = Row.Item("Sezione")
            DatiRighe(0).Item("TipoVisibilita") = Row.Item("TipoVisibilita")
            DatiRighe(0).Item("TipoContenuto") = Row.Item("TipoContenuto")
            DatiRighe(0).Item("IndiceOrdinamento") = Row.Item("IndiceOrdinamento")
            DatiRighe(0).Item("AppCambioRidDec") = Row.Item("AppCambioRidDec")
            DatiRighe(0).Item("Bordo") = Row.Item("Bordo")
            DatiRighe(0).Item("Allineamento") = Row.Item("Allineamento")

            ' NewRow leaves the row Detached, so only a newly built row is added here. An existing
            ' row has already been updated in place.
            If DatiRighe(0).RowState = DataRowState.Detached Then
                Obj.GetDataTable.Rows.Add(DatiRighe(0))
            End If

            ' AcceptChanges marks the mirrored row Unchanged, so the local table records no
            ' pending change for it.
            DatiRighe(0).AcceptChanges()
        End If

        If Tipo = AppDBBaseClass.TabelleRigheCol.Tipo.Colonna Then
            prvVistaTab.AggiornaVistaColonna(Posizione)
        Else
            prvVistaTab.AggiornaVistaRiga(Posizione)
        End If

        VistaTabGrid.GridView2.Invalidate()


    End Sub


    ''' <summary>
    ''' The border boxes show the Bordo of the current cell, as the Validated handlers below write
    ''' it: a side without its high bit (4096, 8192, 16384, 32768) is empty, else "T" with its low
    ''' bit (1, 2, 4, 8) and "F" without.
    ''' </summary>
    Private Sub MostraBordo()
        If prvCelle.GetCurrentRow Is Nothing OrElse prvCelle.GetCurrentRow.RowState = DataRowState.Deleted Then Exit Sub
        Dim Bordo As Integer = IIf(IsDBNull(prvCelle.Item("Bordo")), 0, prvCelle.Item("Bordo"))
        Dim Lati() As DorleMex.XtraEditors.CheckEdit = {BordoLatoUp, BordoLatoSx, BordoLatoDw, BordoLatoDx}
        For i As Integer = 0 To 3
            ' Bit 4096 shifted by i tests the side's high bit, and 1 shifted by i tests its low
            ' bit. For i = 1, Bordo 8192 gives "F" on the left box and 8194 gives "T".
            Lati(i).EditValue = IIf((Bordo And (4096 << i)) = 0, DBNull.Value, IIf((Bordo And (1 << i)) = 0, "F", "T"))
        Next
    End Sub

    'La checkbox deve reagire all'evento validate anzichè checkchange
    Private Sub BordoLatoUp_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles BordoLatoUp.Validated
        ' Top side, bits 4096 and 1 (4097 = 4096 + 1). Empty clears both, "T" sets both and "F"
        ' sets only 4096. For example, Bordo 0 with "F" gives 4096, and then "T" gives 4097.
        ' MostraBordo reads back the same three states.
        Dim Bordo As Integer
        ' Under Mono closing the form validates the hidden editors too; with no cell there is nothing to write.
        If prvCelle.GetCurrentRow Is Nothing Then Exit Sub

        If IsDBNull(prvCelle.Item("Bordo")) Then
            Bordo = 0
        Else
            Bordo = prvCelle.Item("Bordo")
        End If

        If IsDBNull(BordoLatoUp.EditValue) OrElse BordoLatoUp.EditValue Is Nothing Then
            prvCelle.Item("Bordo") = Bordo And Not 4097L
        ElseIf BordoLatoUp.EditValue = "T" Then
            prvCelle.Item("Bordo") = Bordo Or 4097L

        Else
            prvCelle.Item("Bordo") = (Bordo Or 4096L) And Not 1L

        End If
    End Sub

    'La checkbox deve reagire all'evento validate anzichè checkchange
    Private Sub BordoLatoSx_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles BordoLatoSx.Validated
        ' Left side, bits 8192 and 2 (8194). On Bordo 4097, "T" gives 12291 and "F" gives 12289.
        Dim Bordo As Integer
        If prvCelle.GetCurrentRow Is Nothing Then Exit Sub

        If IsDBNull(prvCelle.Item("Bordo")) Then
            Bordo = 0
        Else
            Bordo = prvCelle.Item("Bordo")
        End If

        If IsDBNull(BordoLatoSx.EditValue) OrElse BordoLatoSx.EditValue Is Nothing Then
            prvCelle.Item("Bordo") = Bordo And Not 8194L
        ElseIf BordoLatoSx.EditValue = "T" Then
            prvCelle.Item("Bordo") = Bordo Or 8194L

        Else
            prvCelle.Item("Bordo") = (Bordo Or 8192L) And Not 2L

        End If

    End Sub

    ''' <summary>
    ''' Bottom side, bits 16384 and 4 (16388). For example, "T" on Bordo 4097 gives 20485, and
    ''' clearing it returns 4097.
    ''' </summary>
    Private Sub BordoLatoDw_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles BordoLatoDw.Validated
        Dim Bordo As Integer
        If prvCelle.GetCurrentRow Is Nothing Then Exit Sub

        If IsDBNull(prvCelle.Item("Bordo")) Then
            Bordo = 0
        Else
            Bordo = prvCelle.Item("Bordo")
        End If

        If IsDBNull(BordoLatoDw.EditValue) OrElse BordoLatoDw.EditValue Is Nothing Then
            prvCelle.Item("Bordo") = Bordo And Not 16388L
        ElseIf BordoLatoDw.EditValue = "T" Then
            prvCelle.Item("Bordo") = Bordo Or 16388L

        Else
            prvCelle.Item("Bordo") = (Bordo Or 16384L) And Not 4L
        End If

    End Sub

    ''' <summary>
    ''' Right side, bits 32768 and 8 (32776). "F" on Bordo 0 gives 32768, and "T" then gives 32776.
    ''' </summary>
    Private Sub BordoLatoDx_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles BordoLatoDx.Validated
        Dim Bordo As Integer
        If prvCelle.GetCurrentRow Is Nothing Then Exit Sub

        If IsDBNull(prvCelle.Item("Bordo")) Then
            Bordo = 0
        Else
            Bordo = prvCelle.Item("Bordo")
        End If

        If IsDBNull(BordoLatoDx.EditValue) OrElse BordoLatoDx.EditValue Is Nothing Then
            prvCelle.Item("Bordo") = Bordo And Not 32776L
        ElseIf BordoLatoDx.EditValue = "T" Then
            prvCelle.Item("Bordo") = Bordo Or 32776L

        Else
            prvCelle.Item("Bordo") = (Bordo Or 32768L) And Not 8L

        End If

    End Sub


    ''' <summary>
    ''' Draws every column header itself as a plain button, with the caption in bold for the focused
    ''' column and regular for the others. e.Handled stops the grid's own header drawing. With no
    ''' focused column the handler returns early and default drawing is used.
    ''' </summary>
    Private Sub prvVistaTabView_CustomDrawColumnHeader(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.ColumnHeaderCustomDrawEventArgs) Handles prvVistaTabView.CustomDrawColumnHeader
        Dim drawArgs As DevExpress.XtraGrid.Drawing.DrawButtonArgs
        Dim fnt As Font

        If CType(sender, GridView).FocusedColumn Is Nothing Then Exit Sub

        If e.Column.Equals(CType(sender, GridView).FocusedColumn) Then
            fnt = New Font(e.Style.Font.FontFamily, e.Style.Font.Size, FontStyle.Bold)
        Else
            fnt = New Font(e.Style.Font.FontFamily, e.Style.Font.Size, FontStyle.Regular)

        End If

        drawArgs = New DevExpress.XtraGrid.Drawing.DrawButtonArgs(e)

        drawArgs.HotTracked = False
        drawArgs.Down = False
        drawArgs.XP = CType(sender, GridView).GridControl.CanUseTheme
        DevExpress.XtraGrid.Drawing.GridDrawing.DrawButton(drawArgs, drawArgs.Bounds)
        ' The caption is drawn in black at the top-left corner of the header bounds.
        e.Graphics.DrawString(e.Column.Caption, fnt, New SolidBrush(Color.Black), e.Bounds.X, e.Bounds.Y)
        e.Handled = True
    End Sub


    ''' <summary>
    ''' DoubleClick carries no coordinates, so the hit test uses the point saved by
    ''' prvVistaTabView_MouseDown. Assigning a new dialog to prvTabelleRigheCol binds its
    ''' DataChanged event to prvTabelleRigheCol_DataChanged.
    ''' </summary>
    Private Sub prvVistaTabView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles prvVistaTabView.DoubleClick
        Dim hitInfo As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo
        'Le modalità di avvio dipendono da quanto premuto. E' stata premuto con Row=0 allora editing singola colonna 
        hitInfo = prvVistaTabView.CalcHitInfo(CurrMousePos)

        If hitInfo.InColumn Then

            prvTabelleRigheCol = New TabelleRigheCol
            prvTabelleRigheCol.AppEnv = AppEnv
            prvTabelleRigheCol.CodiceTabella = CodiceTabella
            prvTabelleRigheCol.Tipo = AppDBBaseClass.TabelleRigheCol.Tipo.Colonna
            prvTabelleRigheCol.TipoTabella = TipoTabella
            ' Positions are 1-based. The third column, with AbsoluteIndex 2, opens position 3.
            prvTabelleRigheCol.PosizioneCorrente = hitInfo.Column.AbsoluteIndex + 1

            prvTabelleRigheCol.ShowDialog()
        End If

        ' A hit in the row area outside any cell, such as the row indicator, opens the dialog for
        ' that row. RowHandle 0 becomes position 1.
        If hitInfo.InRow And Not hitInfo.InRowCell Then

            prvTabelleRigheCol = New TabelleRigheCol
            prvTabelleRigheCol.AppEnv = AppEnv
            prvTabelleRigheCol.CodiceTabella = CodiceTabella
            prvTabelleRigheCol.Tipo = AppDBBaseClass.TabelleRigheCol.Tipo.Riga
            prvTabelleRigheCol.TipoTabella = TipoTabella
            prvTabelleRigheCol.PosizioneCorrente = hitInfo.RowHandle + 1
            prvTabelleRigheCol.ShowDialog()


        End If
    End Sub

    Private Sub prvVistaTabView_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles prvVistaTabView.MouseDown
        ' Saved here because the DoubleClick handler needs the point and its event arguments do
        ' not carry one.
        CurrMousePos.X = e.X
        CurrMousePos.Y = e.Y

    End Sub

    ''' <summary>
    ''' prvTipoContenuto starts from the lookup value, so a formula that does not change keeps the
    ''' current type. A new non-empty formula is typed by DetTipoFormula as 1 for Stringa or 3 for
    ''' Numero. An Indeterminata formula cancels validation, which keeps the focus in Formula, and
    ''' Formula_Validated then does not run.
    ''' </summary>
    Private Sub Formula_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Formula.Validating
        Dim TipoFormula As AppObject.TipoFormula
        Dim MF As MemoEdit
        prvTipoContenuto = TipoContenuto.Properties.LookUpData.KeyValue


        ' With DataEntryStatus -1 or while undoing, the formula is not analysed.
        If DataEntryStatus = -1 Or OperationSelected = Operation.UNDO_RECORD Then



        ElseIf Formula.EditValue & "" <> "" AndAlso Formula.EditValue & "" <> prvCelle.Item("Formula") & "" Then


            Dim str As String

            MF = Formula

            str = MF.EditValue


            TipoFormula = prvVistaTab.DetTipoFormula(str)
            MF.EditValue = str

            Select Case TipoFormula
                Case AppObject.TipoFormula.Stringa
                    prvTipoContenuto = 1
                Case AppObject.TipoFormula.Numero
                    prvTipoContenuto = 3
                Case AppObject.TipoFormula.Indeterminata
                    e.Cancel = True
            End Select

        End If


    End Sub


    ''' <summary>
    ''' Writes the type chosen in Formula_Validating only when it differs from the row's current
    ''' type. The CurrencyManager refresh then makes the TipoContenuto lookup show the new value
    ''' before MostraCampoPerTipo switches which fields are visible.
    ''' </summary>
    Private Sub Formula_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Formula.Validated

        If DataEntryStatus = -1 Or OperationSelected = Operation.UNDO_RECORD Then

        ElseIf Formula.EditValue & "" <> "" AndAlso prvCelle.Item("TipoContenuto") <> prvTipoContenuto Then

            prvCelle.Item("TipoContenuto") = prvTipoContenuto
            CType(TipoContenuto.BindingManager, CurrencyManager).Refresh()
            MostraCampoPerTipo()

        End If
    End Sub

    ''' <summary>
    ''' Shows the content field of the current cell's type: the text for type 1, the value for type
    ''' 2, and the values of both currencies for type 3.
    ''' </summary>
    Private Sub MostraCampoPerTipo()
        ' An empty lookup counts as type 1, so the text field is shown. For example, type 2 shows
        ' only Valore1, and type 3 shows Valore1 and Valore2.
        Dim Tipo As Integer = 1
        If Not IsDBNull(TipoContenuto.EditValue) AndAlso Not TipoContenuto.EditValue Is Nothing Then Tipo = TipoContenuto.EditValue
        Contenuto.Visible = Tipo = 1
        Valore1.Visible = Tipo <> 1
        Valore2.Visible = Tipo = 3
    End Sub

    ''' <summary>
    ''' Handles three events so the visible fields follow the lookup whether the value changes, the
    ''' drop-down closes or the control is validated.
    ''' </summary>
    Private Sub TipoContenuto_EditValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TipoContenuto.EditValueChanged, TipoContenuto.CloseUp, TipoContenuto.Validated
        MostraCampoPerTipo()
    End Sub

#End Region

End Class
End Namespace
