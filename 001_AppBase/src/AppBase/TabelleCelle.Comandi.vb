' Drives the table cell entry form: before each data entry command it prepares default values or
' saves state, and afterwards it refreshes the table view held in prvVistaTab. A new cell added
' from the visible view takes its position from the focused grid cell. Its content type and
' decimals come from the matching row or column definition. When DefaultRow and DefaultCol are
' both above zero, most other values are copied from that existing cell. DelRiga and DelCol carry
' a deleted cell's position from the before handler to the after handler.
Imports AppDb
Imports AppWindows
Imports AppDBBaseClass
Imports AppObject
Imports AppComponents

Namespace AppBase
Partial Public Class TabelleCelle
    Inherits AppWindows.MultiplePageForm

#Region "Form Designer"
#End Region

    Private Sub TabelleCelle_BeforeExecDataEntryCommand() Handles Me.BeforeExecDataEntryCommand
        ' Defaults are filled only for a new record started while the grid view is shown. In every
        ' other case the position defaults are cleared so that a later new record starts without
        ' them.
        If OperationSelected = MultiplePageForm.Operation.NEW_RECORD And VistaTabella.Visible Then
            Dim PosRiga, PosCol As Integer
            ' Grid handles are zero based and stored positions are one based, so a focus on grid
            ' row 0 and column 2 gives PosRiga 1 and PosCol 3.
            PosRiga = prvVistaTabView.FocusedRowHandle + 1
            PosCol = prvVistaTabView.FocusedColumn.ColumnHandle + 1
            prvCelle.DefaultValues("PosRiga") = PosRiga
            prvCelle.DefaultValues("PosCol") = PosCol
            prvCelle.DefaultValues("DescCol") = DETabellaCelle.CalcColLabelFromNumber(PosCol)

            Valore1.Visible = False
            Valore2.Visible = False

            Dim row As DataRow
            Dim rows() As DataRow
            ' A row definition at this position wins. The column definition is read only when no
            ' row definition matches.
            rows = prvRighe.GetDataTable.Select("Posizione=" & PosRiga.ToString)
            If rows.Length > 0 Then
                row = rows(0)
            Else
                rows = prvCol.GetDataTable.Select("Posizione=" & PosCol.ToString)
                If rows.Length > 0 Then
                    row = rows(0)
                End If
            End If
            If Not (row Is Nothing) Then
                ' Null fields in the chosen definition fall back to the same values used when
                ' neither definition exists: type 1, "T" and -1 decimals.
                prvCelle.DefaultValues("TipoContenuto") = IIf(IsDBNull(row("TipoContenuto")), CShort(1), row("TipoContenuto"))
                prvCelle.DefaultValues("AppCambioRidDec") = IIf(IsDBNull(row("AppCambioRidDec")), "T", row("AppCambioRidDec"))
                prvCelle.DefaultValues("NumeroDecimali") = IIf(IsDBNull(row("NumeroDecimali")), -1, row("NumeroDecimali"))
            Else
                prvCelle.DefaultValues("TipoContenuto") = CShort(1)
                prvCelle.DefaultValues("AppCambioRidDec") = "T"
                prvCelle.DefaultValues("NumeroDecimali") = -1
            End If

            NuovoDaVistaTab = True

            ' Copying from the cell at DefaultRow and DefaultCol overrides the row or column
            ' defaults set above. When no cell exists there, those defaults stay.
            If DefaultCol > 0 And DefaultRow > 0 Then
                Dim defCelle() As DataRow = prvCelle.GetDataTable.Select("PosRiga=" & DefaultRow.ToString & " And PosCol=" & DefaultCol.ToString)
                If defCelle.Length > 0 Then
                    prvCelle.DefaultValues("TipoContenuto") = defCelle(0)("TipoContenuto")
                    prvCelle.DefaultValues("Valore1") = defCelle(0)("Valore1")
                    prvCelle.DefaultValues("Valore2") = defCelle(0)("Valore2")
                    prvCelle.DefaultValues("Contenuto") = defCelle(0)("Contenuto")
                    prvCelle.DefaultValues("Formula") = defCelle(0)("Formula")
                    prvCelle.DefaultValues("FormulaControllo") = defCelle(0)("FormulaControllo")
                    prvCelle.DefaultValues("FormulaCambio") = defCelle(0)("FormulaCambio")
                    prvCelle.DefaultValues("AppCambioRidDec") = defCelle(0)("AppCambioRidDec")
                    prvCelle.DefaultValues("NumeroDecimali") = defCelle(0)("NumeroDecimali")
                    prvCelle.DefaultValues("CodStile") = defCelle(0)("CodStile")
                    prvCelle.DefaultValues("Allineamento") = defCelle(0)("Allineamento")
                    prvCelle.DefaultValues("Bordo") = defCelle(0)("Bordo")
                End If
            End If
        Else
            ' Nulls replace the values from an earlier new record, so a record started outside the
            ' grid view gets no stale position.
            prvCelle.DefaultValues("PosRiga") = System.DBNull.Value
            prvCelle.DefaultValues("PosCol") = System.DBNull.Value
            prvCelle.DefaultValues("DescCol") = System.DBNull.Value
            NuovoDaVistaTab = False
        End If

        If OperationSelected = MultiplePageForm.Operation.SAVE_RECORD Then
            ' A type 1 cell saved without a translation code takes the default one from the table
            ' header.
            If prvCelle("TipoContenuto") = 1 And IsDBNull(prvCelle("CodTraduzione")) Then
                prvCelle("CodTraduzione") = prvTesteTab("TraduzioneDefault")
            End If
            ' PValore1 is refreshed only when Valore1 is set and has changed. A row with no
            ' original version, or whose original Valore1 is null, also counts as changed. With an
            ' original of 5, a current 5 leaves PValore1 alone, while a current 7 copies 7.
            If Not (IsDBNull(prvCelle("Valore1")) OrElse (prvCelle.GetCurrentRow.HasVersion(DataRowVersion.Original) AndAlso Not IsDBNull(prvCelle("Valore1", DataRowVersion.Original)) AndAlso Not prvCelle("Valore1") <> prvCelle("Valore1", DataRowVersion.Original))) Then
                prvCelle("PValore1") = prvCelle("Valore1")
            End If
        End If

        If OperationSelected = MultiplePageForm.Operation.DELETE_RECORD Then
            ' The position is read before the delete runs, because the current row is gone once
            ' the after handler reads DelRiga and DelCol.
            DelRiga = prvCelle("PosRiga")
            DelCol = prvCelle("PosCol")
        End If

    End Sub

    ''' <summary>
    ''' After a cell is saved or deleted the formulas that read it are calculated again and the
    ''' view shows the table as it now is, a deleted cell emptied. A cell written in the view is
    ''' shown again by the view's own editor handlers.
    ''' </summary>
    Private Sub TabelleCelle_AfterExecDataEntryCommand() Handles Me.AfterExecDataEntryCommand
        Select Case OperationSelected
            Case MultiplePageForm.Operation.SAVE_RECORD
                prvVistaTab.PopTempCellValue(prvCelle("PosRiga"), prvCelle("PosCol"))
            Case MultiplePageForm.Operation.DELETE_RECORD
                ' For a deleted cell the pending value is dropped and the cell's value is
                ' recomputed at its position. A save only drops the pending value.
                prvVistaTab.PopTempCellValue(DelRiga, DelCol)
                prvVistaTab.AggiornaValoreCella(DelRiga, DelCol)
            Case MultiplePageForm.Operation.NEW_RECORD
                ' A new cell shows its own borders, not those of the cell shown before.
                MostraBordo()
                Exit Sub
            Case Else
                Exit Sub
        End Select
        If prvEditorStatus = 1 Then Exit Sub
        ' The whole view is rebuilt, and then the info for the current cell is read again so
        ' VistaCellInfo matches the rebuilt data. Invalidate then forces the grid to repaint.
        AggiornaVista()
        VistaCellInfo = prvVistaTab.LeggiInfoCella()
        prvVistaTabView.Invalidate()
    End Sub

    Protected Overridable Sub LocCmdToolBar_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles LocCmdToolBar.ButtonClick
        If e.Button.Equals(PropRighe) Then
            ' Each click makes a new window and replaces the reference held in prvTabelleRigheCol.
            ' The current position is passed one based, like PosRiga in the before handler.
            prvTabelleRigheCol = New TabelleRigheCol
            prvTabelleRigheCol.AppEnv = Me.AppEnv
            prvTabelleRigheCol.CodiceTabella = CodiceTabella
            prvTabelleRigheCol.Tipo = AppDBBaseClass.TabelleRigheCol.Tipo.Riga
            prvTabelleRigheCol.TipoTabella = TipoTabella
            prvTabelleRigheCol.PosizioneCorrente = prvPosRiga + 1
            prvTabelleRigheCol.Show()
        End If

        If e.Button.Equals(PropColonne) Then
            prvTabelleRigheCol = New TabelleRigheCol
            prvTabelleRigheCol.AppEnv = Me.AppEnv
            prvTabelleRigheCol.CodiceTabella = CodiceTabella
            prvTabelleRigheCol.Tipo = AppDBBaseClass.TabelleRigheCol.Tipo.Colonna
            prvTabelleRigheCol.TipoTabella = TipoTabella
            prvTabelleRigheCol.PosizioneCorrente = prvPosCol + 1
            prvTabelleRigheCol.Show()
        End If

        If e.Button.Equals(ValorizzaTabelle) Then
            ' The whole table is calculated from the current cell rows in prvCelle.
            prvVistaTab.CalcolaTabella(prvCelle)
        End If

        If e.Button.Equals(CelleUnione) Then
            ' The merge window is built with the environment language and gets the same table code
            ' and type as this form.
            prvCelleUnione = New TabelleCelleUnione(AppEnv.EnvLanguage)
            prvCelleUnione.AppEnv = Me.AppEnv
            prvCelleUnione.CodiceTabella = Me.CodiceTabella
            prvCelleUnione.TipoTabella = TipoTabella
            prvCelleUnione.Show()
        End If
    End Sub

End Class
End Namespace
