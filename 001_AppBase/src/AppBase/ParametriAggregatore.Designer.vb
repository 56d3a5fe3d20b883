Namespace AppBase
    Partial Class ParametriAggregatore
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

        Friend WithEvents lblRegole As System.Windows.Forms.Label
        Friend WithEvents AppGrid1 As AppComponents.AppGrid
        Friend WithEvents lblFattore As System.Windows.Forms.Label
        Friend WithEvents SpinFattore As DorleMex.XtraEditors.SpinEdit
        Friend WithEvents btnAggiungi As System.Windows.Forms.Button
        Friend WithEvents btnRimuovi As System.Windows.Forms.Button
        Friend WithEvents chkPrimaColonna As System.Windows.Forms.CheckBox
        Friend WithEvents chkSecondaColonna As System.Windows.Forms.CheckBox
        Friend WithEvents chkRettificato As System.Windows.Forms.CheckBox
        Friend WithEvents btnOK As System.Windows.Forms.Button
        Friend WithEvents btnAnnulla As System.Windows.Forms.Button

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.lblRegole = New System.Windows.Forms.Label
            Me.AppGrid1 = New AppComponents.AppGrid
            Me.lblFattore = New System.Windows.Forms.Label
            Me.SpinFattore = New DorleMex.XtraEditors.SpinEdit
            Me.btnAggiungi = New System.Windows.Forms.Button
            Me.btnRimuovi = New System.Windows.Forms.Button
            Me.chkPrimaColonna = New System.Windows.Forms.CheckBox
            Me.chkSecondaColonna = New System.Windows.Forms.CheckBox
            Me.chkRettificato = New System.Windows.Forms.CheckBox
            Me.btnOK = New System.Windows.Forms.Button
            Me.btnAnnulla = New System.Windows.Forms.Button
            Me.SuspendLayout()
            '
            'lblRegole
            '
            Me.lblRegole.Location = New System.Drawing.Point(16, 8)
            Me.lblRegole.Name = "lblRegole"
            Me.lblRegole.Size = New System.Drawing.Size(400, 18)
            Me.lblRegole.Text = "Bilanci che compongono l'aggregato"
            '
            'AppGrid1
            '
            Me.AppGrid1.Location = New System.Drawing.Point(16, 28)
            Me.AppGrid1.Name = "AppGrid1"
            Me.AppGrid1.Size = New System.Drawing.Size(528, 200)
            '
            'lblFattore
            '
            Me.lblFattore.Location = New System.Drawing.Point(16, 240)
            Me.lblFattore.Name = "lblFattore"
            Me.lblFattore.Size = New System.Drawing.Size(60, 18)
            Me.lblFattore.Text = "Fattore"
            '
            'SpinFattore
            '
            Me.SpinFattore.Location = New System.Drawing.Point(80, 238)
            Me.SpinFattore.Name = "SpinFattore"
            Me.SpinFattore.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton())
            Me.SpinFattore.Size = New System.Drawing.Size(100, 20)
            Me.SpinFattore.TabIndex = 1
            '
            'btnAggiungi
            '
            Me.btnAggiungi.Location = New System.Drawing.Point(344, 236)
            Me.btnAggiungi.Name = "btnAggiungi"
            Me.btnAggiungi.Size = New System.Drawing.Size(96, 24)
            Me.btnAggiungi.TabIndex = 2
            Me.btnAggiungi.Text = "Aggiungi..."
            '
            'btnRimuovi
            '
            Me.btnRimuovi.Location = New System.Drawing.Point(448, 236)
            Me.btnRimuovi.Name = "btnRimuovi"
            Me.btnRimuovi.Size = New System.Drawing.Size(96, 24)
            Me.btnRimuovi.TabIndex = 3
            Me.btnRimuovi.Text = "Rimuovi"
            '
            'chkPrimaColonna
            '
            Me.chkPrimaColonna.Checked = True
            Me.chkPrimaColonna.Location = New System.Drawing.Point(16, 276)
            Me.chkPrimaColonna.Name = "chkPrimaColonna"
            Me.chkPrimaColonna.Size = New System.Drawing.Size(300, 20)
            Me.chkPrimaColonna.TabIndex = 4
            Me.chkPrimaColonna.Text = "Aggrega prima colonna"
            '
            'chkSecondaColonna
            '
            Me.chkSecondaColonna.Location = New System.Drawing.Point(16, 300)
            Me.chkSecondaColonna.Name = "chkSecondaColonna"
            Me.chkSecondaColonna.Size = New System.Drawing.Size(300, 20)
            Me.chkSecondaColonna.TabIndex = 5
            Me.chkSecondaColonna.Text = "Aggrega seconda colonna"
            '
            'chkRettificato
            '
            Me.chkRettificato.Location = New System.Drawing.Point(16, 324)
            Me.chkRettificato.Name = "chkRettificato"
            Me.chkRettificato.Size = New System.Drawing.Size(300, 20)
            Me.chkRettificato.TabIndex = 6
            Me.chkRettificato.Text = "Usa bilanci rettificati"
            '
            'btnOK
            '
            Me.btnOK.Location = New System.Drawing.Point(344, 356)
            Me.btnOK.Name = "btnOK"
            Me.btnOK.Size = New System.Drawing.Size(96, 24)
            Me.btnOK.TabIndex = 7
            Me.btnOK.Text = "Aggrega"
            '
            'btnAnnulla
            '
            Me.btnAnnulla.Location = New System.Drawing.Point(448, 356)
            Me.btnAnnulla.Name = "btnAnnulla"
            Me.btnAnnulla.Size = New System.Drawing.Size(96, 24)
            Me.btnAnnulla.TabIndex = 8
            Me.btnAnnulla.Text = "Chiudi"
            '
            'ParametriAggregatore
            '
            Me.Controls.Add(Me.lblRegole)
            Me.Controls.Add(Me.AppGrid1)
            Me.Controls.Add(Me.lblFattore)
            Me.Controls.Add(Me.SpinFattore)
            Me.Controls.Add(Me.btnAggiungi)
            Me.Controls.Add(Me.btnRimuovi)
            Me.Controls.Add(Me.chkPrimaColonna)
            Me.Controls.Add(Me.chkSecondaColonna)
            Me.Controls.Add(Me.chkRettificato)
            Me.Controls.Add(Me.btnOK)
            Me.Controls.Add(Me.btnAnnulla)
            Me.ClientSize = New System.Drawing.Size(560, 392)
            Me.Name = "ParametriAggregatore"
            Me.Text = "Parametri Aggregazione"
            Me.ResumeLayout(False)
        End Sub

    End Class
End Namespace
