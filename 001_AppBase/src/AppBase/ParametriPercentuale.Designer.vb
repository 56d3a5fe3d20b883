Namespace AppBase
    Partial Class ParametriPercentuale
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
        Friend WithEvents Label2 As System.Windows.Forms.Label
        Friend WithEvents numDecimali As System.Windows.Forms.NumericUpDown
        Friend WithEvents cmbDivisa As System.Windows.Forms.ComboBox
        Friend WithEvents btnOK As System.Windows.Forms.Button
        Friend WithEvents btnAnnulla As System.Windows.Forms.Button

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.Label1 = New System.Windows.Forms.Label
            Me.Label2 = New System.Windows.Forms.Label
            Me.numDecimali = New System.Windows.Forms.NumericUpDown
            Me.cmbDivisa = New System.Windows.Forms.ComboBox
            Me.btnOK = New System.Windows.Forms.Button
            Me.btnAnnulla = New System.Windows.Forms.Button
            CType(Me.numDecimali, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'Label1
            '
            Me.Label1.Location = New System.Drawing.Point(16, 18)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(120, 16)
            Me.Label1.Text = "Cifre decimali"
            '
            'numDecimali
            '
            Me.numDecimali.Location = New System.Drawing.Point(144, 16)
            Me.numDecimali.Maximum = New Decimal(New Integer() {6, 0, 0, 0})
            Me.numDecimali.Name = "numDecimali"
            Me.numDecimali.Size = New System.Drawing.Size(60, 20)
            Me.numDecimali.TabIndex = 0
            '
            'Label2
            '
            Me.Label2.Location = New System.Drawing.Point(16, 50)
            Me.Label2.Name = "Label2"
            Me.Label2.Size = New System.Drawing.Size(120, 16)
            Me.Label2.Text = "Importi di riferimento"
            '
            'cmbDivisa
            '
            Me.cmbDivisa.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cmbDivisa.Location = New System.Drawing.Point(144, 48)
            Me.cmbDivisa.Name = "cmbDivisa"
            Me.cmbDivisa.Size = New System.Drawing.Size(160, 21)
            Me.cmbDivisa.TabIndex = 1
            '
            'btnOK
            '
            Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.btnOK.Location = New System.Drawing.Point(136, 88)
            Me.btnOK.Name = "btnOK"
            Me.btnOK.Size = New System.Drawing.Size(80, 24)
            Me.btnOK.TabIndex = 2
            Me.btnOK.Text = "OK"
            '
            'btnAnnulla
            '
            Me.btnAnnulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.btnAnnulla.Location = New System.Drawing.Point(224, 88)
            Me.btnAnnulla.Name = "btnAnnulla"
            Me.btnAnnulla.Size = New System.Drawing.Size(80, 24)
            Me.btnAnnulla.TabIndex = 3
            Me.btnAnnulla.Text = "Annulla"
            '
            'ParametriPercentuale
            '
            Me.AcceptButton = Me.btnOK
            Me.CancelButton = Me.btnAnnulla
            Me.ClientSize = New System.Drawing.Size(320, 124)
            Me.Controls.Add(Me.Label1)
            Me.Controls.Add(Me.numDecimali)
            Me.Controls.Add(Me.Label2)
            Me.Controls.Add(Me.cmbDivisa)
            Me.Controls.Add(Me.btnOK)
            Me.Controls.Add(Me.btnAnnulla)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "ParametriPercentuale"
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Me.Text = "Parametri Percentuale"
            CType(Me.numDecimali, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)
        End Sub

    End Class
End Namespace
