Namespace AppBase
    ''' <summary>
    ''' Parameters of the aggregation of the aggregated balance BilancioID (structure CodiceStruttura): which columns are aggregated into which,
    ''' whether the adjusted balances are used; Aggregatore does the work.
    ''' </summary>
    Public Class ParametriAggregatore

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        Public AppEnv As AppObject.AppEnv
        Public BilancioID As Integer
        Public CodiceStruttura As Integer
        Public Aggregatore As AggregatoreBilanci

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
            Dim Anomali As ContiAnomaliCollection

            Me.Cursor = Cursors.WaitCursor
            Try
                If Not Aggregatore.VerificaParametriBilanci(chkPrimaColonna.Checked, chkSecondaColonna.Checked, AppDBBaseClass.BilanciTeste.ColonneBilancio.Prima, AppDBBaseClass.BilanciTeste.ColonneBilancio.Seconda) Then
                    Exit Sub
                End If
                Anomali = Aggregatore.AggregaBilanciConVerificaConti(chkPrimaColonna.Checked, chkSecondaColonna.Checked, AppDBBaseClass.BilanciTeste.ColonneBilancio.Prima, AppDBBaseClass.BilanciTeste.ColonneBilancio.Seconda, chkRettificato.Checked)
            Finally
                Me.Cursor = Cursors.Default
            End Try
            Me.Close()
        End Sub

        Private Sub btnAnnulla_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAnnulla.Click
            Me.Close()
        End Sub

    End Class
End Namespace
