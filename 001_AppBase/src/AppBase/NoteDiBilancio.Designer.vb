Namespace AppBase
    Partial Class NoteDiBilancio
        Inherits AppWindows.SinglePageForm

        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        Private components As System.ComponentModel.IContainer

        Friend WithEvents lblContenuto As System.Windows.Forms.Label
        Friend WithEvents txtContenuto As DorleMex.XtraEditors.MemoEdit

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.lblContenuto = New System.Windows.Forms.Label
            Me.txtContenuto = New DorleMex.XtraEditors.MemoEdit
            Me.SuspendLayout()
            '
            'lblContenuto
            '
            Me.lblContenuto.Location = New System.Drawing.Point(16, 19)
            Me.lblContenuto.Name = "lblContenuto"
            Me.lblContenuto.Size = New System.Drawing.Size(150, 16)
            Me.lblContenuto.Text = "Note"
            '
            'txtContenuto
            '
            Me.txtContenuto.Location = New System.Drawing.Point(174, 16)
            Me.txtContenuto.Name = "txtContenuto"
            Me.txtContenuto.Size = New System.Drawing.Size(260, 120)
            '
            'NoteDiBilancio
            '
            Me.DataEntryPanel.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblContenuto, Me.txtContenuto})
            Me.ClientSize = New System.Drawing.Size(600, 440)
            Me.Name = "NoteDiBilancio"
            Me.Text = "Note di Bilancio"
            Me.ResumeLayout(False)
        End Sub

    End Class
End Namespace
