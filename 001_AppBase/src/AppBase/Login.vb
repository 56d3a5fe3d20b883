Namespace AppBase
    ''' <summary>
    ''' Login window of the programs (base of LoginNota): opens the global connection of the settings and checks user name
    ''' and password through AppEnv.EnvLogin against the users of the global database. AppClose is True when the user gives
    ''' up, and the program then ends. Without a working connection (first run, settings still to be written) the window
    ''' lets the program go on: the main window then offers only Configurazione.
    ''' </summary>
    Public Class Login

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        Public AppEnv As AppObject.AppEnv
        ' Stays True unless OK lets the program go on, so closing the window also ends the program.
        Public AppClose As Boolean = True

        Private Sub Login_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            Version.Text = "Versione " & System.Windows.Forms.Application.ProductVersion
        End Sub

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
            Me.Cursor = Cursors.WaitCursor
            If Not AppEnv.EnvConnGlobal.Conn.State = ConnectionState.Open Then AppEnv.EnvConnGlobal.EnvConnOpen()
            Me.Cursor = Cursors.Default

            If AppEnv.EnvConnGlobal.EnvConnState = ConnectionState.Open Then
                AppEnv.EnvLogin.UserName = TextEdit1.Text
                ' With Settings/EncryptedPwd = "1" the Utenti screen stores the hash of the password.
                If AppEnv.EncryptedPwd Then
                    AppEnv.EnvLogin.Password = AppObject.AppEnv.HashPwd(TextEdit2.Text)
                Else
                    AppEnv.EnvLogin.Password = TextEdit2.Text
                End If
                AppEnv.EnvLogin.GetLogin(AppEnv.EnvConnGlobal.Conn, AppEnv.CodiceApplicazione)
                If AppEnv.EnvLogin.LoginState = AppObject.EnvLoginState.AppClose Then
                    MsgBox("Utente o password non validi.", MsgBoxStyle.Exclamation, Me.Text)
                    TextEdit2.Text = ""
                    TextEdit1.Focus()
                    Exit Sub
                End If
                ' The program version must reach the one the database asks for (Configurazione.VersionePRG).
                AppEnv.GetVersionDB()
                If Not AppEnv.CheckVersion() Then
                    MsgBox("La versione del programma (" & AppEnv.Version & ") è precedente a quella richiesta dal database (" & AppEnv.VersionRequest & ").", MsgBoxStyle.Critical, Me.Text)
                    AppClose = True
                    Me.DialogResult = DialogResult.Cancel
                    Me.Close()
                    Exit Sub
                End If
            End If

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
