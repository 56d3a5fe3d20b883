Namespace AppBase
    Partial Class ImportaDatiExt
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

        Friend WithEvents AppGrid1 As AppComponents.AppGrid
        Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
        Friend WithEvents lblTracciato As System.Windows.Forms.Label
        Friend WithEvents LookUpTracciato As DorleMex.XtraEditors.LookUpEdit
        Friend WithEvents lblTabella As System.Windows.Forms.Label
        Friend WithEvents LookUpTabella As DorleMex.XtraEditors.LookUpEdit
        Friend WithEvents lblDescrizione As System.Windows.Forms.Label
        Friend WithEvents txtDescrizione As DorleMex.XtraEditors.TextEdit
        Friend WithEvents lblFile As System.Windows.Forms.Label
        Friend WithEvents ButtonEditFile As DorleMex.XtraEditors.ButtonEdit
        Friend WithEvents btnImporta As System.Windows.Forms.Button
        Friend WithEvents btnElimina As System.Windows.Forms.Button
        Friend WithEvents btnChiudi As System.Windows.Forms.Button

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.AppGrid1 = New AppComponents.AppGrid
            Me.GroupBox1 = New System.Windows.Forms.GroupBox
            Me.lblTracciato = New System.Windows.Forms.Label
            Me.LookUpTracciato = New DorleMex.XtraEditors.LookUpEdit
            Me.lblTabella = New System.Windows.Forms.Label
            Me.LookUpTabella = New DorleMex.XtraEditors.LookUpEdit
            Me.lblDescrizione = New System.Windows.Forms.Label
            Me.txtDescrizione = New DorleMex.XtraEditors.TextEdit
            Me.lblFile = New System.Windows.Forms.Label
            Me.ButtonEditFile = New DorleMex.XtraEditors.ButtonEdit
            Me.btnImporta = New System.Windows.Forms.Button
            Me.btnElimina = New System.Windows.Forms.Button
            Me.btnChiudi = New System.Windows.Forms.Button
            Me.GroupBox1.SuspendLayout()
            Me.SuspendLayout()
            '
            'AppGrid1
            '
            Me.AppGrid1.Location = New System.Drawing.Point(8, 8)
            Me.AppGrid1.Name = "AppGrid1"
            Me.AppGrid1.Size = New System.Drawing.Size(664, 240)
            '
            'GroupBox1
            '
            Me.GroupBox1.Controls.Add(Me.lblTracciato)
            Me.GroupBox1.Controls.Add(Me.LookUpTracciato)
            Me.GroupBox1.Controls.Add(Me.lblTabella)
            Me.GroupBox1.Controls.Add(Me.LookUpTabella)
            Me.GroupBox1.Controls.Add(Me.lblDescrizione)
            Me.GroupBox1.Controls.Add(Me.txtDescrizione)
            Me.GroupBox1.Controls.Add(Me.lblFile)
            Me.GroupBox1.Controls.Add(Me.ButtonEditFile)
            Me.GroupBox1.Location = New System.Drawing.Point(8, 256)
            Me.GroupBox1.Name = "GroupBox1"
            Me.GroupBox1.Size = New System.Drawing.Size(664, 134)
            Me.GroupBox1.Text = "Nuova importazione"
            '
            'lblTracciato
            '
            Me.lblTracciato.Location = New System.Drawing.Point(12, 24)
            Me.lblTracciato.Name = "lblTracciato"
            Me.lblTracciato.Size = New System.Drawing.Size(110, 18)
            Me.lblTracciato.Text = "Tracciato"
            '
            'LookUpTracciato
            '
            Me.LookUpTracciato.Location = New System.Drawing.Point(128, 22)
            Me.LookUpTracciato.Name = "LookUpTracciato"
            Me.LookUpTracciato.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
            Me.LookUpTracciato.Properties.PopupWidth = 400
            Me.LookUpTracciato.Size = New System.Drawing.Size(520, 20)
            Me.LookUpTracciato.TabIndex = 0
            '
            'lblTabella
            '
            Me.lblTabella.Location = New System.Drawing.Point(12, 50)
            Me.lblTabella.Name = "lblTabella"
            Me.lblTabella.Size = New System.Drawing.Size(110, 18)
            Me.lblTabella.Text = "Tabella"
            '
            'LookUpTabella
            '
            Me.LookUpTabella.Location = New System.Drawing.Point(128, 48)
            Me.LookUpTabella.Name = "LookUpTabella"
            Me.LookUpTabella.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
            Me.LookUpTabella.Properties.PopupWidth = 400
            Me.LookUpTabella.Size = New System.Drawing.Size(520, 20)
            Me.LookUpTabella.TabIndex = 1
            '
            'lblDescrizione
            '
            Me.lblDescrizione.Location = New System.Drawing.Point(12, 76)
            Me.lblDescrizione.Name = "lblDescrizione"
            Me.lblDescrizione.Size = New System.Drawing.Size(110, 18)
            Me.lblDescrizione.Text = "Descrizione"
            '
            'txtDescrizione
            '
            Me.txtDescrizione.Location = New System.Drawing.Point(128, 74)
            Me.txtDescrizione.Name = "txtDescrizione"
            Me.txtDescrizione.Size = New System.Drawing.Size(520, 20)
            Me.txtDescrizione.TabIndex = 2
            '
            'lblFile
            '
            Me.lblFile.Location = New System.Drawing.Point(12, 102)
            Me.lblFile.Name = "lblFile"
            Me.lblFile.Size = New System.Drawing.Size(110, 18)
            Me.lblFile.Text = "File"
            '
            'ButtonEditFile
            '
            Me.ButtonEditFile.Location = New System.Drawing.Point(128, 100)
            Me.ButtonEditFile.Name = "ButtonEditFile"
            Me.ButtonEditFile.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton())
            Me.ButtonEditFile.Size = New System.Drawing.Size(520, 20)
            Me.ButtonEditFile.TabIndex = 3
            '
            'btnImporta
            '
            Me.btnImporta.Location = New System.Drawing.Point(382, 402)
            Me.btnImporta.Name = "btnImporta"
            Me.btnImporta.Size = New System.Drawing.Size(90, 24)
            Me.btnImporta.TabIndex = 1
            Me.btnImporta.Text = "Importa"
            '
            'btnElimina
            '
            Me.btnElimina.Location = New System.Drawing.Point(482, 402)
            Me.btnElimina.Name = "btnElimina"
            Me.btnElimina.Size = New System.Drawing.Size(90, 24)
            Me.btnElimina.TabIndex = 2
            Me.btnElimina.Text = "Elimina"
            '
            'btnChiudi
            '
            Me.btnChiudi.Location = New System.Drawing.Point(582, 402)
            Me.btnChiudi.Name = "btnChiudi"
            Me.btnChiudi.Size = New System.Drawing.Size(90, 24)
            Me.btnChiudi.TabIndex = 3
            Me.btnChiudi.Text = "Chiudi"
            '
            'ImportaDatiExt
            '
            Me.Controls.Add(Me.AppGrid1)
            Me.Controls.Add(Me.GroupBox1)
            Me.Controls.Add(Me.btnImporta)
            Me.Controls.Add(Me.btnElimina)
            Me.Controls.Add(Me.btnChiudi)
            Me.ClientSize = New System.Drawing.Size(680, 438)
            Me.Name = "ImportaDatiExt"
            Me.Text = "Importazione Dati"
            Me.GroupBox1.ResumeLayout(False)
            Me.ResumeLayout(False)
        End Sub

    End Class
End Namespace
