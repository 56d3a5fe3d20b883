''' <summary>
''' Strutture del rendiconto: the statement structures with their lines, kept as
''' AppBase.StruttureTeste keeps the balance structures.
''' </summary>
Public Class StruttureTesteRend
    Inherits StruttureTeste

    Private ResourceMgr As Resources.ResourceManager = New Resources.ResourceManager(GetType(LangDesc))

    Public Sub New()
        MyBase.New()
    End Sub

    Private Sub StruttureTesteRend_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = CType(ResourceMgr.GetObject("StruttureTesteRend_Titolo"), String)
    End Sub

End Class
