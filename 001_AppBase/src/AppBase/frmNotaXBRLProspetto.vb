Namespace AppBase
    ''' <summary>
    ''' One schedule (prospetto) of an XBRL note: the table LinkTabella of the note CodNota filled for the schedule ProspettoId / CodProspetto
    ''' of the taxonomy CodTassonomia, from the balance CodBilColl of structure CodStrutturaBil.
    ''' </summary>
    Public Class frmNotaXBRLProspetto

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        Public AppEnv As AppObject.AppEnv
        Public CodNota As Integer
        Public CodTassonomia As Integer
        Public CodTraduzione As Integer
        Public ProspettoId As Integer
        Public CodProspetto As String
        Public LinkTabella As String
        Public TipoProspetto As String
        Public DescProspetto As String
        Public CodStrutturaBil As Integer
        Public CodBilColl As Integer

        Private Sub frmNotaXBRLProspetto_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            Me.Text = "Prospetto " & CodProspetto & " - " & DescProspetto
        End Sub

        Private Sub btnChiudi_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChiudi.Click
            Me.Close()
        End Sub

    End Class
End Namespace
