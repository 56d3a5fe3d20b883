''' <summary>
''' Dettaglio of a statement: its accounts and sub-accounts as AppBase.DettaglioBilancio shows a
''' balance's, with the funds' squaring layout (QuadraturaLayoutRend).
''' </summary>
Public Class DettaglioRendiconto
    Inherits DettaglioBilancio

    Private ResourceMgr As Resources.ResourceManager = New Resources.ResourceManager(GetType(LangDesc))

    Public Sub New()
        MyBase.New(Nothing)
    End Sub

    Private Sub DettaglioRendiconto_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = CType(ResourceMgr.GetObject("DettaglioRendiconto_Titolo"), String)
    End Sub

    ''' <summary>
    ''' The squaring of a statement is laid out by the funds' version of the layout window.
    ''' </summary>
    Protected Overrides Function CreateFormQuadraturaLayout() As QuadraturaLayout
        Return New QuadraturaLayoutRend
    End Function

End Class
