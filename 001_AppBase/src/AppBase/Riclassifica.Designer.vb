Namespace AppBase
    Partial Class Riclassifica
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

        Friend WithEvents lblOrigine As System.Windows.Forms.Label
        Friend WithEvents GridOrigine As AppComponents.AppGrid
        Friend WithEvents lblDestinazione As System.Windows.Forms.Label
        Friend WithEvents GridDestinazione As AppComponents.AppGrid
        Friend WithEvents lblRegole As System.Windows.Forms.Label
        Friend WithEvents AppGrid1 As AppComponents.AppGrid
        Friend WithEvents lblSegno As System.Windows.Forms.Label
        Friend WithEvents LookUpSegno As DorleMex.XtraEditors.LookUpEdit
        Friend WithEvents lblRegola As System.Windows.Forms.Label
        Friend WithEvents LookUpRegola As DorleMex.XtraEditors.LookUpEdit
        Friend WithEvents btnCollega As System.Windows.Forms.Button
        Friend WithEvents btnRimuovi As System.Windows.Forms.Button
        Friend WithEvents btnSalva As System.Windows.Forms.Button
        Friend WithEvents btnChiudi As System.Windows.Forms.Button

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.lblOrigine = New System.Windows.Forms.Label
            Me.GridOrigine = New AppComponents.AppGrid
            Me.lblDestinazione = New System.Windows.Forms.Label
            Me.GridDestinazione = New AppComponents.AppGrid
            Me.lblRegole = New System.Windows.Forms.Label
            Me.AppGrid1 = New AppComponents.AppGrid
            Me.lblSegno = New System.Windows.Forms.Label
            Me.LookUpSegno = New DorleMex.XtraEditors.LookUpEdit
            Me.lblRegola = New System.Windows.Forms.Label
            Me.LookUpRegola = New DorleMex.XtraEditors.LookUpEdit
            Me.btnCollega = New System.Windows.Forms.Button
            Me.btnRimuovi = New System.Windows.Forms.Button
            Me.btnSalva = New System.Windows.Forms.Button
            Me.btnChiudi = New System.Windows.Forms.Button
            Me.SuspendLayout()
            '
            'lblOrigine
            '
            Me.lblOrigine.Location = New System.Drawing.Point(8, 8)
            Me.lblOrigine.Name = "lblOrigine"
            Me.lblOrigine.Size = New System.Drawing.Size(380, 16)
            Me.lblOrigine.Text = "Conti di origine"
            '
            'GridOrigine
            '
            Me.GridOrigine.Location = New System.Drawing.Point(8, 26)
            Me.GridOrigine.Name = "GridOrigine"
            Me.GridOrigine.Size = New System.Drawing.Size(380, 250)
            '
            'lblDestinazione
            '
            Me.lblDestinazione.Location = New System.Drawing.Point(396, 8)
            Me.lblDestinazione.Name = "lblDestinazione"
            Me.lblDestinazione.Size = New System.Drawing.Size(380, 16)
            Me.lblDestinazione.Text = "Conti di destinazione"
            '
            'GridDestinazione
            '
            Me.GridDestinazione.Location = New System.Drawing.Point(396, 26)
            Me.GridDestinazione.Name = "GridDestinazione"
            Me.GridDestinazione.Size = New System.Drawing.Size(380, 250)
            '
            'lblSegno
            '
            Me.lblSegno.Location = New System.Drawing.Point(8, 288)
            Me.lblSegno.Name = "lblSegno"
            Me.lblSegno.Size = New System.Drawing.Size(50, 16)
            Me.lblSegno.Text = "Segno"
            '
            'LookUpSegno
            '
            Me.LookUpSegno.Location = New System.Drawing.Point(60, 286)
            Me.LookUpSegno.Name = "LookUpSegno"
            Me.LookUpSegno.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
            Me.LookUpSegno.Size = New System.Drawing.Size(130, 20)
            Me.LookUpSegno.TabIndex = 0
            '
            'lblRegola
            '
            Me.lblRegola.Location = New System.Drawing.Point(200, 288)
            Me.lblRegola.Name = "lblRegola"
            Me.lblRegola.Size = New System.Drawing.Size(50, 16)
            Me.lblRegola.Text = "Regola"
            '
            'LookUpRegola
            '
            Me.LookUpRegola.Location = New System.Drawing.Point(252, 286)
            Me.LookUpRegola.Name = "LookUpRegola"
            Me.LookUpRegola.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
            Me.LookUpRegola.Size = New System.Drawing.Size(160, 20)
            Me.LookUpRegola.TabIndex = 1
            '
            'btnCollega
            '
            Me.btnCollega.Location = New System.Drawing.Point(424, 284)
            Me.btnCollega.Name = "btnCollega"
            Me.btnCollega.Size = New System.Drawing.Size(110, 24)
            Me.btnCollega.TabIndex = 2
            Me.btnCollega.Text = "Collega"
            '
            'btnRimuovi
            '
            Me.btnRimuovi.Location = New System.Drawing.Point(540, 284)
            Me.btnRimuovi.Name = "btnRimuovi"
            Me.btnRimuovi.Size = New System.Drawing.Size(110, 24)
            Me.btnRimuovi.TabIndex = 3
            Me.btnRimuovi.Text = "Rimuovi"
            '
            'lblRegole
            '
            Me.lblRegole.Location = New System.Drawing.Point(8, 316)
            Me.lblRegole.Name = "lblRegole"
            Me.lblRegole.Size = New System.Drawing.Size(380, 16)
            Me.lblRegole.Text = "Regole di riclassifica"
            '
            'AppGrid1
            '
            Me.AppGrid1.Location = New System.Drawing.Point(8, 334)
            Me.AppGrid1.Name = "AppGrid1"
            Me.AppGrid1.Size = New System.Drawing.Size(768, 180)
            '
            'btnSalva
            '
            Me.btnSalva.Location = New System.Drawing.Point(586, 524)
            Me.btnSalva.Name = "btnSalva"
            Me.btnSalva.Size = New System.Drawing.Size(90, 24)
            Me.btnSalva.TabIndex = 4
            Me.btnSalva.Text = "Salva"
            '
            'btnChiudi
            '
            Me.btnChiudi.Location = New System.Drawing.Point(686, 524)
            Me.btnChiudi.Name = "btnChiudi"
            Me.btnChiudi.Size = New System.Drawing.Size(90, 24)
            Me.btnChiudi.TabIndex = 5
            Me.btnChiudi.Text = "Chiudi"
            '
            'Riclassifica
            '
            Me.Controls.Add(Me.lblOrigine)
            Me.Controls.Add(Me.GridOrigine)
            Me.Controls.Add(Me.lblDestinazione)
            Me.Controls.Add(Me.GridDestinazione)
            Me.Controls.Add(Me.lblSegno)
            Me.Controls.Add(Me.LookUpSegno)
            Me.Controls.Add(Me.lblRegola)
            Me.Controls.Add(Me.LookUpRegola)
            Me.Controls.Add(Me.btnCollega)
            Me.Controls.Add(Me.btnRimuovi)
            Me.Controls.Add(Me.lblRegole)
            Me.Controls.Add(Me.AppGrid1)
            Me.Controls.Add(Me.btnSalva)
            Me.Controls.Add(Me.btnChiudi)
            Me.ClientSize = New System.Drawing.Size(784, 556)
            Me.Name = "Riclassifica"
            Me.Text = "Riclassifica"
            Me.ResumeLayout(False)
        End Sub

    End Class
End Namespace
