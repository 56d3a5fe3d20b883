Namespace AppBase
    Partial Class NoteDiBilancio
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

        Friend WithEvents lblContenuto As System.Windows.Forms.Label
        Friend WithEvents txtContenuto As System.Windows.Forms.TextBox
        Friend WithEvents btnSalva As System.Windows.Forms.Button
        Friend WithEvents btnChiudi As System.Windows.Forms.Button

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.lblContenuto = New System.Windows.Forms.Label
            Me.txtContenuto = New System.Windows.Forms.TextBox
            Me.btnSalva = New System.Windows.Forms.Button
            Me.btnChiudi = New System.Windows.Forms.Button
            Me.SuspendLayout()
            '
            'lblContenuto
            '
            Me.lblContenuto.BackColor = System.Drawing.Color.LightBlue
            Me.lblContenuto.Location = New System.Drawing.Point(8, 8)
            Me.lblContenuto.Name = "lblContenuto"
            Me.lblContenuto.Size = New System.Drawing.Size(464, 20)
            Me.lblContenuto.Text = "Note del bilancio"
            '
            'txtContenuto
            '
            Me.txtContenuto.Location = New System.Drawing.Point(8, 32)
            Me.txtContenuto.AcceptsReturn = True
            Me.txtContenuto.Multiline = True
            Me.txtContenuto.Name = "txtContenuto"
            Me.txtContenuto.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
            Me.txtContenuto.Size = New System.Drawing.Size(464, 220)
            Me.txtContenuto.TabIndex = 0
            '
            'btnSalva
            '
            Me.btnSalva.Location = New System.Drawing.Point(304, 262)
            Me.btnSalva.Name = "btnSalva"
            Me.btnSalva.Size = New System.Drawing.Size(80, 26)
            Me.btnSalva.TabIndex = 1
            Me.btnSalva.Text = "Salva"
            '
            'btnChiudi
            '
            Me.btnChiudi.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.btnChiudi.Location = New System.Drawing.Point(392, 262)
            Me.btnChiudi.Name = "btnChiudi"
            Me.btnChiudi.Size = New System.Drawing.Size(80, 26)
            Me.btnChiudi.TabIndex = 2
            Me.btnChiudi.Text = "Chiudi"
            '
            'NoteDiBilancio
            '
            Me.AcceptButton = Me.btnSalva
            Me.CancelButton = Me.btnChiudi
            Me.ClientSize = New System.Drawing.Size(480, 296)
            Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblContenuto, Me.txtContenuto, Me.btnSalva, Me.btnChiudi})
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.Name = "NoteDiBilancio"
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Me.Text = "Note di Bilancio"
            Me.ResumeLayout(False)
            Me.PerformLayout()
        End Sub

    End Class
End Namespace
