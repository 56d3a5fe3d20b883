''' <summary>
''' Regole dell'aggregato: the statements that make up an aggregated statement with their weights,
''' as AppBase.ParametriAggregatore sets them for a balance (GestioneRendiconto's btnAggregato).
''' </summary>
Public Class RegoleAggregato
    Inherits ParametriAggregatore

    Private ResourceMgr As Resources.ResourceManager = New Resources.ResourceManager(GetType(LangDesc))

    Public Sub New()
        MyBase.New()
    End Sub

    Private Sub RegoleAggregato_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = CType(ResourceMgr.GetObject("RegoleAggregato_Titolo"), String)
    End Sub

End Class
