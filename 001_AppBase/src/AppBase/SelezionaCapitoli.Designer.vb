Namespace AppBase
    Partial Class SelezionaCapitoli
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

        Friend WithEvents lstCapitoli As System.Windows.Forms.ListBox
        Friend WithEvents btnOK As System.Windows.Forms.Button
        Friend WithEvents btnAnnulla As System.Windows.Forms.Button

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.lstCapitoli = New System.Windows.Forms.ListBox
            Me.btnOK = New System.Windows.Forms.Button
            Me.btnAnnulla = New System.Windows.Forms.Button
            Me.SuspendLayout()
            '
            'lstCapitoli
            '
            Me.lstCapitoli.Location = New System.Drawing.Point(8, 8)
            Me.lstCapitoli.Name = "lstCapitoli"
            Me.lstCapitoli.Size = New System.Drawing.Size(376, 264)
            Me.lstCapitoli.TabIndex = 0
            '
            'btnOK
            '
            Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.btnOK.Location = New System.Drawing.Point(216, 282)
            Me.btnOK.Name = "btnOK"
            Me.btnOK.Size = New System.Drawing.Size(80, 24)
            Me.btnOK.TabIndex = 1
            Me.btnOK.Text = "OK"
            '
            'btnAnnulla
            '
            Me.btnAnnulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.btnAnnulla.Location = New System.Drawing.Point(304, 282)
            Me.btnAnnulla.Name = "btnAnnulla"
            Me.btnAnnulla.Size = New System.Drawing.Size(80, 24)
            Me.btnAnnulla.TabIndex = 2
            Me.btnAnnulla.Text = "Annulla"
            '
            'SelezionaCapitoli
            '
            Me.AcceptButton = Me.btnOK
            Me.CancelButton = Me.btnAnnulla
            Me.ClientSize = New System.Drawing.Size(392, 314)
            Me.Controls.Add(Me.lstCapitoli)
            Me.Controls.Add(Me.btnOK)
            Me.Controls.Add(Me.btnAnnulla)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "SelezionaCapitoli"
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Me.Text = "Seleziona Sezione"
            Me.ResumeLayout(False)
        End Sub

    End Class
End Namespace
