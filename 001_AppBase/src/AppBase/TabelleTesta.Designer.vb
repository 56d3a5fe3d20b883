Namespace AppBase
    Partial Class TabelleTesta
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
        Friend WithEvents lblCodice As System.Windows.Forms.Label
        Friend WithEvents txtCodice As DorleMex.XtraEditors.TextEdit
        Friend WithEvents lblCodInterno As System.Windows.Forms.Label
        Friend WithEvents txtCodInterno As DorleMex.XtraEditors.TextEdit
        Friend WithEvents lblDescrizione As System.Windows.Forms.Label
        Friend WithEvents txtDescrizione As DorleMex.XtraEditors.TextEdit
        Friend WithEvents lblNatura As System.Windows.Forms.Label
        Friend WithEvents lueNatura As DorleMex.XtraEditors.LookUpEdit
        Friend WithEvents lblNumRighe As System.Windows.Forms.Label
        Friend WithEvents txtNumRighe As DorleMex.XtraEditors.TextEdit
        Friend WithEvents lblNumColonne As System.Windows.Forms.Label
        Friend WithEvents txtNumColonne As DorleMex.XtraEditors.TextEdit
        Friend WithEvents lblRiduzioneCifre As System.Windows.Forms.Label
        Friend WithEvents txtRiduzioneCifre As DorleMex.XtraEditors.TextEdit
        Friend WithEvents lblTraduzioneDefault As System.Windows.Forms.Label
        Friend WithEvents lueTraduzioneDefault As DorleMex.XtraEditors.LookUpEdit
        Friend WithEvents lblTipoBilRif As System.Windows.Forms.Label
        Friend WithEvents lueTipoBilRif As DorleMex.XtraEditors.LookUpEdit
        Friend WithEvents lblCodEsterno As System.Windows.Forms.Label
        Friend WithEvents txtCodEsterno As DorleMex.XtraEditors.TextEdit
        Friend WithEvents lblTracciatoID As System.Windows.Forms.Label
        Friend WithEvents lueTracciatoID As DorleMex.XtraEditors.LookUpEdit

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.lblCodice = New System.Windows.Forms.Label
            Me.txtCodice = New DorleMex.XtraEditors.TextEdit
            Me.lblCodInterno = New System.Windows.Forms.Label
            Me.txtCodInterno = New DorleMex.XtraEditors.TextEdit
            Me.lblDescrizione = New System.Windows.Forms.Label
            Me.txtDescrizione = New DorleMex.XtraEditors.TextEdit
            Me.lblNatura = New System.Windows.Forms.Label
            Me.lueNatura = New DorleMex.XtraEditors.LookUpEdit
            Me.lblNumRighe = New System.Windows.Forms.Label
            Me.txtNumRighe = New DorleMex.XtraEditors.TextEdit
            Me.lblNumColonne = New System.Windows.Forms.Label
            Me.txtNumColonne = New DorleMex.XtraEditors.TextEdit
            Me.lblRiduzioneCifre = New System.Windows.Forms.Label
            Me.txtRiduzioneCifre = New DorleMex.XtraEditors.TextEdit
            Me.lblTraduzioneDefault = New System.Windows.Forms.Label
            Me.lueTraduzioneDefault = New DorleMex.XtraEditors.LookUpEdit
            Me.lblTipoBilRif = New System.Windows.Forms.Label
            Me.lueTipoBilRif = New DorleMex.XtraEditors.LookUpEdit
            Me.lblCodEsterno = New System.Windows.Forms.Label
            Me.txtCodEsterno = New DorleMex.XtraEditors.TextEdit
            Me.lblTracciatoID = New System.Windows.Forms.Label
            Me.lueTracciatoID = New DorleMex.XtraEditors.LookUpEdit
            Me.SuspendLayout()
            '
            'lblCodice
            '
            Me.lblCodice.Location = New System.Drawing.Point(16, 19)
            Me.lblCodice.Name = "lblCodice"
            Me.lblCodice.Size = New System.Drawing.Size(150, 16)
            Me.lblCodice.Text = "Codice"
            '
            'txtCodice
            '
            Me.txtCodice.Location = New System.Drawing.Point(174, 16)
            Me.txtCodice.Name = "txtCodice"
            Me.txtCodice.Size = New System.Drawing.Size(260, 21)
            '
            'lblCodInterno
            '
            Me.lblCodInterno.Location = New System.Drawing.Point(16, 49)
            Me.lblCodInterno.Name = "lblCodInterno"
            Me.lblCodInterno.Size = New System.Drawing.Size(150, 16)
            Me.lblCodInterno.Text = "Codice interno"
            '
            'txtCodInterno
            '
            Me.txtCodInterno.Location = New System.Drawing.Point(174, 46)
            Me.txtCodInterno.Name = "txtCodInterno"
            Me.txtCodInterno.Size = New System.Drawing.Size(260, 21)
            '
            'lblDescrizione
            '
            Me.lblDescrizione.Location = New System.Drawing.Point(16, 79)
            Me.lblDescrizione.Name = "lblDescrizione"
            Me.lblDescrizione.Size = New System.Drawing.Size(150, 16)
            Me.lblDescrizione.Text = "Descrizione"
            '
            'txtDescrizione
            '
            Me.txtDescrizione.Location = New System.Drawing.Point(174, 76)
            Me.txtDescrizione.Name = "txtDescrizione"
            Me.txtDescrizione.Size = New System.Drawing.Size(260, 21)
            '
            'lblNatura
            '
            Me.lblNatura.Location = New System.Drawing.Point(16, 109)
            Me.lblNatura.Name = "lblNatura"
            Me.lblNatura.Size = New System.Drawing.Size(150, 16)
            Me.lblNatura.Text = "Natura"
            '
            'lueNatura
            '
            Me.lueNatura.Location = New System.Drawing.Point(174, 106)
            Me.lueNatura.Name = "lueNatura"
            Me.lueNatura.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
            Me.lueNatura.Size = New System.Drawing.Size(260, 21)
            '
            'lblNumRighe
            '
            Me.lblNumRighe.Location = New System.Drawing.Point(16, 139)
            Me.lblNumRighe.Name = "lblNumRighe"
            Me.lblNumRighe.Size = New System.Drawing.Size(150, 16)
            Me.lblNumRighe.Text = "Numero righe"
            '
            'txtNumRighe
            '
            Me.txtNumRighe.Location = New System.Drawing.Point(174, 136)
            Me.txtNumRighe.Name = "txtNumRighe"
            Me.txtNumRighe.Size = New System.Drawing.Size(260, 21)
            '
            'lblNumColonne
            '
            Me.lblNumColonne.Location = New System.Drawing.Point(16, 169)
            Me.lblNumColonne.Name = "lblNumColonne"
            Me.lblNumColonne.Size = New System.Drawing.Size(150, 16)
            Me.lblNumColonne.Text = "Numero colonne"
            '
            'txtNumColonne
            '
            Me.txtNumColonne.Location = New System.Drawing.Point(174, 166)
            Me.txtNumColonne.Name = "txtNumColonne"
            Me.txtNumColonne.Size = New System.Drawing.Size(260, 21)
            '
            'lblRiduzioneCifre
            '
            Me.lblRiduzioneCifre.Location = New System.Drawing.Point(16, 199)
            Me.lblRiduzioneCifre.Name = "lblRiduzioneCifre"
            Me.lblRiduzioneCifre.Size = New System.Drawing.Size(150, 16)
            Me.lblRiduzioneCifre.Text = "Riduzione cifre"
            '
            'txtRiduzioneCifre
            '
            Me.txtRiduzioneCifre.Location = New System.Drawing.Point(174, 196)
            Me.txtRiduzioneCifre.Name = "txtRiduzioneCifre"
            Me.txtRiduzioneCifre.Size = New System.Drawing.Size(260, 21)
            '
            'lblTraduzioneDefault
            '
            Me.lblTraduzioneDefault.Location = New System.Drawing.Point(16, 229)
            Me.lblTraduzioneDefault.Name = "lblTraduzioneDefault"
            Me.lblTraduzioneDefault.Size = New System.Drawing.Size(150, 16)
            Me.lblTraduzioneDefault.Text = "Lingua predefinita"
            '
            'lueTraduzioneDefault
            '
            Me.lueTraduzioneDefault.Location = New System.Drawing.Point(174, 226)
            Me.lueTraduzioneDefault.Name = "lueTraduzioneDefault"
            Me.lueTraduzioneDefault.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
            Me.lueTraduzioneDefault.Size = New System.Drawing.Size(260, 21)
            '
            'lblTipoBilRif
            '
            Me.lblTipoBilRif.Location = New System.Drawing.Point(16, 259)
            Me.lblTipoBilRif.Name = "lblTipoBilRif"
            Me.lblTipoBilRif.Size = New System.Drawing.Size(150, 16)
            Me.lblTipoBilRif.Text = "Bilancio di riferimento"
            '
            'lueTipoBilRif
            '
            Me.lueTipoBilRif.Location = New System.Drawing.Point(174, 256)
            Me.lueTipoBilRif.Name = "lueTipoBilRif"
            Me.lueTipoBilRif.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
            Me.lueTipoBilRif.Size = New System.Drawing.Size(260, 21)
            '
            'lblCodEsterno
            '
            Me.lblCodEsterno.Location = New System.Drawing.Point(16, 289)
            Me.lblCodEsterno.Name = "lblCodEsterno"
            Me.lblCodEsterno.Size = New System.Drawing.Size(150, 16)
            Me.lblCodEsterno.Text = "Codice esterno"
            '
            'txtCodEsterno
            '
            Me.txtCodEsterno.Location = New System.Drawing.Point(174, 286)
            Me.txtCodEsterno.Name = "txtCodEsterno"
            Me.txtCodEsterno.Size = New System.Drawing.Size(260, 21)
            '
            'lblTracciatoID
            '
            Me.lblTracciatoID.Location = New System.Drawing.Point(16, 319)
            Me.lblTracciatoID.Name = "lblTracciatoID"
            Me.lblTracciatoID.Size = New System.Drawing.Size(150, 16)
            Me.lblTracciatoID.Text = "Tracciato di importazione"
            '
            'lueTracciatoID
            '
            Me.lueTracciatoID.Location = New System.Drawing.Point(174, 316)
            Me.lueTracciatoID.Name = "lueTracciatoID"
            Me.lueTracciatoID.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
            Me.lueTracciatoID.Size = New System.Drawing.Size(260, 21)
            '
            'TabelleTesta
            '
            Me.DataEntryPanel.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblCodice, Me.txtCodice, Me.lblCodInterno, Me.txtCodInterno, Me.lblDescrizione, Me.txtDescrizione, Me.lblNatura, Me.lueNatura, Me.lblNumRighe, Me.txtNumRighe, Me.lblNumColonne, Me.txtNumColonne, Me.lblRiduzioneCifre, Me.txtRiduzioneCifre, Me.lblTraduzioneDefault, Me.lueTraduzioneDefault, Me.lblTipoBilRif, Me.lueTipoBilRif, Me.lblCodEsterno, Me.txtCodEsterno, Me.lblTracciatoID, Me.lueTracciatoID})
            Me.ClientSize = New System.Drawing.Size(760, 440)
            Me.Name = "TabelleTesta"
            Me.Text = "Tabelle"
            Me.ResumeLayout(False)
        End Sub

    End Class
End Namespace
