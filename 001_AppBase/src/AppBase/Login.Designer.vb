Namespace AppBase
    Partial Class Login
        Inherits System.Windows.Forms.Form

        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        Private components As System.ComponentModel.IContainer

        Protected Friend WithEvents Label1 As System.Windows.Forms.Label
        Protected Friend WithEvents TextEdit1 As DorleMex.XtraEditors.TextEdit
        Protected Friend WithEvents Label2 As System.Windows.Forms.Label
        Protected Friend WithEvents TextEdit2 As DorleMex.XtraEditors.TextEdit
        Protected Friend WithEvents Version As System.Windows.Forms.Label
        Friend WithEvents btnOK As System.Windows.Forms.Button
        Friend WithEvents btnAnnulla As System.Windows.Forms.Button

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.Label1 = New System.Windows.Forms.Label
            Me.TextEdit1 = New DorleMex.XtraEditors.TextEdit
            Me.Label2 = New System.Windows.Forms.Label
            Me.TextEdit2 = New DorleMex.XtraEditors.TextEdit
            Me.Version = New System.Windows.Forms.Label
            Me.btnOK = New System.Windows.Forms.Button
            Me.btnAnnulla = New System.Windows.Forms.Button
            Me.SuspendLayout()
            '
            'Label1
            '
            Me.Label1.Location = New System.Drawing.Point(24, 28)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(90, 16)
            Me.Label1.Text = "Utente"
            '
            'TextEdit1
            '
            Me.TextEdit1.Location = New System.Drawing.Point(120, 26)
            Me.TextEdit1.Name = "TextEdit1"
            Me.TextEdit1.Size = New System.Drawing.Size(200, 21)
            '
            'Label2
            '
            Me.Label2.Location = New System.Drawing.Point(24, 60)
            Me.Label2.Name = "Label2"
            Me.Label2.Size = New System.Drawing.Size(90, 16)
            Me.Label2.Text = "Password"
            '
            'TextEdit2
            '
            Me.TextEdit2.Location = New System.Drawing.Point(120, 58)
            Me.TextEdit2.Name = "TextEdit2"
            Me.TextEdit2.Size = New System.Drawing.Size(200, 21)
            '
            'Version
            '
            Me.Version.Location = New System.Drawing.Point(24, 128)
            Me.Version.Name = "Version"
            Me.Version.Size = New System.Drawing.Size(200, 16)
            Me.Version.Text = ""
            '
            'btnOK
            '
            Me.btnOK.Location = New System.Drawing.Point(136, 96)
            Me.btnOK.Name = "btnOK"
            Me.btnOK.Size = New System.Drawing.Size(90, 24)
            Me.btnOK.Text = "OK"
            '
            'btnAnnulla
            '
            Me.btnAnnulla.Location = New System.Drawing.Point(232, 96)
            Me.btnAnnulla.Name = "btnAnnulla"
            Me.btnAnnulla.Size = New System.Drawing.Size(90, 24)
            Me.btnAnnulla.Text = "Annulla"
            '
            'Login
            '
            Me.Controls.Add(Me.Label1)
            Me.Controls.Add(Me.TextEdit1)
            Me.Controls.Add(Me.Label2)
            Me.Controls.Add(Me.TextEdit2)
            Me.Controls.Add(Me.Version)
            Me.Controls.Add(Me.btnOK)
            Me.Controls.Add(Me.btnAnnulla)
            Me.ClientSize = New System.Drawing.Size(344, 152)
            Me.Name = "Login"
            Me.Text = "Login"
            Me.TextEdit2.Properties.PasswordChar = "*"c
            Me.AcceptButton = Me.btnOK
            Me.CancelButton = Me.btnAnnulla
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.ResumeLayout(False)
        End Sub

    End Class
End Namespace
