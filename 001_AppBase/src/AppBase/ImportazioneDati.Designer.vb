Namespace AppBase
    Partial Class ImportazioneDati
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

        Friend WithEvents lblTracciato As System.Windows.Forms.Label
        Friend WithEvents LookUpTracciato As DorleMex.XtraEditors.LookUpEdit
        Friend WithEvents lblFile As System.Windows.Forms.Label
        Friend WithEvents ButtonEditFile As DorleMex.XtraEditors.ButtonEdit
        Friend WithEvents lblDecimali As System.Windows.Forms.Label
        Friend WithEvents SpinDecimali As DorleMex.XtraEditors.SpinEdit
        Friend WithEvents AppGrid1 As AppComponents.AppGrid
        Friend WithEvents btnImporta As System.Windows.Forms.Button
        Friend WithEvents btnChiudi As System.Windows.Forms.Button

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.lblTracciato = New System.Windows.Forms.Label
            Me.LookUpTracciato = New DorleMex.XtraEditors.LookUpEdit
            Me.lblFile = New System.Windows.Forms.Label
            Me.ButtonEditFile = New DorleMex.XtraEditors.ButtonEdit
            Me.lblDecimali = New System.Windows.Forms.Label
            Me.SpinDecimali = New DorleMex.XtraEditors.SpinEdit
            Me.AppGrid1 = New AppComponents.AppGrid
            Me.btnImporta = New System.Windows.Forms.Button
            Me.btnChiudi = New System.Windows.Forms.Button
            Me.SuspendLayout()
            '
            'lblTracciato
            '
            Me.lblTracciato.Location = New System.Drawing.Point(8, 12)
            Me.lblTracciato.Name = "lblTracciato"
            Me.lblTracciato.Size = New System.Drawing.Size(110, 18)
            Me.lblTracciato.Text = "Tracciato"
            '
            'LookUpTracciato
            '
            Me.LookUpTracciato.Location = New System.Drawing.Point(120, 10)
            Me.LookUpTracciato.Name = "LookUpTracciato"
            Me.LookUpTracciato.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
            Me.LookUpTracciato.Properties.PopupWidth = 400
            Me.LookUpTracciato.Size = New System.Drawing.Size(432, 20)
            Me.LookUpTracciato.TabIndex = 0
            '
            'lblFile
            '
            Me.lblFile.Location = New System.Drawing.Point(8, 38)
            Me.lblFile.Name = "lblFile"
            Me.lblFile.Size = New System.Drawing.Size(110, 18)
            Me.lblFile.Text = "File"
            '
            'ButtonEditFile
            '
            Me.ButtonEditFile.Location = New System.Drawing.Point(120, 36)
            Me.ButtonEditFile.Name = "ButtonEditFile"
            Me.ButtonEditFile.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton())
            Me.ButtonEditFile.Size = New System.Drawing.Size(432, 20)
            Me.ButtonEditFile.TabIndex = 1
            '
            'lblDecimali
            '
            Me.lblDecimali.Location = New System.Drawing.Point(8, 64)
            Me.lblDecimali.Name = "lblDecimali"
            Me.lblDecimali.Size = New System.Drawing.Size(110, 18)
            Me.lblDecimali.Text = "Decimali simulati"
            '
            'SpinDecimali
            '
            Me.SpinDecimali.Location = New System.Drawing.Point(120, 62)
            Me.SpinDecimali.Name = "SpinDecimali"
            Me.SpinDecimali.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton())
            Me.SpinDecimali.Properties.MaxValue = New Decimal(New Integer() {5, 0, 0, 0})
            Me.SpinDecimali.Size = New System.Drawing.Size(80, 20)
            Me.SpinDecimali.TabIndex = 2
            '
            'AppGrid1
            '
            Me.AppGrid1.Location = New System.Drawing.Point(8, 92)
            Me.AppGrid1.Name = "AppGrid1"
            Me.AppGrid1.Size = New System.Drawing.Size(544, 276)
            '
            'btnImporta
            '
            Me.btnImporta.Location = New System.Drawing.Point(362, 380)
            Me.btnImporta.Name = "btnImporta"
            Me.btnImporta.Size = New System.Drawing.Size(90, 24)
            Me.btnImporta.TabIndex = 3
            Me.btnImporta.Text = "Importa"
            '
            'btnChiudi
            '
            Me.btnChiudi.Location = New System.Drawing.Point(462, 380)
            Me.btnChiudi.Name = "btnChiudi"
            Me.btnChiudi.Size = New System.Drawing.Size(90, 24)
            Me.btnChiudi.TabIndex = 4
            Me.btnChiudi.Text = "Chiudi"
            '
            'ImportazioneDati
            '
            Me.Controls.Add(Me.lblTracciato)
            Me.Controls.Add(Me.LookUpTracciato)
            Me.Controls.Add(Me.lblFile)
            Me.Controls.Add(Me.ButtonEditFile)
            Me.Controls.Add(Me.lblDecimali)
            Me.Controls.Add(Me.SpinDecimali)
            Me.Controls.Add(Me.AppGrid1)
            Me.Controls.Add(Me.btnImporta)
            Me.Controls.Add(Me.btnChiudi)
            Me.ClientSize = New System.Drawing.Size(560, 412)
            Me.Name = "ImportazioneDati"
            Me.Text = "Importazione Dati"
            Me.ResumeLayout(False)
        End Sub

    End Class
End Namespace
