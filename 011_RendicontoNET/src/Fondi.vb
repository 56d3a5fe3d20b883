''' <summary>
''' Anagrafica dei fondi: the register of AppBase.Aziende, in which Rendiconto.NET keeps its funds
''' (a new fund gets its own database as a new company does).
''' </summary>
Public Class Fondi
    Inherits Aziende

    Private ResourceMgr As Resources.ResourceManager = New Resources.ResourceManager(GetType(LangDesc))

    Public Sub New()
        MyBase.New(Nothing)
    End Sub

    Private Sub Fondi_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = CType(ResourceMgr.GetObject("Fondi_Titolo"), String)
        Label6.Text = CType(ResourceMgr.GetObject("Fondi_Titolo"), String)
        Label8.Text = CType(ResourceMgr.GetObject("Fondi_Label8"), String)
    End Sub

End Class
