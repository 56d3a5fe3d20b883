Namespace AppBase
    Partial Class frmFind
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
        Friend WithEvents txtTrova As System.Windows.Forms.TextBox
        Friend WithEvents chkMaiuscole As System.Windows.Forms.CheckBox
        Friend WithEvents chkParola As System.Windows.Forms.CheckBox
        Friend WithEvents btnTrova As System.Windows.Forms.Button
        Friend WithEvents btnChiudi As System.Windows.Forms.Button

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.Label1 = New System.Windows.Forms.Label
            Me.txtTrova = New System.Windows.Forms.TextBox
            Me.chkMaiuscole = New System.Windows.Forms.CheckBox
            Me.chkParola = New System.Windows.Forms.CheckBox
            Me.btnTrova = New System.Windows.Forms.Button
            Me.btnChiudi = New System.Windows.Forms.Button
            Me.SuspendLayout()
            '
            'Label1
            '
            Me.Label1.Location = New System.Drawing.Point(8, 14)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(60, 16)
            Me.Label1.Text = "Trova:"
            '
            'txtTrova
            '
            Me.txtTrova.Location = New System.Drawing.Point(72, 11)
            Me.txtTrova.Name = "txtTrova"
            Me.txtTrova.Size = New System.Drawing.Size(220, 20)
            Me.txtTrova.TabIndex = 0
            '
            'chkMaiuscole
            '
            Me.chkMaiuscole.Location = New System.Drawing.Point(72, 40)
            Me.chkMaiuscole.Name = "chkMaiuscole"
            Me.chkMaiuscole.Size = New System.Drawing.Size(220, 18)
            Me.chkMaiuscole.TabIndex = 1
            Me.chkMaiuscole.Text = "Maiuscole/minuscole"
            '
            'chkParola
            '
            Me.chkParola.Location = New System.Drawing.Point(72, 62)
            Me.chkParola.Name = "chkParola"
            Me.chkParola.Size = New System.Drawing.Size(220, 18)
            Me.chkParola.TabIndex = 2
            Me.chkParola.Text = "Solo parole intere"
            '
            'btnTrova
            '
            Me.btnTrova.Location = New System.Drawing.Point(304, 9)
            Me.btnTrova.Name = "btnTrova"
            Me.btnTrova.Size = New System.Drawing.Size(90, 24)
            Me.btnTrova.TabIndex = 3
            Me.btnTrova.Text = "Trova succ."
            '
            'btnChiudi
            '
            Me.btnChiudi.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.btnChiudi.Location = New System.Drawing.Point(304, 39)
            Me.btnChiudi.Name = "btnChiudi"
            Me.btnChiudi.Size = New System.Drawing.Size(90, 24)
            Me.btnChiudi.TabIndex = 4
            Me.btnChiudi.Text = "Chiudi"
            '
            'frmFind
            '
            Me.AcceptButton = Me.btnTrova
            Me.CancelButton = Me.btnChiudi
            Me.ClientSize = New System.Drawing.Size(404, 90)
            Me.Controls.Add(Me.Label1)
            Me.Controls.Add(Me.txtTrova)
            Me.Controls.Add(Me.chkMaiuscole)
            Me.Controls.Add(Me.chkParola)
            Me.Controls.Add(Me.btnTrova)
            Me.Controls.Add(Me.btnChiudi)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
            Me.Name = "frmFind"
            Me.ShowInTaskbar = False
            Me.Text = "Trova"
            Me.ResumeLayout(False)
            Me.PerformLayout()
        End Sub

    End Class
End Namespace
