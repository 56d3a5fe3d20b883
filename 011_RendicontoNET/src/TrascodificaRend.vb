''' <summary>
''' Trascodifica of a statement: the imported accounts mapped onto the statement structure, as
''' AppBase.Trascodifica maps them for a balance (GestioneRendiconto's btnTrascodifica).
''' </summary>
Public Class TrascodificaRend
    Inherits Trascodifica

    Private ResourceMgr As Resources.ResourceManager = New Resources.ResourceManager(GetType(LangDesc))

    Public Sub New()
        MyBase.New()
    End Sub

    Private Sub TrascodificaRend_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = CType(ResourceMgr.GetObject("TrascodificaRend_Titolo"), String)
    End Sub

End Class
