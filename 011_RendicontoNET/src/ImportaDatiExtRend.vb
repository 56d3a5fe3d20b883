''' <summary>
''' Dati del rendiconto: imports a file through a layout into the data of the chosen statement, as
''' AppBase.ImportaDatiExt does for a balance (GestioneRendiconto's btnDatiBilancio).
''' </summary>
Public Class ImportaDatiExtRend
    Inherits ImportaDatiExt

    Private ResourceMgr As Resources.ResourceManager = New Resources.ResourceManager(GetType(LangDesc))

    Public Sub New()
        MyBase.New()
    End Sub

    Private Sub ImportaDatiExtRend_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = CType(ResourceMgr.GetObject("ImportaDatiExtRend_Titolo"), String)
    End Sub

End Class
