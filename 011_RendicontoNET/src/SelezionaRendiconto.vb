' Configures a selection grid for balances. On load, the company code and company name columns get
' captions from the shared language resources. When the base class builds the periods grid, it
' calls CustomPeriodiBilanciGrid, which hides two columns, shows CodStruttura through a lookup
' editor and relabels it.
Imports AppBase
Imports AppObject
Imports DevExpress.XtraGrid

Partial Public Class SelezionaRendiconto

    Private ResourceMgr As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(LangDesc))

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#Region " Codice locale "

    Private Sub SelezionaRendiconto_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AppGrid1.ColumnCaption("CodAzienda") = ResourceMgr.GetObject("SelezionaRendiconto_colAzienda")
        AppGrid1.ColumnCaption("RagioneSociale") = ResourceMgr.GetObject("SelezionaRendiconto_colRagioneSociale")
    End Sub

    Protected Overrides Sub CustomPeriodiBilanciGrid(ByRef View As DevExpress.XtraGrid.Views.Grid.GridView)
        ' A VisibleIndex of -1 hides the column in a DevExpress grid but leaves its data in the
        ' view.
        View.Columns("Periodo").VisibleIndex = -1
        View.Columns("Tipo").VisibleIndex = -1
        View.Columns("CodStruttura").ColumnEdit = LookUpEdit
        View.Columns("DescBilancio").Caption = ResourceMgr.GetObject("SelezionaRendiconto_colBilancio")
        ' This caption is fixed in code rather than read from the resources, so it does not follow
        ' the language setting.
        View.Columns("CodStruttura").Caption = "Struttura"
        SetColumnStyle(View, View.Columns("CodStruttura"))
    End Sub

#End Region

End Class
