' A selection window that lists the adjustments of one balance and one adjustment group, for the
' caller to enable, pick or copy. The caller fills the public fields and then shows the form; Load
' reads those fields to pick one of two layouts. When TipoSelezione is 0, the headers have an
' editable "Abilita" flag, and the outcome of save or undo comes back through GeneraRettificato.
' Any other value shows headers with their detail rows as master-detail, and Confirm raises one
' event per ticked header before closing.
Imports AppDbBaseClass
Imports AppComponents
Imports AppObject
Imports AppDb
Imports DevExpress.XtraGrid.Views.Grid
Imports DorleMex.XtraEditors.Repository
Imports DevExpress.Data
Imports DevExpress.XtraGrid.Columns
Imports DorleMex.XtraEditors
Imports DorleMex.XtraEditors.Persistent
Imports DevExpress.XtraGrid.Views.Base
Imports DorleMex.XtraEditors.Controls

Namespace AppBase
Public Class SelezionaRettifiche
    Inherits AppWindows.MultiplePageForm
    ''' <summary>
    ''' Header and row tables used only when TipoSelezione is not 0. The two tables are joined on
    ''' BilancioID and Numero.
    ''' </summary>
    Private RettificheTeste As DERettificheTeste
    Private RettificheRighe As DERettificheRighe
    Private prvRettifiche As DESelezionaRettifiche
    Private wGridView As GridView
    Private ElencoTipoRettifiche As New ArrayList
    Private btnConferma As ToolBarButton
    Private btnAnnullaSelezione As ToolBarButton
    ''' <summary>
    ''' Adjustment types filtered to the current group in Load. They feed the Tipo lookup of the
    ''' master grid.
    ''' </summary>
    Private ElencoTipiRettifiche As RettificheTipiGruppiTrad
    Private Stili As AppDBBaseClass.Stili

    ''' <summary>
    ''' Raised with True after a save and False after an undo, just before the form closes.
    ''' </summary>
    Public Event GeneraRettificato(ByVal Value As Boolean)

    ''' <summary>
    ''' Raised once per ticked header when TipoSelezione is 1, with that header's detail rows.
    ''' </summary>
    Public Event SelectedRow(ByRef Row As DataRow(), ByRef AzzeraImporti As Boolean)

    ''' <summary>
    ''' Raised once per ticked header when TipoSelezione is 2, with the header row itself, its
    ''' detail rows and its AzzeraImporti value.
    ''' </summary>
    Public Event CopiaRettifica(ByRef Testa As DataRow, ByRef Righe() As DataRow, ByRef AzzeraImporti As Boolean)

    ''' <summary>
    ''' Load reads these fields, so the caller must set them before the form loads.
    ''' </summary>
    Public Conn As AppDbConnection
    Public BilancioID As Integer
    Public CodiceStruttura As Integer
    Public CodiceTraduzione As Integer
    Public GruppoRettifiche As DERettificheTeste.GruppiRettifiche
    ''' <summary>
    ''' 0 shows the enable layout. Confirm then raises SelectedRow for 1 and CopiaRettifica for 2;
    ''' any other value uses the master-detail layout.
    ''' </summary>
    Public TipoSelezione As Integer = 0
    Public AppEnv As AppEnv

    Private ResourceMgr As New System.Resources.ResourceManager("AppBase._SelezionaRettifiche", System.Reflection.Assembly.GetExecutingAssembly())

    Private Sub SelezionaRettifiche_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The first three standard toolbar buttons are hidden, and Confirm and Cancel are added in
        ' their place.
        HideBottonPanel()
        CmdToolBar.Buttons(0).Visible = False
        CmdToolBar.Buttons(1).Visible = False
        CmdToolBar.Buttons(2).Visible = False

        btnConferma = Me.AddToolBarButton(ToolBarButtonStyle.PushButton, ResourceMgr.GetObject("Button_Conferma"), Me.ImageList1.Images(3))
        btnAnnullaSelezione = Me.AddToolBarButton(ToolBarButtonStyle.PushButton, ResourceMgr.GetObject("Button_Annulla"), Me.ImageList1.Images(4))

        ElencoTipiRettifiche = New RettificheTipiGruppiTrad(Me.AppEnv.EnvConnGlobal.Conn, "TipiGruppo", Me.AppEnv.EnvLanguageCode)
        ' Only the types whose Gruppo equals this form's adjustment group are loaded.
        ElencoTipiRettifiche.WhereString = "Gruppo = " & Me.GruppoRettifiche
        ElencoTipiRettifiche.GetTable()

        If Me.TipoSelezione = 0 Then

            Me.prvRettifiche = New DESelezionaRettifiche(Me.Conn, "SelezionaRettifiche", Me.BilancioID, Me.GruppoRettifiche)
            DataSource = prvRettifiche

            ' Rows are grouped by type, and the groups can be collapsed.
            ListGrid.GridView2.BehaviorOptions = ListGrid.GridView2.BehaviorOptions Or BehaviorOptionsFlags.Columns_AllowGroup Or BehaviorOptionsFlags.Rows_AllowGroupCollapse
            ListGrid.GridView2.Columns("Tipo").GroupIndex = 1

            Dim TipiRettifiche As New RettificheTipiTrad(Me.AppEnv.EnvConnGlobal.Conn, "RettificheTipi", Me.AppEnv.EnvLanguageCode)
            TipiRettifiche.GetTable()

            Dim RepositoryItemLookUp As New RepositoryItemLookUpEdit
            RepositoryItemLookUp.Properties.LookUpData.DataSource = TipiRettifiche.GetDataTable
            RepositoryItemLookUp.Properties.PopulateColumns()
            RepositoryItemLookUp.Properties.LookUpData.DisplayField = "Descrizione"
            RepositoryItemLookUp.Properties.LookUpData.KeyField = "Tipo"

            RepositoryItemLookUp.Properties.BorderStyle = BorderStyles.NoBorder

            ListGrid.GridView2.Columns("Tipo").ColumnEdit = RepositoryItemLookUp

            ListGrid.RepositoryItemCheckEdit1.Properties.ReadOnly = False
            ' In this layout the Abilita flag is stored as the strings "T" and "F" rather than as
            ' Booleans, unlike the master-detail layout below.
            ListGrid.RepositoryItemCheckEdit1.Properties.ValueChecked = "T"
            ListGrid.RepositoryItemCheckEdit1.Properties.ValueUnchecked = "F"
            ListGrid.RepositoryItemCheckEdit1.Properties.AllowGrayed = False
            ListGrid.RepositoryItemCheckEdit1.Properties.NullStyle = StyleIndeterminate.Unchecked
            ListGrid.RepositoryItemTextEdit2.Properties.TextEditStyle = TextEditStyles.Standard
            ListGrid.GridView2.Columns("Abilita").ColumnEdit = ListGrid.RepositoryItemCheckEdit1

            HideListGridColumnList("BilancioID,Tipo,TotaleDare,TotaleAvere,EffettoSuPN,EffettoSuU,EffettoSuPNTotale,EffettoSuUTotale,Note,Selezione")

            ListGrid.ColumnWidthList = "50,180,40"

            ' The form opens already in modify state. A later save or undo moves it back to read
            ' state, which AfterExecDataEntryCommand turns into GeneraRettificato.
            SetDataEntryStatus(AppWindows.MultiplePageForm.Operation.MODIFY_RECORD)

        Else
            Me.RettificheRighe = New DERettificheRighe(Me.Conn, "RettificheRighe", Me.BilancioID, Me.CodiceTraduzione, Me.GruppoRettifiche)
            Me.RettificheTeste = New DERettificheTeste(Me.Conn, "RettificheTeste", Me.BilancioID, Me.GruppoRettifiche)
            ' The True argument adds the Selezione and AzzeraImporti columns that are set up below
            ' and read on Confirm. This is an inference from how those columns are used
            ' afterwards.
            Me.RettificheTeste.AddColumns(True)

            DataSource = RettificheTeste

            ListGrid.GridView2.BehaviorOptions = ListGrid.GridView2.BehaviorOptions Or BehaviorOptionsFlags.Columns_AllowGroup

            ListGrid.RepositoryItemCheckEdit1.Properties.ReadOnly = False
            ' Here the check columns hold real Booleans, so Confirm can compare Selezione with
            ' True directly.
            ListGrid.RepositoryItemCheckEdit1.Properties.ValueChecked = True
            ListGrid.RepositoryItemCheckEdit1.Properties.ValueUnchecked = False
            ListGrid.RepositoryItemCheckEdit1.Properties.AllowGrayed = False
            ListGrid.RepositoryItemCheckEdit1.Properties.NullStyle = StyleIndeterminate.Unchecked
            ListGrid.RepositoryItemTextEdit2.Properties.TextEditStyle = TextEditStyles.Standard
            ListGrid.GridView2.Columns("Selezione").ColumnEdit = ListGrid.RepositoryItemCheckEdit1
            ListGrid.GridView2.Columns("Selezione").Caption = ResourceMgr.GetObject("Caption_Selezione")
            ListGrid.GridView2.Columns("AzzeraImporti").ColumnEdit = ListGrid.RepositoryItemCheckEdit1
            ListGrid.GridView2.Columns("AzzeraImporti").Caption = "Azzera Importi"

            HideListGridColumnList("BilancioID,TotaleDare,TotaleAvere,EffettoSuPN,EffettoSuU,EffettoSuPNTotale,EffettoSuUTotale,Abilita,Note,StileID")

            ' Header and detail rows are linked on the same two keys that Confirm later uses in
            ' its Select filter.
            MasterFieldsList = "BilancioID,Numero"
            DetailFieldsList = "BilancioID,Numero"

            DetailDataSource("Rettifiche_Righe", 1) = RettificheRighe

            HideDetailListGridColumnList("Codice,BilancioID,Numero,Saldo,Escludi,CodAziendaDa,CodAziendaA")

            ListGrid.LookUpEdit_Interno.Properties.LookUpData.DataSource = ElencoTipiRettifiche.GetDataTable()
            ListGrid.LookUpEdit_Interno.Properties.PopulateColumns()
            ListGrid.LookUpEdit_Interno.Properties.LookUpData.DisplayField = "Descrizione"
            ListGrid.LookUpEdit_Interno.Properties.LookUpData.KeyField = "Tipo"
            ' Only the description is shown in the dropdown. When a header has no type, the
            ' localized NullString is shown instead.
            ListGrid.LookUpEdit_Interno.Properties.LookUpData.ListFields("Gruppo").Visible = False
            ListGrid.LookUpEdit_Interno.Properties.LookUpData.ListFields("Tipo").Visible = False
            ListGrid.LookUpEdit_Interno.Properties.NullString = ResourceMgr.GetObject("LookUpEdit_Interno_Nessuno")
            ListGrid.LookUpEdit_Interno.Properties.LookUpData.ListFields("Descrizione").Caption = ResourceMgr.GetObject("Caption_LookUpEdit_Interno_TipoRettifiche")
            ListGrid.MasterView.Columns("Tipo").ColumnEdit = ListGrid.LookUpEdit_Interno

            ' Each detail grid is configured by MyDetailView when it is expanded, not here.
            AddHandler ListGrid.ExpandingDetailView, AddressOf MyDetailView

            CmdToolBar.Buttons(4).Enabled = True

            ' Note is hidden as a column above but is shown as a numbered preview line under each
            ' header.
            ListGrid.GridView2.ViewOptions = ListGrid.GridView2.ViewOptions Or ViewOptionsFlags.ShowPreviewLineNumbers
            ListGrid.GridView2.ViewOptions = ListGrid.GridView2.ViewOptions Or ViewOptionsFlags.ShowPreview
            ListGrid.GridView2.PreviewFieldName = "Note"

            ListGrid.ColumnWidthList = "30,30,30,80,200"
            ' This sets the column widths of the detail grid of the relation, separately from the
            ' master widths.
            ListGrid.ColumnWidthList(RelationName) = "30,30,30,200,80,80"

        End If

        ListGrid.ColumnCaptionList = ResourceMgr.GetObject("ColumnCaptionList")

        ' The check columns (Abilita, Selezione, AzzeraImporti) are ticked in the grid.
        UnLockGrid()
        ' The lock list is set after UnLockGrid, so Numero and Descrizione are named as locked
        ' while the check columns stay editable.
        LockGridColumnList = "Numero,Descrizione"

    End Sub



    ''' <summary>
    ''' Sets up each detail grid as it expands. Dare and Avere get footer sums shown as a label plus
    ''' a whole number, cell formats come from the currency format, and sorting is turned off.
    ''' </summary>
    Public Sub MyDetailView(ByVal e As DevExpress.XtraGrid.ViewOperationEventArgs)
        wGridView = e.View
        wGridView.BehaviorOptions = wGridView.BehaviorOptions Or DevExpress.XtraGrid.Views.Grid.BehaviorOptionsFlags.Rows_AllowGroupCollapse Or DevExpress.XtraGrid.Views.Grid.BehaviorOptionsFlags.Rows_AllowMoveData
        wGridView.ViewOptions = wGridView.ViewOptions Or DevExpress.XtraGrid.Views.Grid.ViewOptionsFlags.ShowIndicator Or DevExpress.XtraGrid.Views.Grid.ViewOptionsFlags.ShowAutoFilterRow
        wGridView.Columns("Avere").SummaryItem.SummaryType = DevExpress.XtraGrid.SummaryItemType.Sum
        wGridView.Columns("Avere").SummaryItem.DisplayFormat = ResourceMgr.GetObject("Label_Totale") & " {0:n0}"
        Dim value As String = wGridView.Columns("Avere").SummaryItem.SummaryValue
        wGridView.Columns("Dare").SummaryItem.SummaryType = DevExpress.XtraGrid.SummaryItemType.Sum
        wGridView.Columns("Dare").SummaryItem.DisplayFormat = ResourceMgr.GetObject("Label_Totale") & " {0:n0}"
        value = wGridView.Columns("Dare").SummaryItem.SummaryValue
        wGridView.Columns("Avere").FormatType = FormatTypeEnum.Numeric
        wGridView.Columns("Avere").FormatString = AppEnv.FormatoValuta
        wGridView.Columns("Dare").FormatType = FormatTypeEnum.Numeric
        wGridView.Columns("Dare").FormatString = AppEnv.FormatoValuta
        ' Clearing this flag disables column sorting in the detail grid and leaves the other
        ' behaviour flags as they were.
        wGridView.BehaviorOptions = wGridView.BehaviorOptions And Not DevExpress.XtraGrid.Views.Grid.BehaviorOptionsFlags.Columns_AllowSort
        wGridView.Columns("Conto").Caption = ResourceMgr.GetObject("Caption_L1_Conto")
        wGridView.Columns("Sottoconto").Caption = ResourceMgr.GetObject("Caption_L1_Sottoconto")
        wGridView.Columns("TipoConto").Caption = ResourceMgr.GetObject("Caption_L1_Tipoconto")
        wGridView.Columns("Descrizione").Caption = ResourceMgr.GetObject("Caption_L1_Descrizione")
        wGridView.Columns("Dare").Caption = ResourceMgr.GetObject("Caption_L1_Dare")
        wGridView.Columns("Avere").Caption = ResourceMgr.GetObject("Caption_L1_Avere")
    End Sub

    ''' <summary>
    ''' Only acts once the form is back in read state. Save and undo both close the form but signal
    ''' different results, and other commands leave it open.
    ''' </summary>
    Private Sub Rettifiche_AfterExecDataEntryCommand() Handles MyBase.AfterExecDataEntryCommand

        If DataEntryStatus = AppWindows.MultiplePageForm.Operation.READ_RECORD Then
            If OperationSelected = AppWindows.MultiplePageForm.Operation.SAVE_RECORD Then
                RaiseEvent GeneraRettificato(True)
                Me.Close()
            ElseIf OperationSelected = AppWindows.MultiplePageForm.Operation.UNDO_RECORD Then
                RaiseEvent GeneraRettificato(False)
                Me.Close()
            End If
        End If

    End Sub

    Private Sub SelezionaRettifiche_CustomButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles MyBase.CustomButtonClick

        ' Confirm has a branch only for selection types 1 and 2.
        If e.Button.Equals(Me.btnConferma) Then
            Select Case Me.TipoSelezione
                Case 0
                Case 1
                    ' The open cell editor is closed first, so a tick the user has just made is
                    ' written to the row before the loop reads Selezione.
                    Me.ListGrid.GridView2.CloseEditor()

                    ' Walks every header with the cursor. For example, with headers 3 and 7
                    ' ticked, SelectedRow is raised twice, then the form closes once.
                    Me.RettificheTeste.MoveToFirst()
                    Do While Not RettificheTeste.NoMoreRows
                        If Me.RettificheTeste("Selezione") = True Then
                            ' Collects the detail rows that have the current header's BilancioID
                            ' and Numero. The result is an empty array if the header has no rows.
                            Dim Test As DataRow() = Me.RettificheRighe.GetDataTable.Select("BilancioID = " & Me.RettificheTeste("BilancioID") & " And Numero = " & Me.RettificheTeste("Numero"))
                            RaiseEvent SelectedRow(Test, Me.RettificheTeste("AzzeraImporti"))

                        End If
                        Me.RettificheTeste.GetNextRow()
                    Loop
                    Me.Close()
                Case 2
                    Me.ListGrid.GridView2.CloseEditor()

                    Me.RettificheTeste.MoveToFirst()
                    Do While Not RettificheTeste.NoMoreRows
                        If Me.RettificheTeste("Selezione") = True Then

                            ' The header row is taken before its detail rows, so that both can be
                            ' handed to the copy handler together.
                            Dim R As DataRow = Me.RettificheTeste.GetCurrentRow
                            Dim Test As DataRow() = Me.RettificheRighe.GetDataTable.Select("BilancioID = " & Me.RettificheTeste("BilancioID") & " And Numero = " & Me.RettificheTeste("Numero"))
                            RaiseEvent CopiaRettifica(R, Test, Me.RettificheTeste("AzzeraImporti"))

                        End If
                        Me.RettificheTeste.GetNextRow()
                    Loop
                    Me.Close()
            End Select
        ElseIf e.Button.Equals(Me.btnAnnullaSelezione) Then
            Me.Close()
        End If


    End Sub
End Class
End Namespace
