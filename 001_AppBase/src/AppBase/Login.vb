Namespace AppBase
    ''' <summary>
    ''' Login window of the programs (base of LoginNota): user name and password checked through AppEnv.EnvLogin against the users
    ''' of the global database. AppClose is True when the user gives up, and the program then ends.
    ''' </summary>
    Public Class Login

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        Public AppEnv As AppObject.AppEnv
        Public AppClose As Boolean = False

        Private Sub Login_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            Version.Text = "Versione " & System.Windows.Forms.Application.ProductVersion
        End Sub

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
            AppEnv.EnvLogin.UserName = TextEdit1.Text
            AppEnv.EnvLogin.Password = TextEdit2.Text
            AppClose = False
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End Sub

        Private Sub btnAnnulla_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAnnulla.Click
            AppClose = True
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
        End Sub

    End Class
End Namespace
