''' <summary>
''' Parametri del rendiconto: each fund's statement parameters, kept as AppBase.ParametriBilancio
''' keeps a company's.
''' </summary>
Public Class ParametriRendiconto
    Inherits ParametriBilancio

    Private ResourceMgr As Resources.ResourceManager = New Resources.ResourceManager(GetType(LangDesc))

    Public Sub New()
        MyBase.New()
    End Sub

    Private Sub ParametriRendiconto_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = CType(ResourceMgr.GetObject("ParametriRendiconto_Titolo"), String)
    End Sub

End Class
