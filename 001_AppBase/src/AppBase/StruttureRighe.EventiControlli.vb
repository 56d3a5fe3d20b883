' These are the event handlers for a two-level structure-row editor. Account rows live in
' StruttConti and the DatiConto panel, and sub-account rows live in StruttSottoConti and the
' DatiSottoConto panel, both shown as master and detail levels of ListGrid. When a panel appears,
' its balancing lookup is reloaded for the current category, and the grid level decides which
' panels accept input. Popup windows for styles, translations and column templates are opened from
' the current row, and styles come back through SelectedRow events. Menu items filter the grid on
' TipoConto, and the two decimals editors share the IsValidating flag.
Imports AppObject
Imports AppDb
Imports System.Data
Imports System.Data.SqlClient
Imports AppObject.AppCore.ComponentModel
Imports AppComponents

Namespace AppBase
Partial Public Class StruttureRighe
    Inherits AppWindows.MultiplePageForm

    ''' <summary>
    ''' When the account panel becomes visible, reloads ElencoQuadratura for the current Categoria
    ''' and rebuilds the Quadratura lookup from it. Button 0 of Descrizione is always enabled.
    ''' Button 1 is enabled only when the account's VediInConsolid is "F". Hiding the panel changes
    ''' nothing.
    ''' </summary>
    Private Sub DatiConto_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DatiConto.VisibleChanged
        Dim Visible As Boolean = sender.visible
        If Visible Then
            ElencoQuadratura.Param(0) = Categoria.EditValue
            ElencoQuadratura.GetTable()

            ' The columns are rebuilt after GetTable, so the Tipo and CodiceDb fields exist in the
            ' reloaded list before they are hidden.
            Quadratura.Properties.PopulateColumns()
            Quadratura.Properties.LookUpData.DisplayField = ResourceMgr.GetObject("LckUp_Descrizione")
            Quadratura.Properties.LookUpData.KeyField = "CodiceDb"
            Quadratura.Properties.LookUpData.ListFields("Tipo").Visible = False
            Quadratura.Properties.LookUpData.ListFields("CodiceDb").Visible = False

            Descrizione.Properties.Buttons(0).Enabled = True
            ' From here Visible holds a different meaning: whether the account is flagged "F".
            ' Button 1 leads to AttivaDescrizioni with Eccezioni = True.
            Visible = StruttConti.item("VediInConsolid").ToString = "F"
            If Visible Then
                Descrizione.Properties.Buttons(1).Enabled = True
            Else
                Descrizione.Properties.Buttons(1).Enabled = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Does the same for the sub-account panel, using SCategoria, ElencoSQuadratura, SQuadratura
    ''' and the sub-account's own VediInConsolid flag.
    ''' </summary>
    Private Sub DatiSottoConto_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DatiSottoConto.VisibleChanged
        Dim Visible As Boolean = sender.visible

        If Visible Then
            ElencoSQuadratura.Param(0) = SCategoria.EditValue
            ElencoSQuadratura.GetTable()

            SQuadratura.Properties.PopulateColumns()
            SQuadratura.Properties.LookUpData.DisplayField = ResourceMgr.GetObject("LckUp_Descrizione")
            SQuadratura.Properties.LookUpData.KeyField = "CodiceDb"
            SQuadratura.Properties.LookUpData.ListFields("Tipo").Visible = False
            SQuadratura.Properties.LookUpData.ListFields("CodiceDb").Visible = False

            SDescrizione.Properties.Buttons(0).Enabled = True
            Visible = StruttSottoConti.item("VediInConsolid").ToString = "F"
            If Visible Then
                SDescrizione.Properties.Buttons(1).Enabled = True
            Else
                SDescrizione.Properties.Buttons(1).Enabled = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Reloads the sub-account balancing list as soon as a category is picked, so the lookup
    ''' follows the new category without waiting for the panel to be shown again.
    ''' </summary>
    Private Sub SCategoria_CloseUp(ByVal sender As Object, ByVal e As DorleMex.XtraEditors.Controls.CloseUpEventArgs) Handles SCategoria.CloseUp
        ElencoSQuadratura.Param(0) = SCategoria.EditValue
        ElencoSQuadratura.GetTable()

        SQuadratura.Properties.PopulateColumns()
        SQuadratura.Properties.LookUpData.DisplayField = ResourceMgr.GetObject("LckUp_Descrizione")
        SQuadratura.Properties.LookUpData.KeyField = "CodiceDb"
        SQuadratura.Properties.LookUpData.ListFields("Tipo").Visible = False
        SQuadratura.Properties.LookUpData.ListFields("CodiceDb").Visible = False

    End Sub

    ''' <summary>
    ''' For a new record, when the sub-account panel is showing, the current Conto is copied into
    ''' SConto and validated. SConto is then locked, so a new sub-account always belongs to the
    ''' focused account. For a modification, all four key fields are locked. An undo locks the grid
    ''' again.
    ''' </summary>
    Private Sub StruttureRighe_AfterExecDataEntryCommand() Handles Me.AfterExecDataEntryCommand
        If DataEntryStatus = Operation.NEW_RECORD Then
            If DatiSottoConto.Visible Then
                SConto.Text = Conto.Text
                SConto.DoValidate()
            End If
            SConto.Properties.ReadOnly = True
        End If
        If DataEntryStatus = Operation.MODIFY_RECORD Then
            Conto.Properties.ReadOnly = True
            SottoConto.Properties.ReadOnly = True
            SConto.Properties.ReadOnly = True
            SSottoConto.Properties.ReadOnly = True
        End If
        If DataEntryStatus = Operation.UNDO_RECORD Then
            Call LockGrid()
        End If
    End Sub

    ''' <summary>
    ''' At grid detail level 0 (accounts), the sub-account panel is disabled. Deeper levels enable
    ''' it. The account panel is enabled in every case.
    ''' </summary>
    Private Sub CheckRowType(ByVal sender As Object, ByRef CurrentRow As System.Data.DataRow)
        Dim GridView As DevExpress.XtraGrid.Views.Grid.GridView = sender

        If GridView.DetailLevel = 0 Then
            PanelAccessStatus(DatiSottoConto, False)
        Else
            PanelAccessStatus(DatiSottoConto, True)
        End If
        PanelAccessStatus(DatiConto, True)

    End Sub

    ''' <summary>
    ''' A Yes answer forces the insert at the detail (sub-account) level. A No leaves Master and
    ''' Detail as they were passed in.
    ''' </summary>
    Private Sub StruttureRighe_AmbiguosInsertType(ByRef Master As Boolean, ByRef Detail As Boolean, ByRef LevelName As String) Handles Me.AmbiguosInsertType
        If MsgBox(ResourceMgr.GetObject("InfoMsg_1"), MsgBoxStyle.Information Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            Detail = True
            Master = False
        End If

    End Sub

    Private Sub StruttureRighe_RowIndexViolatedError() Handles Me.RowIndexViolatedError
        MsgBox(ResourceMgr.GetObject("ErrorMsg_1"), MsgBoxStyle.Critical)
    End Sub

    ''' <summary>
    ''' Shows ErrorMsg_2 when a key field (Conto or SottoConto) is null and ErrorMsg_3 otherwise.
    ''' With the sub-account panel visible, the keys of both tables are checked. If both panels are
    ''' visible, two messages appear.
    ''' </summary>
    Private Sub StruttureRighe_RowNoNullAllowedError() Handles Me.RowNoNullAllowedError
        With StruttConti
            If DatiConto.Visible Then
                If IsDBNull(.item("Conto")) Or IsDBNull(.item("SottoConto")) Then
                    MsgBox(ResourceMgr.GetObject("ErrorMsg_2"), MsgBoxStyle.Critical)
                Else
                    MsgBox(ResourceMgr.GetObject("ErrorMsg_3"), MsgBoxStyle.Critical)
                End If
            End If
            If DatiSottoConto.Visible Then
                If IsDBNull(.item("Conto")) Or IsDBNull(.item("SottoConto")) Or IsDBNull(StruttSottoConti.item("Conto")) Or IsDBNull(StruttSottoConti.item("SottoConto")) Then
                    MsgBox(ResourceMgr.GetObject("ErrorMsg_2"), MsgBoxStyle.Critical)
                Else
                    MsgBox(ResourceMgr.GetObject("ErrorMsg_3"), MsgBoxStyle.Critical)
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Only error code 1 gets a message. Any other code is passed over silently here.
    ''' </summary>
    Private Sub StruttureRighe_RowValidatingError(ByVal e As AppDb.AppDbValidatingErrorEventArgs) Handles Me.RowValidatingError
        If e.ErrorCode = 1 Then
            MsgBox(ResourceMgr.GetObject("ErrorMsg_4"), MsgBoxStyle.Critical)
        End If
    End Sub

    ''' <summary>
    ''' The clicked button index becomes ButtonNumber. Account-level descriptions use the fixed
    ''' sub-account "000".
    ''' </summary>
    Private Sub Descrizione_ButtonClick(ByVal sender As Object, ByVal e As DorleMex.XtraEditors.Controls.ButtonClickEventArgs) Handles Descrizione.ButtonClick
        AttivaDescrizioni(e.Button, StruttConti.Item("Conto"), "000")
    End Sub

    Private Sub SDescrizione_ButtonClick(ByVal sender As Object, ByVal e As DorleMex.XtraEditors.Controls.ButtonClickEventArgs) Handles SDescrizione.ButtonClick
        AttivaDescrizioni(e.Button, StruttSottoConti.Item("Conto"), StruttSottoConti.Item("SottoConto"))
    End Sub

    ''' <summary>
    ''' Copies the account's VediInConsolid onto every sub-account row with the same Conto, so the
    ''' detail rows follow the master. The filter text is built by concatenating the Conto value.
    ''' </summary>
    Private Sub VediInConsolid_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles VediInConsolid.Validated
        Dim Result() As DataRow
        With StruttSottoConti
            Result = .SelectRow("Conto='" & StruttConti.Item("Conto") & "'")
            If Result.Length > 0 Then
                Dim Rowup As Integer
                For Rowup = 0 To Result.Length - 1
                    Result(Rowup).Item("VediInConsolid") = StruttConti.Item("VediInConsolid")
                Next
            End If
        End With
    End Sub

    ''' <summary>
    ''' Only a change to "F" moves upward: it marks the first StruttConti row whose Conto matches
    ''' the current account. Any other value leaves the account row untouched.
    ''' </summary>
    Private Sub SVediInConsolid_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles SVediInConsolid.Validated
        If StruttSottoConti.Item("VediInConsolid") = "F" Then
            With StruttConti
                Dim Result() As DataRow = .SelectRow("Conto='" & StruttConti.Item("Conto") & "'")
                If Result.Length > 0 Then
                    Result(0).Item("VediInConsolid") = "F"
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Each call creates a new StruttureRigheTrad that replaces righeTrad and receives the
    ''' structure, the account keys and the default translation code. Button 0 gives Eccezioni =
    ''' False, and any other index gives True. The function returns no value.
    ''' </summary>
    Private Function AttivaDescrizioni(ByVal ButtonNumber As Integer, ByRef Conto As String, ByRef SottoConto As String)
        righeTrad = New StruttureRigheTrad()
        righeTrad.AppEnv = AppEnv
        righeTrad.CodiceStruttura = CodiceStruttura
        righeTrad.Conto = Conto
        righeTrad.SottoConto = SottoConto
        righeTrad.CodTradPredef = CodTraduzione
        If ButtonNumber = 0 Then
            righeTrad.Eccezioni = False
        Else
            righeTrad.Eccezioni = True
        End If
        righeTrad.Show()

    End Function

    ''' <summary>
    ''' The check mark is toggled by hand. The new state is then mirrored into LoadDefaultValue on
    ''' both tables, so accounts and sub-accounts behave alike.
    ''' </summary>
    Private Sub UsaPredef_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles UsaPredef.Click
        UsaPredef.Checked = Not UsaPredef.Checked
        If UsaPredef.Checked = True Then
            StruttConti.LoadDefaultValue() = True
            StruttSottoConti.LoadDefaultValue() = True
        Else
            StruttConti.LoadDefaultValue() = False
            StruttSottoConti.LoadDefaultValue() = False
        End If
    End Sub

    ''' <summary>
    ''' Applies the same panel rule as CheckRowType, but reads the level from ListGrid.FocusedView
    ''' rather than from sender. The label shows "Conto - Descrizione", for example Conto 10 and
    ''' Descrizione "Sales" give "10 - Sales".
    ''' </summary>
    Private Sub StruttureRighe_RowChanged(ByRef sender As Object, ByVal rowtype As AppWindows.MultiplePageForm.RowType) Handles Me.RowChanged
        Dim GridView As DevExpress.XtraGrid.Views.Grid.GridView = sender

        If ListGrid.FocusedView.DetailLevel = 0 Then
            PanelAccessStatus(DatiSottoConto, False)
        Else
            PanelAccessStatus(DatiSottoConto, True)
        End If
        PanelAccessStatus(DatiConto, True)

        LSDescConto.Text = StruttConti.Item("Conto") & " - " & StruttConti.Item("Descrizione")
    End Sub

    ''' <summary>
    ''' Writes the style chosen in the account style window back into CodStile.
    ''' </summary>
    Private Sub prvWStili_SelectedRow(ByRef RowSel As System.Data.DataRow) Handles prvWStili.SelectedRow
        CodStile.EditValue = RowSel.Item("Codice")
    End Sub

    ''' <summary>
    ''' Opens the style picker and positions it on the account's current style, or on 0 when the
    ''' style is null. The choice returns through prvWStili_SelectedRow.
    ''' </summary>
    Private Sub CodStile_ButtonClick(ByVal sender As Object, ByVal e As DorleMex.XtraEditors.Controls.ButtonClickEventArgs) Handles CodStile.ButtonClick
        prvWStili = New Stili(True)
        prvWStili.AppEnv = AppEnv
        prvWStili.Show()
        If Not IsDBNull(StruttConti.Item("CodStile")) Then
            prvWStili.CercaStile(StruttConti.Item("CodStile"))
        Else
            prvWStili.CercaStile(0)
        End If
    End Sub

    ''' <summary>
    ''' On each detail expansion, sets localized captions. It then adds one format condition per row
    ''' of the Stili table, so a row whose CodStile equals a style code gets the appearance named
    ''' after that code as text.
    ''' </summary>
    Private Sub Grid_ExpandingDetailView(ByVal e As DevExpress.XtraGrid.ViewOperationEventArgs) Handles ListGrid.ExpandingDetailView
        Dim gView As DevExpress.XtraGrid.Views.Grid.GridView = e.View

        gView.Columns("Sottoconto").Caption = ResourceMgr.GetObject("Col_Sottoconto")
        gView.Columns("Descrizione").Caption = ResourceMgr.GetObject("Col_Descrizione")

        Dim Row As DataRow
        For Each Row In Stili.GetDataTable.Rows
            Dim con As New DevExpress.XtraGrid.StyleFormatCondition _
            (DevExpress.XtraGrid.FormatConditionEnum.Equal, Nothing, Row("Codice").ToString, Row("Codice"), 0, CType(e.View, DevExpress.XtraGrid.Views.Grid.GridView).Columns("CodStile"), True)
            e.View.FormatConditions.Add(con)
        Next

    End Sub

    ''' <summary>
    ''' A separate window field (prvWStiliSC) lets the sub-account picker return its choice to
    ''' SCodStile, independently of the account picker.
    ''' </summary>
    Private Sub SCodStile_ButtonClick(ByVal sender As Object, ByVal e As DorleMex.XtraEditors.Controls.ButtonClickEventArgs) Handles SCodStile.ButtonClick
        prvWStiliSC = New Stili(True)
        prvWStiliSC.AppEnv = AppEnv
        prvWStiliSC.Show()
        If Not IsDBNull(StruttSottoConti.Item("CodStile")) Then
            prvWStiliSC.CercaStile(StruttSottoConti.Item("CodStile"))
        Else
            prvWStiliSC.CercaStile(0)
        End If
    End Sub

    Private Sub prvWStiliSC_SelectedRow(ByRef RowSel As System.Data.DataRow) Handles prvWStiliSC.SelectedRow
        SCodStile.EditValue = RowSel.Item("Codice")
    End Sub

    ''' <summary>
    ''' Only BtnTemplate is handled. An open zoom window is reused, and a new one is created only
    ''' when none exists or the old one is disposed. The filter keeps the current structure and any
    ''' TipoConto containing the account's type: TipoConto "A" gives "... AND TipoConto LIKE '%A%'".
    ''' </summary>
    Private Sub StruttureRighe_CustomButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles Me.CustomButtonClick
        If e.Button.Equals(BtnTemplate) Then
            If currZoom Is Nothing OrElse currZoom.IsDisposed Then
                currZoom = New AppWindows.ZoomForm()
                currZoom.Text = " Elenco Layout"
                currZoom.MdiParent = Me.ParentForm
                currZoom.Connection = AppEnv.EnvConnGlobal.Conn
                currZoom.ZoomName = "Layout di colonna"
                currZoom.WhereString = "CodStruttura = " _
                    & CodiceStruttura.ToString _
                    & " AND TipoConto LIKE '%" _
                    & StruttConti.Item("TipoConto") & "%'"
                currZoom.ViewDef = "StampaTemplateTeste"
                currZoom.ZoomGrid.ColumnCaption("CodInterno") = "Codice"
                currZoom.VisibleColumnList = "CodInterno,Descrizione"
                currZoom.ZoomGrid.ColumnWidthList = "60,180"
                currZoom.Show()
            Else
                currZoom.Activate()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Each selection in the zoom opens a new TemplateColonne in the current language. Being
    ''' Overridable, derived forms may replace this step.
    ''' </summary>
    Protected Overridable Sub currZoom_SelectedRow(ByVal RowSelected As System.Data.DataRow) Handles currZoom.SelectedRow
        Dim frmTemplateCol As New TemplateColonne(AppEnv.EnvLanguage)

        OpenTemplateColForm(frmTemplateCol, RowSelected)

    End Sub

    ''' <summary>
    ''' Takes Conto, Sottoconto and description from the account or the sub-account table, depending
    ''' on the focused grid level. Appending "" turns a null Descrizione into an empty string.
    ''' </summary>
    Protected Sub OpenTemplateColForm(ByRef frmTemplateCol As TemplateColonne, ByRef RowSelected As DataRow)
        frmTemplateCol.TemplateID = RowSelected("Codice")

        If ListGrid.FocusedView.DetailLevel = 0 Then
            frmTemplateCol.Conto = StruttConti.Item("Conto")
            frmTemplateCol.Sottoconto = StruttConti.Item("Sottoconto")
            frmTemplateCol.DescConto = StruttConti.Item("Descrizione") & ""
        Else
            frmTemplateCol.Conto = StruttSottoConti.Item("Conto")
            frmTemplateCol.Sottoconto = StruttSottoConti.Item("Sottoconto")
            frmTemplateCol.DescConto = StruttSottoConti.Item("Descrizione") & ""
        End If

        ' The status bar shows the chosen layout as " Layout: CodInterno - Descrizione".
        frmTemplateCol.FormStatusBar.Panels(0).Text = " Layout: " _
                + RowSelected("CodInterno") + " - " + RowSelected("Descrizione")
        frmTemplateCol.MdiParent = Me.ParentForm
        frmTemplateCol.AppEnv = AppEnv

        frmTemplateCol.Show()

    End Sub

    ''' <summary>
    ''' Escludi and its label are shown only for type "N". A null value hides them. AndAlso keeps
    ''' the "N" comparison away from DBNull.
    ''' </summary>
    Private Sub STipoConto_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles STipoConto.ValueChanged

        If Not IsDBNull(STipoConto.EditValue) AndAlso STipoConto.EditValue = "N" Then
            Escludi.Visible = True
            LEscludi.Visible = True
        Else
            Escludi.Visible = False
            LEscludi.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' The menu check mark and the grid search bar are kept in step.
    ''' </summary>
    Private Sub AttivaFiltroRighe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AttivaFiltroRighe.Click
        AttivaFiltroRighe.Checked = Not AttivaFiltroRighe.Checked
        ListGrid.ShowSearchBar = AttivaFiltroRighe.Checked
    End Sub

    ''' <summary>
    ''' Clears the column filters of GridView2, the view the TipoConto menu filters.
    ''' </summary>
    Private Sub AnnullaFiltroColona_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AnnullaFiltroColona.Click
        ListGrid.RemoveColumnFilter(ListGrid.GridView2)
    End Sub

    ''' <summary>
    ''' Clears every filter on GridView2, not only the column filters.
    ''' </summary>
    Private Sub AnnullaTuttiIFiltri_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AnnullaTuttiIFiltri.Click
        ListGrid.RemoveAllFilter(ListGrid.GridView2)
    End Sub

    Private Sub Attivo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Attivo.Click
        SelTipoConto(sender, "A")
    End Sub

    Private Sub Passivo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Passivo.Click
        SelTipoConto(sender, "P")
    End Sub

    Private Sub CapitaleNetto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CapitaleNetto.Click
        SelTipoConto(sender, "N")
    End Sub

    Private Sub Costo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Costo.Click
        SelTipoConto(sender, "C")
    End Sub

    Private Sub ContoOrdine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContoOrdine.Click
        SelTipoConto(sender, "O")
    End Sub

    Private Sub Ricavo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ricavo.Click
        SelTipoConto(sender, "R")
    End Sub

    ''' <summary>
    ''' The value is a filter fragment with its own quotes and a second TipoConto Like term, so the
    ''' result covers both R and C rows.
    ''' </summary>
    Private Sub ContoEconomico_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContoEconomico.Click
        SelTipoConto(sender, "R%' Or TipoConto Like 'C")
    End Sub

    ''' <summary>
    ''' Unchecks every type item and then checks the clicked one, so exactly one choice shows as
    ''' active. Then the TipoConto filter is applied. sender is used late-bound.
    ''' </summary>
    Private Sub SelTipoConto(ByRef sender As Object, ByRef Tipo As String)
        Dim ctr As System.Windows.Forms.MenuItem

        For Each ctr In SelezionaTipoConto.MenuItems
            ctr.Checked = False
        Next

        sender.Checked = True
        ListGrid.ApplyColumnFilter(ListGrid.GridView2, "TipoConto", Tipo)
    End Sub

    ''' <summary>
    ''' Removes only the TipoConto filter. Other column filters on GridView2 stay in place.
    ''' </summary>
    Private Sub Tutti_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tutti.Click
        Dim ctr As System.Windows.Forms.MenuItem

        For Each ctr In SelezionaTipoConto.MenuItems
            ctr.Checked = False
        Next

        Tutti.Checked = True
        ListGrid.RemoveColumnFilter(ListGrid.GridView2, "TipoConto")
    End Sub

    ''' <summary>
    ''' Negative values are always cleared to null. Zero is cleared only while IsValidating is set.
    ''' Trace: the field is empty, Validating sets the flag, a 0 arriving then becomes DBNull, and
    ''' Validated resets the flag.
    ''' </summary>
    Private Sub Decimali_ValueChanging(ByVal sender As Object, ByVal e As DorleMex.XtraEditors.Controls.ChangingEventArgs) Handles Decimali.ValueChanging
        If (Not IsDBNull(e.NewValue) AndAlso e.NewValue < 0) OrElse (IsValidating AndAlso Not IsDBNull(e.NewValue) AndAlso e.NewValue = 0) Then
            e.NewValue = DBNull.Value
        End If
    End Sub

    ''' <summary>
    ''' Raises the flag only when the editor is empty on leaving, so a zero entered afterwards is
    ''' blanked in ValueChanging.
    ''' </summary>
    Private Sub Decimali_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Decimali.Validating
        If IsDBNull(Decimali.EditValue) Then
            IsValidating = True
        End If
    End Sub

    ''' <summary>
    ''' Drops the flag once validation ends, so later zero entries are accepted again.
    ''' </summary>
    Private Sub Decimali_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Decimali.Validated
        If IsValidating Then
            IsValidating = False
        End If
    End Sub

    ''' <summary>
    ''' Applies the same rule as Decimali_ValueChanging, and shares the same IsValidating flag.
    ''' </summary>
    Private Sub DecimaliSD_ValueChanging(ByVal sender As Object, ByVal e As DorleMex.XtraEditors.Controls.ChangingEventArgs) Handles DecimaliSD.ValueChanging
        If (Not IsDBNull(e.NewValue) AndAlso e.NewValue < 0) OrElse (IsValidating AndAlso Not IsDBNull(e.NewValue) AndAlso e.NewValue = 0) Then
            e.NewValue = DBNull.Value
        End If
    End Sub

    ''' <summary>
    ''' Raises the shared flag when DecimaliSD is empty on leaving.
    ''' </summary>
    Private Sub DecimaliSD_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles DecimaliSD.Validating
        If IsDBNull(DecimaliSD.EditValue) Then
            IsValidating = True
        End If
    End Sub

    ''' <summary>
    ''' Resets the shared flag after DecimaliSD validation.
    ''' </summary>
    Private Sub DecimaliSD_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles DecimaliSD.Validated
        If IsValidating Then
            IsValidating = False
        End If
    End Sub


End Class
End Namespace
