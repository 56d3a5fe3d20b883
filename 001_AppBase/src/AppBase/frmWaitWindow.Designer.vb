Namespace AppBase
    Partial Class frmWaitWindow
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

        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.Label1 = New System.Windows.Forms.Label
            Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
            Me.SuspendLayout()
            '
            'Label1
            '
            Me.Label1.Location = New System.Drawing.Point(12, 12)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(360, 20)
            Me.Label1.Text = "Generazione del documento in corso..."
            '
            'ProgressBar1
            '
            Me.ProgressBar1.Location = New System.Drawing.Point(12, 40)
            Me.ProgressBar1.Name = "ProgressBar1"
            Me.ProgressBar1.Size = New System.Drawing.Size(360, 20)
            Me.ProgressBar1.Minimum = 0
            Me.ProgressBar1.Maximum = 100
            '
            'frmWaitWindow
            '
            Me.ClientSize = New System.Drawing.Size(384, 74)
            Me.ControlBox = False
            Me.Controls.Add(Me.ProgressBar1)
            Me.Controls.Add(Me.Label1)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.Name = "frmWaitWindow"
            Me.ShowInTaskbar = False
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.Text = "Attendere"
            Me.TopMost = True
            Me.ResumeLayout(False)
        End Sub

    End Class
End Namespace
