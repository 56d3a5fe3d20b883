' A lookup form that shows extra-data header rows in a master grid, with their detail rows nested
' under each, both loaded for one BilancioID. The caller must set AppEnv and BilancioID before the
' form loads, since Load builds both data sources from them. Double-clicking a detail row passes
' that row to SelectedRow handlers and closes the form.
Imports AppObject
Imports DocumentManager
Imports AppDB
Imports AppDBBaseClass
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns

Namespace AppBase
Public Class SelezionaDatiExtra
	Inherits AppWindows.MultiplePageForm
    Private DatiExtra As DESelezionaDatiExtra
    Private DatiExtraTeste As DESelezionaDatiExtraTeste
    Private wGridView As DevExpress.XtraGrid.Views.Grid.GridView

    Public AppEnv As AppObject.AppEnv
    Public BilancioID As Integer

    ''' <summary>
    ''' Raised only from the detail view's double-click, and only with a non-null row.
    ''' </summary>
    Public Event SelectedRow(ByRef Row As DataRow)
    Private WithEvents DetailView As DevExpress.XtraGrid.Views.Grid.GridView

    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

#Region "Dichiarazioni"
    Private Sub SelezionaConto_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.RicercaPanel.Top = 8
        Me.CmdToolBar.Visible = False
        Me.BottonPanel.Visible = False
        Me.StatusBarVisible = False

        Me.DatiExtraTeste = New DESelezionaDatiExtraTeste(Me.AppEnv.EnvConnLocal.Conn, "DatiExtraTeste", Me.BilancioID)
        Me.DatiExtra = New DESelezionaDatiExtra(Me.AppEnv.EnvConnLocal.Conn, "DatiExtra", Me.BilancioID)
        Me.DataSource = Me.DatiExtraTeste
        ' Master and detail rows are paired on CodDefinizione.
        Me.MasterFieldsList = "CodDefinizione"
        Me.DetailFieldsList = "CodDefinizione"
        ' The relation name must match the one passed to ChildView below, or DetailView stays
        ' unbound and double-clicks are never handled.
        Me.DetailDataSource("DatiExtraTeste_DatiExtra", 1) = Me.DatiExtra
        Me.HideDetailListGridColumnList("CodDefinizione,CodInterno")

        Me.ListGrid.ColumnWidthList = "80,300"
        Me.ListGrid.ColumnCaptionList = "CodDefinizione;Codice Definizione"

        Me.DetailView = Me.ListGrid.ChildView("DatiExtraTeste_DatiExtra")
        ' Fires each time a detail is expanded, so every expanded detail view gets the same
        ' formatting.
        AddHandler ListGrid.ExpandingDetailView, AddressOf Me.MyDetailView

    End Sub

    Public Sub MyDetailView(ByVal e As DevExpress.XtraGrid.ViewOperationEventArgs)
        Me.wGridView = e.View

        ' Expects the detail data to have Valore, Codice and Descrizione columns.
        Me.wGridView.Columns("Valore").FormatType = FormatTypeEnum.eCurrency
        Me.wGridView.Columns("Valore").FormatString = Me.AppEnv.FormatoValuta

        Me.wGridView.Columns("Codice").Width = 75
        Me.wGridView.Columns("Descrizione").Width = 200
        Me.wGridView.Columns("Valore").Width = 100
    End Sub

    Private Sub DetailView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DetailView.DoubleClick
        Dim wView As DevExpress.XtraGrid.Views.Grid.GridView
        Dim wRow As DataRow
        wView = CType(sender, DevExpress.XtraGrid.Views.Grid.GridView)
        ' If no data row has focus, wRow is Nothing and no event is raised, but the form still
        ' closes.
        wRow = wView.GetDataRow(wView.FocusedRowHandle)
        If Not wRow Is Nothing Then
            RaiseEvent SelectedRow(wRow)
        End If
        Me.Close()
    End Sub
#End Region

End Class
End Namespace
