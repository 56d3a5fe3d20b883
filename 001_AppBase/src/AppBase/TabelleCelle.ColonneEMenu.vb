' Part of the table-of-cells form: it deletes grid columns, handles several context-menu and
' toolbar actions, and fills mapped cells with balance-sheet amounts. Column deletion first
' rebuilds the in-memory view, then changes the cells, the formulas, the column conditions and the
' table header inside one transaction on prvCelle, then refreshes the grid. The other handlers
' share prvVistaTab, prvCelle and prvVistaTabView with it. They switch highlight modes and
' automatic calculation, store or clear the default cell values, and copy XBRL-mapped amounts into
' formula cells before recalculating.
Imports System.Data.OleDb
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports System.ComponentModel
Imports DorleMex.XtraEditors.Repository
Imports DevExpress.XtraGrid.Views.Base
Imports AppDbLocal
Imports AppObject
Imports AppDb
Imports AppDBBaseClass
Imports AppWindows
Imports DorleMex.XtraEditors
Imports DorleMex.XtraEditors.Persistent

Imports DorleMex.XtraEditors.Controls
Imports AppComponents
Imports DocumentManager
Imports System.Drawing.Text
Imports MathFunctions
Imports System.Math
Imports ImpExpData
Imports HtmlAgilityPack

Namespace AppBase
Partial Public Class TabelleCelle
    Inherits AppWindows.MultiplePageForm

#Region "Dichiarazione variabili e costanti"

#Region "Variabili interne"

#End Region

#Region "Variabili pubbliche"

#End Region

#End Region

    'Dichiarazione controlli

#Region "Definizione Controlli"

    ''' <summary>
    ''' Removes NumeroColonne columns starting at Posizione, from the view first and then from the
    ''' stored data. The focused row and column are captured first so they can be restored after the
    ''' grid is rebound.
    ''' </summary>
    Private Sub EliminaColonne(ByVal Posizione As Integer, ByVal NumeroColonne As Integer)

        Dim RigaCorrente As Integer = prvVistaTabView.FocusedRowHandle
        Dim ColonnaCorrente As DevExpress.XtraGrid.Columns.GridColumn = prvVistaTabView.FocusedColumn

        prvVistaTabView.GridControl.SuspendLayout()
        prvVistaTab.prvTempTab.BeginLoadData()
        ' The view's temporary table is replaced with an empty one before prvVistaTab drops the
        ' columns, and the grid is then rebound to whatever GetTable returns.
        prvVistaTab.prvTempTab = New DataTable
        prvVistaTab.EliminaColonne(Posizione, NumeroColonne)
        VistaTabGrid.DataSource = prvVistaTab.GetTable()

        Try
            ' Each persistent change below (cells, formulas, external formulas, conditions,
            ' header) runs in one transaction. Any exception rolls all of it back and is rethrown,
            ' so the focus restore and refresh after the Try block do not run in that case.
            prvCelle.BeginTrans()
            prvCelle.DeleteColumns(CodiceTabella, Posizione, NumeroColonne)
            prvCelle.GetDataTable.AcceptChanges()

            ' The shift passed is the negated column count, so deleting 2 columns at position 3
            ' calls RimappaFormule(999999, 0, 3, -2); the external formulas below are rewritten
            ' with exactly the same arguments so both sets stay consistent.
            prvVistaTab.RimappaFormule(999999, 0, Posizione, -NumeroColonne)
            prvCelle.UpdateFormula()
            'Aggiorna anche il DB per le formule
            prvTabelleCelleFormEsterne = New TabelleCelleFormEsterne(prvConn, "TabelleCelleFormEsterne", CType(prvTesteTab("CodInterno"), String), CInt(prvTesteTab("CodEntitaColl")), CInt(prvTesteTab("Tipo")))
            prvTabelleCelleFormEsterne.GetTable()
            ' Every external formula row for this table's internal code, linked entity and type is
            ' rewritten in memory, and one Update call then saves them all.
            Do While Not prvTabelleCelleFormEsterne.NoMoreRows
                prvTabelleCelleFormEsterne("Formula") = prvVistaTab.AggiornaFormula(prvTabelleCelleFormEsterne("Formula"), 999999, 0, Posizione, -NumeroColonne)
                prvTabelleCelleFormEsterne.GetNextRow()
            Loop
            prvTabelleCelleFormEsterne.Update()

            'Rimuove la colonne anche dalle condizioni
            prvCol.RemoveElements(CodiceTabella, Posizione, NumeroColonne)
            ' The derived-class hook runs inside the transaction, so a failure there also undoes
            ' the cell and formula changes.
            EliminaColonneExt(Posizione, NumeroColonne)

            ' The header is saved before NumColonne is copied, so TestaTabella gets the same value
            ' that was written to the header.
            prvTesteTab.Update()
            'Occorre riaggiornare l'oggetto TestaTabella per la descrizione del report
            TestaTabella("NumColonne") = prvTesteTab("NumColonne")

            prvCelle.CommitTrans()
        Catch ex As Exception
            prvCelle.RollbackTrans()
            Throw ex
        End Try

        'Serve a ripristinare il puntamento sulla colonna e riga precedenti
        prvVistaTabView.FocusedRowHandle = RigaCorrente
        prvVistaTabView.FocusedColumn = ColonnaCorrente

        prvVistaTab.prvTempTab.EndLoadData()

        prvVistaTab.AggiornaVista(prvCelle, False)
        prvVistaTabView.GridControl.ResumeLayout()
        VistaCellInfo = prvVistaTab.LeggiInfoCella()

        ' One memo editor serves as a template; each visible column receives its own repository
        ' item created from it, with word wrap and no border.
        Dim ProgRepControl As New DorleMex.XtraEditors.Persistent.PersistentMemoEdit
        ProgRepControl.BorderStyle = BorderStyles.NoBorder
        ProgRepControl.WordWrap = True
        ProgRepControl.Style.WordWrap = True

        'imposta il WordWrap alle colonne
        Dim i As Integer
        ' Columns are addressed by index from 0 to VisibleColumnCount - 1 of GridView2.
        For i = 0 To VistaTabGrid.GridView2.VisibleColumnCount - 1
            VistaTabGrid.GridView2.Columns(i).ColumnEdit = ProgRepControl.CreateRepositoryItem()
        Next
        ' Reapplies the row and column settings to the rebuilt grid.
        RefreshRigaCol()

    End Sub

    ''' <summary>
    ''' Empty hook called from EliminaColonne with the same position and count, inside the
    ''' transaction and before the header is saved; a derived form can override it to drop its own
    ''' per-column data.
    ''' </summary>
    Protected Overridable Sub EliminaColonneExt(ByVal Posizione As Integer, ByVal NumeroColonne As Integer)

    End Sub

    ''' <summary>
    ''' Copies the automatic-calculation setting to the view model and recalculates only if it is
    ''' now enabled.
    ''' </summary>
    Private Sub CalcoloAutomatico_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        prvVistaTab.AutoCalc = CalcoloAutomatico.EditValue
        AggiornaVista()
    End Sub


    Private Sub AggiornaVista()
        AggiornaVista(CalcoloAutomatico.EditValue)
    End Sub

    ''' <summary>
    ''' The wait cursor is shown only for the duration of the recalculation, and nothing is
    ''' recalculated when Aggiorna is False.
    ''' </summary>
    Private Sub AggiornaVista(ByVal Aggiorna As Boolean)
        Me.Cursor = Cursors.WaitCursor
        If Aggiorna Then
            prvVistaTab.AggiornaVista(prvCelle)
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' For each position from 1 to the header's column count, then from 1 to its row count, the
    ''' first metadata row with that Posizione is replayed through prvTabelleRigheCol_DataChanged.
    ''' Positions without a metadata row are skipped, and a count of 0 skips the loop entirely.
    ''' </summary>
    Private Sub RefreshRigaCol()
        Dim i As Integer
        Dim DataRows() As DataRow
        For i = 1 To CType(prvTesteTab("NumColonne"), Integer)
            DataRows = prvCol.GetDataTable.Select("Posizione = " & i.ToString)
            If DataRows.Length > 0 Then
                prvTabelleRigheCol_DataChanged(DataRows(0), AppDBBaseClass.TabelleRigheCol.Tipo.Colonna, i)
            End If
        Next
        For i = 1 To CType(prvTesteTab("NumRighe"), Integer)
            DataRows = prvRighe.GetDataTable.Select("Posizione = " & i.ToString)
            If DataRows.Length > 0 Then
                prvTabelleRigheCol_DataChanged(DataRows(0), AppDBBaseClass.TabelleRigheCol.Tipo.Riga, i)
            End If
        Next
    End Sub

    ''' <summary>
    ''' EvidenziaFormule becomes 1 when the box is checked and 0 otherwise; InvalidateRows forces a
    ''' repaint so the drawing code uses the new mode.
    ''' </summary>
    Private Sub chkEvidenziaFormule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEvidenziaFormule.Click
        EvidenziaFormule = IIf(chkEvidenziaFormule.CheckState = System.Windows.Forms.CheckState.Checked, 1, 0)

        prvVistaTabView.InvalidateRows()
    End Sub

    ''' <summary>
    ''' Stores the focused cell as 1-based row and column numbers. For the third column and fifth
    ''' row the menu text shows CalcColLabelFromNumber(3) followed by "5".
    ''' </summary>
    Private Sub MIValoriPredefiniti(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        DefaultRow = prvVistaTabView.FocusedRowHandle + 1
        DefaultCol = prvVistaTabView.FocusedColumn.ColumnHandle + 1
        MenuItem3.Text = "Imposta valori predefiniti (" & DETabellaCelle.CalcColLabelFromNumber(DefaultCol) & DefaultRow.ToString & ")"
    End Sub

    ''' <summary>
    ''' Resets every default to a plain text cell: zero values, empty strings, no style or
    ''' alignment, NumeroDecimali -1 and Bordo 0. DefaultRow and DefaultCol at -1 mark that no
    ''' default cell is chosen, and the menu label says so.
    ''' </summary>
    Private Sub MIAnnullaValoriPredefiniti(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem6.Click
        prvCelle.DefaultValues("TipoContenuto") = DETabellaCelle.TipiContenuto.Testo
        prvCelle.DefaultValues("Valore1") = 0
        prvCelle.DefaultValues("Valore2") = 0
        prvCelle.DefaultValues("Contenuto") = ""
        prvCelle.DefaultValues("Formula") = ""
        prvCelle.DefaultValues("FormulaControllo") = ""
        prvCelle.DefaultValues("FormulaCambio") = ""
        prvCelle.DefaultValues("CodStile") = System.DBNull.Value
        prvCelle.DefaultValues("Allineamento") = System.DBNull.Value
        prvCelle.DefaultValues("AppCambioRidDec") = "T"
        prvCelle.DefaultValues("NumeroDecimali") = -1
        prvCelle.DefaultValues("Bordo") = 0

        'Annulla i valori predefiniti
        DefaultRow = -1
        DefaultCol = -1
        MenuItem3.Text = "Imposta valori predefiniti (vuoto)"
    End Sub

    ''' <summary>
    ''' Only toggles the check mark; the repaint lets the drawing code read the new Checked state.
    ''' </summary>
    Private Sub MenuItem8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem8.Click
        MenuItem8.Checked = Not (MenuItem8.Checked)

        prvVistaTabView.InvalidateRows()
    End Sub

    Private Sub MenuItem7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem7.Click
        ValorizzaTassonomieBilancio()
    End Sub

    ''' <summary>
    ''' Finds the balance sheets whose RiclassificaBilSrc equals this table's linked entity. With
    ''' none, it only shows a message; with several, the user picks one; with exactly one, that
    ''' sheet is used directly. The chosen sheet's Tipo = 3 note record then selects the XBRL
    ''' mapping of this table.
    ''' </summary>
    Private Sub ValorizzaTassonomieBilancio()
        Dim DataRowBilancio, DataRowCelle(), DataRowAssocia() As DataRow
        Dim BilanciTeste As New BilanciTeste(AppEnv.EnvConnLocal.Conn, "BilanciTeste")
        Dim Nota As New AppDBBaseClass.Nota(AppEnv.EnvConnLocal.Conn, "Nota")
        BilanciTeste.WhereString = "RiclassificaBilSrc = " & CodiceEntitaColl.ToString
        BilanciTeste.GetTable()
        Dim SelezionaStruttureXBRL As SelezionaStruttureXBRL
        If BilanciTeste.NoMoreRows Then
            MessageBox.Show("Nessun bilancio XBRL collegato.", "Avviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            'Apro prima il bilancio
            If BilanciTeste.GetDataTable.Rows.Count > 1 Then
                'Se il bilancio è più di uno do la possibilità di selezionare il bilancio
                SelezionaStruttureXBRL = New SelezionaStruttureXBRL
                SelezionaStruttureXBRL.SetTitolo = "Elenco bilanci XBRL collegati"
                SelezionaStruttureXBRL.ViewDef(BilanciTeste)
                SelezionaStruttureXBRL.VisibleColumnList = "Codice,DescBilancio"
                SelezionaStruttureXBRL.ZoomGrid.RepositoryItemCheckEdit1.Properties.ReadOnly = False
                SelezionaStruttureXBRL.ZoomGrid.RepositoryItemCheckEdit1.Properties.ValueChecked = True
                SelezionaStruttureXBRL.ZoomGrid.RepositoryItemCheckEdit1.Properties.ValueUnchecked = False
                SelezionaStruttureXBRL.ZoomGrid.RepositoryItemCheckEdit1.Properties.AllowGrayed = False
                SelezionaStruttureXBRL.ZoomGrid.RepositoryItemCheckEdit1.Properties.CheckStyle = CheckStyles.Standard
                SelezionaStruttureXBRL.ZoomGrid.RepositoryItemCheckEdit1.Properties.NullStyle = StyleIndeterminate.Unchecked
                SelezionaStruttureXBRL.ZoomGrid.GridView2.BehaviorOptions = SelezionaStruttureXBRL.ZoomGrid.GridView2.BehaviorOptions Or BehaviorOptionsFlags.NoCaseSensitiveSearch
                SelezionaStruttureXBRL.ZoomGrid.GridView2.Columns("CodStruttura").ColumnEdit = SelezionaStruttureXBRL.ZoomGrid.TextEditLocked
                SelezionaStruttureXBRL.ZoomGrid.GridView2.Columns("DescBilancio").ColumnEdit = SelezionaStruttureXBRL.ZoomGrid.TextEditLocked
                SelezionaStruttureXBRL.ZoomGrid.GridView2.Columns("DescBilancio").Caption = "Descrizione"
                SelezionaStruttureXBRL.ZoomGrid.GridView2.BestFitColumns()
                ' Cancelling the dialog, or confirming without a selection, leaves the cells
                ' untouched.
                If SelezionaStruttureXBRL.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    DataRowBilancio = SelezionaStruttureXBRL.GetSelect
                    If DataRowBilancio Is Nothing Then
                        'Selezionare almeno uno
                        Exit Sub
                    End If
                Else
                    Exit Sub
                End If
            Else
                DataRowBilancio = BilanciTeste.GetDataTable.Rows(0)
            End If
            'Cerco l'entità collegata
            Nota.WhereString = "CodEntitaColl = " & DataRowBilancio("Codice").ToString & " AND Tipo = 3"
            Nota.GetTable()
            If Not Nota.NoMoreRows Then
                'CI Sono i conti 
                Dim Ricerca As String
                Dim DEBilanciRigheRettificate, DEBilanciRigheRettificatePrec As DEBilanciRigheRettificate
                DEBilanciRigheRettificate = New DEBilanciRigheRettificate(AppEnv.EnvConnLocal.Conn, "Conti", DataRowBilancio("Codice"), DataRowBilancio("CodTradDef"), AppBase.DEBilanciRigheRettificate.TipoDettaglio.Conto)
                DEBilanciRigheRettificate.GetTable()

                ' Prior-period sheets are read for period "B" and restricted to the Ambito of the
                ' current BilanciTeste row.
                Dim BilanciTestePrec As New BilanciTeste(AppEnv.EnvConnLocal.Conn, "BilanciTestePrec", AppEnv.EnvPeriodi.PeriodoID("B"))
                BilanciTestePrec.Ambito = BilanciTeste("Ambito")
                BilanciTestePrec.GetTable()

                'ora cerco il bilancio precedente
                Ricerca = Analizzatore.DeterminaFiltroBilancio(DataRowBilancio("Ambito"), DataRowBilancio("PerConsolidare"), DataRowBilancio("CodHolding")) & " And CodStruttura=" & DataRowBilancio("CodStruttura") & " And Tipo='" & DataRowBilancio("Tipo") & "' And Predefinito = 'T'"
                DataRowAssocia = BilanciTestePrec.GetDataTable.Select(Ricerca)
                If DataRowAssocia.Length > 0 Then
                    DEBilanciRigheRettificatePrec = New DEBilanciRigheRettificate(AppEnv.EnvConnLocal.Conn, "Conti", DataRowAssocia(0)("Codice"), DataRowAssocia(0)("CodTradDef"), AppBase.DEBilanciRigheRettificate.TipoDettaglio.Conto)
                    DEBilanciRigheRettificatePrec.GetTable()
                End If

                'Apro la corrispondenza
                Dim XBRLTabelleCelle As New DETabelleCelleXBRL(AppEnv.EnvConnLocal.Conn, "XBRLTabelleCelle", Nota("Codice"), CType(TestaTabella("CodInterno"), String))
                XBRLTabelleCelle.GetTable()

                Do While Not XBRLTabelleCelle.NoMoreRows
                    ' Mapping rows whose PeriodoRiferimento is the prior year (PeriodoB) are looked
                    ' up in the previous-period lines, all others in the selected sheet. The match is
                    ' ContoEsterno equal to TassonomiaID, and only the first row found is used.
                    If XBRLTabelleCelle("PeriodoRiferimento") = EnvPeriodo.PeriodoB Then
                        DataRowAssocia = DEBilanciRigheRettificatePrec.SelectRow("ContoEsterno = '" & XBRLTabelleCelle("TassonomiaID").ToString & "'")
                    Else
                        DataRowAssocia = DEBilanciRigheRettificate.SelectRow("ContoEsterno = '" & XBRLTabelleCelle("TassonomiaID").ToString & "'")
                    End If
                    ' A mapping row with no matching account line leaves its cell unchanged. Cells
                    ' that are missing, or whose content type is not Formula, are also skipped.
                    If DataRowAssocia.Length > 0 Then
                        DataRowCelle = prvCelle.SelectRow("PosRiga = " & XBRLTabelleCelle("PosRiga").ToString & " AND PosCol = " & XBRLTabelleCelle("PosCol").ToString)
                        If DataRowCelle.Length > 0 AndAlso DataRowCelle(0)("TipoContenuto") = DETabellaCelle.TipiContenuto.Formula Then
                            ' Importo goes to Valore1 and ImportoSD to Valore2 of the mapped cell.
                            DataRowCelle(0)("Valore1") = DataRowAssocia(0)("Importo")
                            DataRowCelle(0)("Valore2") = DataRowAssocia(0)("ImportoSD")
                        End If
                    End If
                    XBRLTabelleCelle.GetNextRow()
                Loop
                ' Automatic calculation is switched on unconditionally so the new values
                ' propagate; the CalcoloAutomatico control itself is not changed here.
                prvVistaTab.AutoCalc = True
                prvVistaTab.AggiornaVista(prvCelle)
                VistaCellInfo = prvVistaTab.LeggiInfoCella()
            End If
        End If


    End Sub

    ''' <summary>
    ''' Maps the selected text to a highlight mode: "Formule" gives 1, "Tassonomie di bilancio"
    ''' gives 2, and any other text gives 0. The same field is set by chkEvidenziaFormule, so
    ''' whichever control changed last decides the mode.
    ''' </summary>
    Private Sub lueEvidenziaCelle_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lueEvidenziaCelle.ValueChanged
        EvidenziaFormule = 0
        If lueEvidenziaCelle.Text = "Formule" Then
            EvidenziaFormule = 1
        End If
        If lueEvidenziaCelle.Text = "Tassonomie di bilancio" Then
            EvidenziaFormule = 2
        End If
        prvVistaTabView.InvalidateRows()
    End Sub


#End Region

End Class
End Namespace
