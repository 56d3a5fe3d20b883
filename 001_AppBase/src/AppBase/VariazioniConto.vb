Namespace AppBase
    ''' <summary>
    ''' Sub-accounts of the account Conto of the balance BilancioID with their adjustments (DEVariazioneConti), translation CodTraduzione.
    ''' </summary>
    Public Class VariazioniConto

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        Public AppEnv As AppObject.AppEnv
        Public BilancioID As Integer
        Public CodTraduzione As Integer
        Public Conto As String

        Private prvVariazioni As DEVariazioneConti
        Private VistaDati As AppDb.AppBindingManager

        ''' <summary>
        ''' The accounts' manual amounts (RettificaImporto) are the only cells that can be edited: the
        ''' balance check puts them in place of the amounts worked out.
        ''' </summary>
        Private Sub VariazioniConto_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            prvVariazioni = New DEVariazioneConti(AppEnv.EnvConnLocal.Conn, "VariazioniConto", BilancioID, CodTraduzione, Conto)
            prvVariazioni.GetTable()
            VistaDati = New AppDb.AppBindingManager(Me.BindingContext, prvVariazioni)
            VistaDati.BindToComponent(AppGrid1)
            For Each Colonna As DevExpress.XtraGrid.Columns.GridColumn In AppGrid1.GridView2.Columns
                Colonna.VisibleIndex = Array.IndexOf(New String() {"Conto", "Descrizione", "Importo", "RettificaImporto"}, Colonna.FieldName)
            Next
            For Each Colonna As String In New String() {"Conto", "Descrizione", "Importo"}
                AppGrid1.GridView2.Columns(Colonna).ColumnEdit = AppGrid1.TextEditLocked
            Next
            AppGrid1.GridView2.BehaviorOptions = AppGrid1.GridView2.BehaviorOptions Or CType(16, DevExpress.XtraGrid.Views.Grid.BehaviorOptionsFlags)
            AppGrid1.ColumnCaption("RettificaImporto") = "Importo manuale"
            Me.Text = "Variazioni Conto " & Conto
        End Sub

        Private Sub btnSalva_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSalva.Click
            AppGrid1.GridView2.CloseEditor()
            VistaDati.Update()
        End Sub

        Private Sub btnChiudi_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChiudi.Click
            Me.Close()
        End Sub

    End Class
End Namespace
