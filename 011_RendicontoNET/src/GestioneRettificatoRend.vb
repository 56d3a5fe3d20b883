''' <summary>
''' Rendiconto rettificato: the adjusted statements of the fund, as AppBase.GestioneRettificato
''' keeps the adjusted balances; its detail and its print parameters are the funds' versions
''' (DettaglioRettificatoRend, ParametriLayoutRend).
''' </summary>
Public Class GestioneRettificatoRend
    Inherits GestioneRettificato

    Private ResourceMgr As Resources.ResourceManager = New Resources.ResourceManager(GetType(LangDesc))

    Public Sub New()
        MyBase.New(Nothing)
    End Sub

    Private Sub GestioneRettificatoRend_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = CType(ResourceMgr.GetObject("GestioneRettificatoRend_Titolo"), String)
    End Sub

    ''' <summary>
    ''' Dettaglio opens the funds' detail when the adjusted statement exists; every other button,
    ''' and the message for a statement not yet adjusted, are the base screen's.
    ''' </summary>
    Protected Overrides Sub ToolBar1_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs)
        If e.Button.Equals(Dettaglio) AndAlso Not (prvTesteBilancio("Rettificato") Is DBNull.Value OrElse prvTesteBilancio("Rettificato") = 0) Then
            Dim frmDettaglioRend As New DettaglioRettificatoRend
            Me.OpenFormDettBilRett(frmDettaglioRend)
        Else
            MyBase.ToolBar1_ButtonClick(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Any value other than 1 makes the layout parameters window show the CategBil_Ret description.
    ''' </summary>
    Protected Overrides Function CreateParametriLayoutForm() As ParametriLayout
        Return New ParametriLayoutRend(2)
    End Function

End Class
