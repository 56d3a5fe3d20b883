''' <summary>
''' Importazione dati of the funds: one file with the statement data of many funds, as
''' AppBase.ImportazioneDati imports it for the companies.
''' </summary>
Public Class ImportazioneDatiRend
    Inherits ImportazioneDati

    Private ResourceMgr As Resources.ResourceManager = New Resources.ResourceManager(GetType(LangDesc))

    Public Sub New()
        MyBase.New()
    End Sub

    Private Sub ImportazioneDatiRend_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = CType(ResourceMgr.GetObject("ImportazioneDatiRend_Titolo"), String)
    End Sub

End Class
