Namespace AppBase
    Partial Class Trascodifica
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

        Friend WithEvents lblContoDatiBil As System.Windows.Forms.Label
        Friend WithEvents txtContoDatiBil As DorleMex.XtraEditors.TextEdit
        Friend WithEvents lblConto As System.Windows.Forms.Label
        Friend WithEvents LookUpConto As DorleMex.XtraEditors.LookUpEdit
        Friend WithEvents lblSottoConto As System.Windows.Forms.Label
        Friend WithEvents LookUpSottoConto As DorleMex.XtraEditors.LookUpEdit
        Friend WithEvents chkCapoConto As DorleMex.XtraEditors.CheckEdit
        Friend WithEvents chkRegolaSuTotale As DorleMex.XtraEditors.CheckEdit
        Friend WithEvents lblSegno As System.Windows.Forms.Label
        Friend WithEvents LookUpSegno As DorleMex.XtraEditors.LookUpEdit
        Friend WithEvents lblRegola As System.Windows.Forms.Label
        Friend WithEvents LookUpRegola As DorleMex.XtraEditors.LookUpEdit
        Friend WithEvents lblImporto As System.Windows.Forms.Label
        Friend WithEvents txtImporto As DorleMex.XtraEditors.TextEdit
        Friend WithEvents lblPianoConti As System.Windows.Forms.Label
        Friend WithEvents chkDaTrascodificare As System.Windows.Forms.CheckBox
        Friend WithEvents GridPianoConti As AppComponents.AppGrid

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.lblContoDatiBil = New System.Windows.Forms.Label
            Me.txtContoDatiBil = New DorleMex.XtraEditors.TextEdit
            Me.lblConto = New System.Windows.Forms.Label
            Me.LookUpConto = New DorleMex.XtraEditors.LookUpEdit
            Me.lblSottoConto = New System.Windows.Forms.Label
            Me.LookUpSottoConto = New DorleMex.XtraEditors.LookUpEdit
            Me.chkCapoConto = New DorleMex.XtraEditors.CheckEdit
            Me.chkRegolaSuTotale = New DorleMex.XtraEditors.CheckEdit
            Me.lblSegno = New System.Windows.Forms.Label
            Me.LookUpSegno = New DorleMex.XtraEditors.LookUpEdit
            Me.lblRegola = New System.Windows.Forms.Label
            Me.LookUpRegola = New DorleMex.XtraEditors.LookUpEdit
            Me.lblImporto = New System.Windows.Forms.Label
            Me.txtImporto = New DorleMex.XtraEditors.TextEdit
            Me.lblPianoConti = New System.Windows.Forms.Label
            Me.chkDaTrascodificare = New System.Windows.Forms.CheckBox
            Me.GridPianoConti = New AppComponents.AppGrid
            Me.DataEntryPanel.SuspendLayout()
            Me.SuspendLayout()
            '
            'DataEntryPanel
            '
            Me.DataEntryPanel.Controls.Add(Me.lblContoDatiBil)
            Me.DataEntryPanel.Controls.Add(Me.txtContoDatiBil)
            Me.DataEntryPanel.Controls.Add(Me.lblConto)
            Me.DataEntryPanel.Controls.Add(Me.LookUpConto)
            Me.DataEntryPanel.Controls.Add(Me.lblSottoConto)
            Me.DataEntryPanel.Controls.Add(Me.LookUpSottoConto)
            Me.DataEntryPanel.Controls.Add(Me.chkCapoConto)
            Me.DataEntryPanel.Controls.Add(Me.chkRegolaSuTotale)
            Me.DataEntryPanel.Controls.Add(Me.lblSegno)
            Me.DataEntryPanel.Controls.Add(Me.LookUpSegno)
            Me.DataEntryPanel.Controls.Add(Me.lblRegola)
            Me.DataEntryPanel.Controls.Add(Me.LookUpRegola)
            Me.DataEntryPanel.Controls.Add(Me.lblImporto)
            Me.DataEntryPanel.Controls.Add(Me.txtImporto)
            Me.DataEntryPanel.Controls.Add(Me.lblPianoConti)
            Me.DataEntryPanel.Controls.Add(Me.chkDaTrascodificare)
            Me.DataEntryPanel.Controls.Add(Me.GridPianoConti)
            '
            'lblContoDatiBil
            '
            Me.lblContoDatiBil.Location = New System.Drawing.Point(12, 14)
            Me.lblContoDatiBil.Name = "lblContoDatiBil"
            Me.lblContoDatiBil.Size = New System.Drawing.Size(130, 16)
            Me.lblContoDatiBil.Text = "Conto dati bilancio"
            '
            'txtContoDatiBil
            '
            Me.txtContoDatiBil.Location = New System.Drawing.Point(146, 12)
            Me.txtContoDatiBil.Name = "txtContoDatiBil"
            Me.txtContoDatiBil.Size = New System.Drawing.Size(160, 20)
            Me.txtContoDatiBil.TabIndex = 0
            '
            'chkCapoConto
            '
            Me.chkCapoConto.Location = New System.Drawing.Point(316, 12)
            Me.chkCapoConto.Name = "chkCapoConto"
            Me.chkCapoConto.Properties.Caption = " Capoconto"
            Me.chkCapoConto.Size = New System.Drawing.Size(120, 20)
            Me.chkCapoConto.TabIndex = 1
            '
            'lblConto
            '
            Me.lblConto.Location = New System.Drawing.Point(12, 40)
            Me.lblConto.Name = "lblConto"
            Me.lblConto.Size = New System.Drawing.Size(130, 16)
            Me.lblConto.Text = "Conto"
            '
            'LookUpConto
            '
            Me.LookUpConto.Location = New System.Drawing.Point(146, 38)
            Me.LookUpConto.Name = "LookUpConto"
            Me.LookUpConto.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
            Me.LookUpConto.Properties.PopupWidth = 400
            Me.LookUpConto.Size = New System.Drawing.Size(290, 20)
            Me.LookUpConto.TabIndex = 2
            '
            'lblSottoConto
            '
            Me.lblSottoConto.Location = New System.Drawing.Point(12, 66)
            Me.lblSottoConto.Name = "lblSottoConto"
            Me.lblSottoConto.Size = New System.Drawing.Size(130, 16)
            Me.lblSottoConto.Text = "Sottoconto"
            '
            'LookUpSottoConto
            '
            Me.LookUpSottoConto.Location = New System.Drawing.Point(146, 64)
            Me.LookUpSottoConto.Name = "LookUpSottoConto"
            Me.LookUpSottoConto.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
            Me.LookUpSottoConto.Properties.PopupWidth = 400
            Me.LookUpSottoConto.Size = New System.Drawing.Size(290, 20)
            Me.LookUpSottoConto.TabIndex = 3
            '
            'lblSegno
            '
            Me.lblSegno.Location = New System.Drawing.Point(12, 92)
            Me.lblSegno.Name = "lblSegno"
            Me.lblSegno.Size = New System.Drawing.Size(130, 16)
            Me.lblSegno.Text = "Segno"
            '
            'LookUpSegno
            '
            Me.LookUpSegno.Location = New System.Drawing.Point(146, 90)
            Me.LookUpSegno.Name = "LookUpSegno"
            Me.LookUpSegno.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
            Me.LookUpSegno.Size = New System.Drawing.Size(160, 20)
            Me.LookUpSegno.TabIndex = 4
            '
            'lblRegola
            '
            Me.lblRegola.Location = New System.Drawing.Point(12, 118)
            Me.lblRegola.Name = "lblRegola"
            Me.lblRegola.Size = New System.Drawing.Size(130, 16)
            Me.lblRegola.Text = "Regola"
            '
            'LookUpRegola
            '
            Me.LookUpRegola.Location = New System.Drawing.Point(146, 116)
            Me.LookUpRegola.Name = "LookUpRegola"
            Me.LookUpRegola.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
            Me.LookUpRegola.Size = New System.Drawing.Size(160, 20)
            Me.LookUpRegola.TabIndex = 5
            '
            'chkRegolaSuTotale
            '
            Me.chkRegolaSuTotale.Location = New System.Drawing.Point(316, 116)
            Me.chkRegolaSuTotale.Name = "chkRegolaSuTotale"
            Me.chkRegolaSuTotale.Properties.Caption = " Regola sul totale"
            Me.chkRegolaSuTotale.Size = New System.Drawing.Size(150, 20)
            Me.chkRegolaSuTotale.TabIndex = 6
            '
            'lblImporto
            '
            Me.lblImporto.Location = New System.Drawing.Point(12, 144)
            Me.lblImporto.Name = "lblImporto"
            Me.lblImporto.Size = New System.Drawing.Size(130, 16)
            Me.lblImporto.Text = "Importo"
            '
            'txtImporto
            '
            Me.txtImporto.Location = New System.Drawing.Point(146, 142)
            Me.txtImporto.Name = "txtImporto"
            Me.txtImporto.Size = New System.Drawing.Size(160, 20)
            Me.txtImporto.TabIndex = 7
            '
            'lblPianoConti
            '
            Me.lblPianoConti.Location = New System.Drawing.Point(12, 176)
            Me.lblPianoConti.Name = "lblPianoConti"
            Me.lblPianoConti.Size = New System.Drawing.Size(200, 16)
            Me.lblPianoConti.Text = "Conti dei dati di bilancio"
            '
            'chkDaTrascodificare
            '
            Me.chkDaTrascodificare.Location = New System.Drawing.Point(216, 174)
            Me.chkDaTrascodificare.Name = "chkDaTrascodificare"
            Me.chkDaTrascodificare.Size = New System.Drawing.Size(220, 20)
            Me.chkDaTrascodificare.Text = "Solo conti da trascodificare"
            '
            'GridPianoConti
            '
            Me.GridPianoConti.Location = New System.Drawing.Point(12, 198)
            Me.GridPianoConti.Name = "GridPianoConti"
            Me.GridPianoConti.Size = New System.Drawing.Size(460, 200)
            Me.GridPianoConti.TabIndex = 8
            '
            'Trascodifica
            '
            Me.ClientSize = New System.Drawing.Size(900, 470)
            Me.Name = "Trascodifica"
            Me.Text = "Trascodifica"
            Me.DataEntryPanel.ResumeLayout(False)
            Me.ResumeLayout(False)
        End Sub

    End Class
End Namespace
