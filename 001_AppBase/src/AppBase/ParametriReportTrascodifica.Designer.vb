Namespace AppBase
    Partial Class ParametriReportTrascodifica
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

        Friend WithEvents chkNonCollegati As System.Windows.Forms.CheckBox
        Friend WithEvents chkCollegatiAZero As System.Windows.Forms.CheckBox
        Friend WithEvents btnOK As System.Windows.Forms.Button
        Friend WithEvents btnAnnulla As System.Windows.Forms.Button

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.chkNonCollegati = New System.Windows.Forms.CheckBox
            Me.chkCollegatiAZero = New System.Windows.Forms.CheckBox
            Me.btnOK = New System.Windows.Forms.Button
            Me.btnAnnulla = New System.Windows.Forms.Button
            Me.SuspendLayout()
            '
            'chkNonCollegati
            '
            Me.chkNonCollegati.Location = New System.Drawing.Point(16, 16)
            Me.chkNonCollegati.Name = "chkNonCollegati"
            Me.chkNonCollegati.Size = New System.Drawing.Size(320, 20)
            Me.chkNonCollegati.TabIndex = 0
            Me.chkNonCollegati.Text = "Escludi sottoconti non collegati"
            '
            'chkCollegatiAZero
            '
            Me.chkCollegatiAZero.Location = New System.Drawing.Point(16, 44)
            Me.chkCollegatiAZero.Name = "chkCollegatiAZero"
            Me.chkCollegatiAZero.Size = New System.Drawing.Size(320, 20)
            Me.chkCollegatiAZero.TabIndex = 1
            Me.chkCollegatiAZero.Text = "Escludi sottoconti collegati a zero"
            '
            'btnOK
            '
            Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.btnOK.Location = New System.Drawing.Point(168, 80)
            Me.btnOK.Name = "btnOK"
            Me.btnOK.Size = New System.Drawing.Size(80, 24)
            Me.btnOK.TabIndex = 2
            Me.btnOK.Text = "OK"
            '
            'btnAnnulla
            '
            Me.btnAnnulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.btnAnnulla.Location = New System.Drawing.Point(256, 80)
            Me.btnAnnulla.Name = "btnAnnulla"
            Me.btnAnnulla.Size = New System.Drawing.Size(80, 24)
            Me.btnAnnulla.TabIndex = 3
            Me.btnAnnulla.Text = "Annulla"
            '
            'ParametriReportTrascodifica
            '
            Me.AcceptButton = Me.btnOK
            Me.CancelButton = Me.btnAnnulla
            Me.ClientSize = New System.Drawing.Size(352, 116)
            Me.Controls.Add(Me.chkNonCollegati)
            Me.Controls.Add(Me.chkCollegatiAZero)
            Me.Controls.Add(Me.btnOK)
            Me.Controls.Add(Me.btnAnnulla)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "ParametriReportTrascodifica"
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Me.Text = "Parametri Stampa Trascodifica"
            Me.ResumeLayout(False)
        End Sub

    End Class
End Namespace
