''' <summary>
''' Importazione tabelle of the funds: one file with the table data of many funds, as
''' AppBase.ImportazioneTabelle imports it for the companies.
''' </summary>
Public Class ImportazioneTabelleRend
    Inherits ImportazioneTabelle

    Private ResourceMgr As Resources.ResourceManager = New Resources.ResourceManager(GetType(LangDesc))

    Public Sub New()
        MyBase.New()
    End Sub

    Private Sub ImportazioneTabelleRend_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = CType(ResourceMgr.GetObject("ImportazioneTabelleRend_Titolo"), String)
    End Sub

End Class
