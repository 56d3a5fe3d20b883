Namespace AppBase
    Partial Class Nota
        Inherits AppWindows.SinglePageForm

        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        Private components As System.ComponentModel.IContainer

        Friend WithEvents lblTitolo As System.Windows.Forms.Label
        Friend WithEvents lblDescrizione As System.Windows.Forms.Label
        Friend WithEvents txtDescrizione As DorleMex.XtraEditors.TextEdit
        Friend WithEvents lblTipoBilRif As System.Windows.Forms.Label
        Friend WithEvents leTipoBilRif As DorleMex.XtraEditors.LookUpEdit
        Friend WithEvents lblDivisaTabRif As System.Windows.Forms.Label
        Friend WithEvents leDivisaTabRif As DorleMex.XtraEditors.LookUpEdit
        Friend WithEvents lblNotaStandard As System.Windows.Forms.Label
        Friend WithEvents leNotaStandard As DorleMex.XtraEditors.LookUpEdit

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.lblTitolo = New System.Windows.Forms.Label
            Me.lblDescrizione = New System.Windows.Forms.Label
            Me.txtDescrizione = New DorleMex.XtraEditors.TextEdit
            Me.lblTipoBilRif = New System.Windows.Forms.Label
            Me.leTipoBilRif = New DorleMex.XtraEditors.LookUpEdit
            Me.lblDivisaTabRif = New System.Windows.Forms.Label
            Me.leDivisaTabRif = New DorleMex.XtraEditors.LookUpEdit
            Me.lblNotaStandard = New System.Windows.Forms.Label
            Me.leNotaStandard = New DorleMex.XtraEditors.LookUpEdit
            Me.SuspendLayout()
            '
            'lblTitolo
            '
            Me.lblTitolo.BackColor = System.Drawing.Color.DodgerBlue
            Me.lblTitolo.Dock = System.Windows.Forms.DockStyle.Top
            Me.lblTitolo.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold)
            Me.lblTitolo.ForeColor = System.Drawing.SystemColors.ControlLightLight
            Me.lblTitolo.Name = "lblTitolo"
            Me.lblTitolo.Size = New System.Drawing.Size(400, 32)
            Me.lblTitolo.Text = "Nota Integrativa"
            '
            'lblDescrizione
            '
            Me.lblDescrizione.Location = New System.Drawing.Point(16, 52)
            Me.lblDescrizione.Name = "lblDescrizione"
            Me.lblDescrizione.Size = New System.Drawing.Size(150, 16)
            Me.lblDescrizione.Text = "Descrizione"
            '
            'txtDescrizione
            '
            Me.txtDescrizione.Location = New System.Drawing.Point(174, 49)
            Me.txtDescrizione.Name = "txtDescrizione"
            Me.txtDescrizione.Size = New System.Drawing.Size(260, 21)
            '
            'lblTipoBilRif
            '
            Me.lblTipoBilRif.Location = New System.Drawing.Point(16, 82)
            Me.lblTipoBilRif.Name = "lblTipoBilRif"
            Me.lblTipoBilRif.Size = New System.Drawing.Size(150, 16)
            Me.lblTipoBilRif.Text = "Bilancio di riferimento"
            '
            'leTipoBilRif
            '
            Me.leTipoBilRif.Location = New System.Drawing.Point(174, 79)
            Me.leTipoBilRif.Name = "leTipoBilRif"
            Me.leTipoBilRif.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
            Me.leTipoBilRif.Size = New System.Drawing.Size(260, 21)
            '
            'lblDivisaTabRif
            '
            Me.lblDivisaTabRif.Location = New System.Drawing.Point(16, 112)
            Me.lblDivisaTabRif.Name = "lblDivisaTabRif"
            Me.lblDivisaTabRif.Size = New System.Drawing.Size(150, 16)
            Me.lblDivisaTabRif.Text = "Divisa delle tabelle"
            '
            'leDivisaTabRif
            '
            Me.leDivisaTabRif.Location = New System.Drawing.Point(174, 109)
            Me.leDivisaTabRif.Name = "leDivisaTabRif"
            Me.leDivisaTabRif.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
            Me.leDivisaTabRif.Size = New System.Drawing.Size(260, 21)
            '
            'lblNotaStandard
            '
            Me.lblNotaStandard.Location = New System.Drawing.Point(16, 142)
            Me.lblNotaStandard.Name = "lblNotaStandard"
            Me.lblNotaStandard.Size = New System.Drawing.Size(150, 16)
            Me.lblNotaStandard.Text = "Nota standard"
            '
            'leNotaStandard
            '
            Me.leNotaStandard.Location = New System.Drawing.Point(174, 139)
            Me.leNotaStandard.Name = "leNotaStandard"
            Me.leNotaStandard.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
            Me.leNotaStandard.Size = New System.Drawing.Size(260, 21)
            '
            'Nota
            '
            Me.DataEntryPanel.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblTitolo, Me.lblDescrizione, Me.txtDescrizione, Me.lblTipoBilRif, Me.leTipoBilRif, Me.lblDivisaTabRif, Me.leDivisaTabRif, Me.lblNotaStandard, Me.leNotaStandard})
            Me.ClientSize = New System.Drawing.Size(860, 440)
            Me.Name = "Nota"
            Me.Text = "Nota Integrativa"
            Me.ResumeLayout(False)
        End Sub

    End Class
End Namespace
