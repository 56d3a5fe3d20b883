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

        Private Sub VariazioniConto_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            prvVariazioni = New DEVariazioneConti(AppEnv.EnvConnLocal.Conn, "VariazioniConto", BilancioID, CodTraduzione, Conto)
            prvVariazioni.Param(0) = BilancioID
            prvVariazioni.GetTable()
            VistaDati = New AppDb.AppBindingManager(Me.BindingContext, prvVariazioni)
            VistaDati.BindToComponent(AppGrid1)
            Me.Text = "Variazioni Conto " & Conto
        End Sub

        Private Sub btnChiudi_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChiudi.Click
            Me.Close()
        End Sub

    End Class
End Namespace
