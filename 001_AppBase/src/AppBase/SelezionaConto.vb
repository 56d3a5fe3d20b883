' Lets the user pick an account from a master-detail grid, with accounts in the master view and
' their sub-accounts in the detail view, linked by the Conto field. The caller sets the public
' fields before the form loads. Load then builds both data objects from those fields and binds
' them to the grid. It also applies styles, formats and captions, and hooks the detail-expansion
' handler. A double-click on an allowed level raises SelectedRow with the focused DataRow and
' closes the form. The context menu changes the search bar and the TipoConto filters on the master
' view only.
Imports System.Resources
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DorleMex.Utils
Imports AppDb

Namespace AppBase
Public Class SelezionaConto
    Inherits AppWindows.MultiplePageForm

    Public Sub New()
        MyBase.New()

        'Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        'Aggiungere il codice di inizializzazione dopo la chiamata a InitializeComponent
    End Sub

    ' Declare data objects.
    '
    Private RigheConti As DESelezionaConto
    Private RigheSottoConti As DESelezionaConto
    Private Stili As AppDBBaseClass.Stili

    ' Declare a row object.
    '
    Private wrow As DataRow
    Private wGridView As GridView

    'Dichiara gli oggetti comuni
    Public AppEnv As AppObject.AppEnv
    'Dichiara le informazioni relative alla puntata ed al search
    Public CodiceStruttura As Integer = -1
    ''' <summary>
    ''' Used as the data key only when CodiceStruttura keeps its default of -1 (any negative value),
    ''' together with the local connection instead of the global one.
    ''' </summary>
    Public BilancioID As Integer
    Public CodiceTraduzione As Integer

    Enum TipoSelezione
        Tutti
        Conto
        Sottoconto
    End Enum

    ''' <summary>
    ''' With the default Sottoconto, double-clicks on the master view are ignored; Conto ignores the
    ''' detail view; Tutti accepts both.
    ''' </summary>
    Public Selezione As TipoSelezione = TipoSelezione.Sottoconto

    ''' <summary>
    ''' Raised ByRef with the focused row just before the form closes, so callers must subscribe
    ''' before showing the form.
    ''' </summary>
    Public Event SelectedRow(ByRef Row As System.Data.DataRow)

    'Dichiara il tipo di Conto da visualizzare
    Public TipoContoParametro As String
    ''' <summary>
    ''' An empty value selects the constructors that take TipoContoParametro; any other value
    ''' selects the overload taking SwitchParametro, and TipoContoParametro is then not passed. In
    ''' VB a Nothing string compares equal to "", so an unset field counts as empty.
    ''' </summary>
    Public SwitchParametro As String

    ''' <summary>
    ''' WithEvents lets the Handles clauses below attach DoubleClick as soon as the views are
    ''' assigned in Load.
    ''' </summary>
    Private WithEvents ViewSottoconti As GridView
    Private WithEvents ViewConti As GridView

    ' Dichiara le risorse utilizzate per la lingua
    Private ResourceMgr As New ResourceManager("AppBase._SelezionaConto", System.Reflection.Assembly.GetExecutingAssembly())

    ''' <summary>
    ''' Every data object is built here from the public fields, so AppEnv and the selection fields
    ''' must be set before the form is shown.
    ''' </summary>
    Private Sub SelezionaConto_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim TmpStyleFormatCondition As StyleFormatCondition

        Me.Text = ResourceMgr.GetObject("Form_Caption")

        'Personalizza la Videata
        RicercaPanel.Top = 8
        CmdToolBar.Visible = False
        BottonPanel.Visible = False
        StatusBarVisible = False

        ' Initialize the Query object with the connection
        ' and query strings.
        If CodiceStruttura >= 0 Then
            ' Four combinations: the structure mode (CodiceStruttura >= 0) uses the global
            ' connection and the structure code, the other mode uses the local connection and
            ' BilancioID; each mode then chooses the overload by SwitchParametro.
            If SwitchParametro = "" Then
                RigheConti = New DESelezionaConto(AppEnv.EnvConnGlobal.Conn, "Conti", True, CodiceStruttura, CodiceTraduzione, DESelezionaConto.TipoConto.Conto, TipoContoParametro)
                RigheSottoConti = New DESelezionaConto(AppEnv.EnvConnGlobal.Conn, "SottoConti", True, CodiceStruttura, CodiceTraduzione, DESelezionaConto.TipoConto.SottoConto, TipoContoParametro)
            Else
                RigheConti = New DESelezionaConto(AppEnv.EnvConnGlobal.Conn, "Conti", True, CodiceStruttura, CodiceTraduzione, SwitchParametro, DESelezionaConto.TipoConto.Conto)
                RigheSottoConti = New DESelezionaConto(AppEnv.EnvConnGlobal.Conn, "SottoConti", True, CodiceStruttura, CodiceTraduzione, SwitchParametro, DESelezionaConto.TipoConto.SottoConto)
            End If
        Else
            If SwitchParametro = "" Then
                RigheConti = New DESelezionaConto(AppEnv.EnvConnLocal.Conn, "Conti", False, BilancioID, CodiceTraduzione, DESelezionaConto.TipoConto.Conto, TipoContoParametro)
                RigheSottoConti = New DESelezionaConto(AppEnv.EnvConnLocal.Conn, "SottoConti", False, BilancioID, CodiceTraduzione, DESelezionaConto.TipoConto.SottoConto, TipoContoParametro)
            Else
                RigheConti = New DESelezionaConto(AppEnv.EnvConnLocal.Conn, "Conti", False, BilancioID, CodiceTraduzione, SwitchParametro, DESelezionaConto.TipoConto.Conto)
                RigheSottoConti = New DESelezionaConto(AppEnv.EnvConnLocal.Conn, "SottoConti", False, BilancioID, CodiceTraduzione, SwitchParametro, DESelezionaConto.TipoConto.SottoConto)
            End If
        End If

        ' Styles are always read from the global connection, whatever mode was chosen above.
        Stili = New AppDBBaseClass.Stili(AppEnv.EnvConnGlobal.Conn, "Stili")
        Stili.GetTable()
        ListGrid.LoadStyles(Stili)

        'Carica i dettagli
        DataSource = RigheConti
        HideListGridColumnList("BilancioID,Sottoconto,TipoConto,Parametro,Cambio,Decimali,DecimaliSD,Escludi,Rettifiche,Somma,CodStile,ContoEsterno,ColonnaStampa,GruppoStampa,CodTraduzione,Formula,ThereIsTrad,ThereIsFor")

        ' The master and detail lists are both "Conto", so each account row shows the sub-account
        ' rows that have the same Conto value.
        MasterFieldsList = "Conto"
        DetailFieldsList = "Conto"
        ' The relation name "Conti_Sottoconti" must match the name used with ChildView below, or
        ' the detail view reference will not point at this relation.
        DetailDataSource("Conti_Sottoconti", 1) = RigheSottoConti
        HideDetailListGridColumnList("BilancioID,Conto,TipoConto,Parametro,Decimali,DecimaliSD,Escludi,Rettifiche,Somma,CodStile,ContoEsterno,ColonnaStampa,GruppoStampa,CodTraduzione,Formula,ThereIsTrad,ThereIsFor")
        ' In structure mode the amount columns are hidden at both levels; the detail list is given
        ' in full again with the amount fields added.
        If CodiceStruttura >= 0 Then
            HideListGridColumnList("Importo,ImportoSD")
            HideDetailListGridColumnList("BilancioID,Conto,TipoConto,Parametro,Importo,Cambio,ImportoSD,Decimali,DecimaliSD,Escludi,Rettifiche,Somma,CodStile,ContoEsterno,ColonnaStampa,GruppoStampa,CodTraduzione,Formula,ThereIsTrad,ThereIsFor")
        End If

        ' Conto and the amounts are locked in the master view, and only Sottoconto is locked in
        ' the detail view.
        LockGridColumnList = "Conto,Importo,ImportoSD"
        LockDetailGridColumnList = "Sottoconto"

        ' Widths are applied in column order to the visible columns, with a separate list for the
        ' relation's detail view.
        ListGrid.ColumnWidthList = "80,300,120,100,100,100"
        ListGrid.ColumnWidthList(RelationName) = "75,300,70,70,70,100,100"

        ' Get a reference to the associated GridView object.
        '
        ViewConti = ListGrid.GridView2
        ViewSottoconti = ListGrid.ChildView("Conti_Sottoconti")

        ' Set the currency format to the Importo column.
        ' 
        ListGrid.MasterView.Columns("Importo").FormatType = FormatTypeEnum.Numeric
        ListGrid.MasterView.Columns("Importo").FormatString = AppEnv.FormatoValuta
        ListGrid.MasterView.Columns("ImportoSD").FormatType = FormatTypeEnum.Numeric
        ListGrid.MasterView.Columns("ImportoSD").FormatString = AppEnv.FormatoValuta

        ListGrid.AutoRowHeight = True
        ListGrid.AutoRowHeight("MasterDetail") = True

        ' Adds one format condition per style row to the master view. It matches rows whose
        ' CodStile equals that row's Codice, and the final True applies the format to the whole
        ' row. The loop reuses the class-level wrow field as its variable.
        For Each wrow In Stili.GetDataTable().Rows
            TmpStyleFormatCondition = New StyleFormatCondition(FormatConditionEnum.Equal, Nothing, wrow("Codice").ToString, wrow("Codice"), 0, CType(CType(ListGrid.MainView, DevExpress.XtraGrid.Views.Grid.GridView), DevExpress.XtraGrid.Views.Grid.GridView).Columns("CodStile"), True)
            ListGrid.GridView2.FormatConditions.Add(TmpStyleFormatCondition)
        Next

        ' Add handler for master-detail
        AddHandler ListGrid.ExpandingDetailView, AddressOf MyDetailView

        ListGrid.ColumnCaptionList = ResourceMgr.GetObject("Col_Caption")

        ListGrid.ContextMenu = ContextMenu1
    End Sub

    ''' <summary>
    ''' Runs on every detail expansion because each expanded detail gets its own view. Formats and
    ''' captions set on the master view do not carry over, so they are applied again here. The last
    ''' expanded view is kept in wGridView.
    ''' </summary>
    Public Sub MyDetailView(ByVal e As DevExpress.XtraGrid.ViewOperationEventArgs)

        wGridView = CType(e.View, GridView)

        ' Set the currency format to the Importo column.
        ' 
        wGridView.Columns("Importo").FormatType = FormatTypeEnum.Numeric
        wGridView.Columns("Importo").FormatString = AppEnv.FormatoValuta
        wGridView.Columns("ImportoSD").FormatType = FormatTypeEnum.Numeric
        wGridView.Columns("ImportoSD").FormatString = AppEnv.FormatoValuta

        ' Set the column captions of the detail view.
        '
        wGridView.Columns("Sottoconto").Caption = ResourceMgr.GetObject("Caption_L1_Sottoconto")
        wGridView.Columns("Descrizione").Caption = ResourceMgr.GetObject("Caption_L1_Descrizione")
        wGridView.Columns("Importo").Caption = ResourceMgr.GetObject("Caption_L1_Importo")
        wGridView.Columns("Cambio").Caption = ResourceMgr.GetObject("Caption_L1_Cambio")
        wGridView.Columns("ImportoSD").Caption = ResourceMgr.GetObject("Caption_L1_ImportoSD")

    End Sub

    ''' <summary>
    ''' Closes the form even when no row is raised, for example if GetSelectedRow finds no data row.
    ''' </summary>
    Private Sub ViewSottoconti_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewSottoconti.DoubleClick
        If Selezione = TipoSelezione.Conto Then
            Exit Sub
        End If
        GetSelectedRow(sender)
        Me.Close()
    End Sub

    Private Sub ViewConti_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewConti.DoubleClick
        If Selezione = TipoSelezione.Sottoconto Then
            Exit Sub
        End If
        GetSelectedRow(sender)
        Me.Close()
    End Sub

    Private Sub GetSelectedRow(ByVal sender As Object)
        Dim View As GridView
        Dim RigaSelezionata As DataRow

        View = CType(sender, GridView)
        ' GetDataRow returns Nothing when the focused handle is not a data row, such as a group
        ' row; no event is raised then.
        RigaSelezionata = View.GetDataRow(View.FocusedRowHandle)

        If Not RigaSelezionata Is Nothing Then
            RaiseEvent SelectedRow(RigaSelezionata)
        End If
    End Sub

    Private Sub AttivaFiltro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AttivaFiltro.Click
        ' The menu item does not toggle itself, so the check state is flipped by hand and mirrored
        ' to the search bar.
        AttivaFiltro.Checked = Not AttivaFiltro.Checked
        ListGrid.ShowSearchBar = AttivaFiltro.Checked
    End Sub

    Private Sub AnnullaFiltroCol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AnnullaFiltroCol.Click
        ' Both filter resets act on the master view only; detail views keep their own filters.
        ListGrid.RemoveColumnFilter(ListGrid.GridView2)
    End Sub

    Private Sub AnnullaFiltro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AnnullaFiltro.Click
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

    Private Sub ContoEconomico_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContoEconomico.Click
        ' The value carries its own quotes and an Or clause, so once placed into the filter text
        ' it matches both R and C account types.
        SelTipoConto(sender, "R%' Or TipoConto Like 'C")
    End Sub

    ''' <summary>
    ''' Parameters are ByRef but only read. sender is late-bound, so the Checked assignment resolves
    ''' at runtime on the clicked menu item. All items are unchecked first so that only one type
    ''' shows as active.
    ''' </summary>
    Private Sub SelTipoConto(ByRef sender As Object, ByRef Tipo As String)
        'Togli check a tutti gli elementi di menu
        Dim MenuItem1 As MenuItem
        For Each MenuItem1 In SelezionaTipoConto.MenuItems
            MenuItem1.Checked = False
        Next
        sender.Checked = True
        ListGrid.ApplyColumnFilter(ListGrid.GridView2, "TipoConto", Tipo)
    End Sub

    Private Sub Tutti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tutti.Click
        'Togli check a tutti gli elementi di menu
        Dim MenuItem1 As MenuItem
        For Each MenuItem1 In SelezionaTipoConto.MenuItems
            MenuItem1.Checked = False
        Next
        Tutti.Checked = True
        ' Removes only the TipoConto filter, so other column filters and the search bar stay as
        ' they are.
        ListGrid.RemoveColumnFilter(ListGrid.GridView2, "TipoConto")
    End Sub
End Class
End Namespace
