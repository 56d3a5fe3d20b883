Namespace AppBase
    Partial Class ElencoTabelle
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

        Friend WithEvents lstTabelle As System.Windows.Forms.CheckedListBox
        Friend WithEvents btnOK As System.Windows.Forms.Button
        Friend WithEvents btnAnnulla As System.Windows.Forms.Button

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.lstTabelle = New System.Windows.Forms.CheckedListBox
            Me.btnOK = New System.Windows.Forms.Button
            Me.btnAnnulla = New System.Windows.Forms.Button
            Me.SuspendLayout()
            '
            'lstTabelle
            '
            Me.lstTabelle.CheckOnClick = True
            Me.lstTabelle.Location = New System.Drawing.Point(8, 8)
            Me.lstTabelle.Name = "lstTabelle"
            Me.lstTabelle.Size = New System.Drawing.Size(456, 304)
            Me.lstTabelle.TabIndex = 0
            '
            'btnOK
            '
            Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.btnOK.Location = New System.Drawing.Point(296, 322)
            Me.btnOK.Name = "btnOK"
            Me.btnOK.Size = New System.Drawing.Size(80, 24)
            Me.btnOK.TabIndex = 1
            Me.btnOK.Text = "OK"
            '
            'btnAnnulla
            '
            Me.btnAnnulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.btnAnnulla.Location = New System.Drawing.Point(384, 322)
            Me.btnAnnulla.Name = "btnAnnulla"
            Me.btnAnnulla.Size = New System.Drawing.Size(80, 24)
            Me.btnAnnulla.TabIndex = 2
            Me.btnAnnulla.Text = "Annulla"
            '
            'ElencoTabelle
            '
            Me.AcceptButton = Me.btnOK
            Me.CancelButton = Me.btnAnnulla
            Me.ClientSize = New System.Drawing.Size(472, 354)
            Me.Controls.Add(Me.lstTabelle)
            Me.Controls.Add(Me.btnOK)
            Me.Controls.Add(Me.btnAnnulla)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "ElencoTabelle"
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Me.Text = "Elenco Tabelle"
            Me.ResumeLayout(False)
        End Sub

    End Class
End Namespace
