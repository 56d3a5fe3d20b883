Namespace AppBase
    Partial Class ParametriBilancio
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
        Friend WithEvents lblDescrizione As System.Windows.Forms.Label
        Friend WithEvents txtDescrizione As DorleMex.XtraEditors.TextEdit
        Friend WithEvents lblStrutturaBilancio As System.Windows.Forms.Label
        Friend WithEvents txtStrutturaBilancio As DorleMex.XtraEditors.TextEdit
        Friend WithEvents lblPrimaDivisa As System.Windows.Forms.Label
        Friend WithEvents txtPrimaDivisa As DorleMex.XtraEditors.TextEdit
        Friend WithEvents lblDecimaliContoPD As System.Windows.Forms.Label
        Friend WithEvents txtDecimaliContoPD As DorleMex.XtraEditors.TextEdit
        Friend WithEvents lblDecimaliSottocontoPD As System.Windows.Forms.Label
        Friend WithEvents txtDecimaliSottocontoPD As DorleMex.XtraEditors.TextEdit
        Friend WithEvents lblSecondaDivisa As System.Windows.Forms.Label
        Friend WithEvents txtSecondaDivisa As DorleMex.XtraEditors.TextEdit
        Friend WithEvents lblDecimaliContoSD As System.Windows.Forms.Label
        Friend WithEvents txtDecimaliContoSD As DorleMex.XtraEditors.TextEdit
        Friend WithEvents lblDecimaliSottocontoSD As System.Windows.Forms.Label
        Friend WithEvents txtDecimaliSottocontoSD As DorleMex.XtraEditors.TextEdit
        Friend WithEvents lblIntercompany As System.Windows.Forms.Label
        Friend WithEvents txtIntercompany As DorleMex.XtraEditors.TextEdit

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.lblCodice = New System.Windows.Forms.Label
            Me.txtCodice = New DorleMex.XtraEditors.TextEdit
            Me.lblDescrizione = New System.Windows.Forms.Label
            Me.txtDescrizione = New DorleMex.XtraEditors.TextEdit
            Me.lblStrutturaBilancio = New System.Windows.Forms.Label
            Me.txtStrutturaBilancio = New DorleMex.XtraEditors.TextEdit
            Me.lblPrimaDivisa = New System.Windows.Forms.Label
            Me.txtPrimaDivisa = New DorleMex.XtraEditors.TextEdit
            Me.lblDecimaliContoPD = New System.Windows.Forms.Label
            Me.txtDecimaliContoPD = New DorleMex.XtraEditors.TextEdit
            Me.lblDecimaliSottocontoPD = New System.Windows.Forms.Label
            Me.txtDecimaliSottocontoPD = New DorleMex.XtraEditors.TextEdit
            Me.lblSecondaDivisa = New System.Windows.Forms.Label
            Me.txtSecondaDivisa = New DorleMex.XtraEditors.TextEdit
            Me.lblDecimaliContoSD = New System.Windows.Forms.Label
            Me.txtDecimaliContoSD = New DorleMex.XtraEditors.TextEdit
            Me.lblDecimaliSottocontoSD = New System.Windows.Forms.Label
            Me.txtDecimaliSottocontoSD = New DorleMex.XtraEditors.TextEdit
            Me.lblIntercompany = New System.Windows.Forms.Label
            Me.txtIntercompany = New DorleMex.XtraEditors.TextEdit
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
            'lblDescrizione
            '
            Me.lblDescrizione.Location = New System.Drawing.Point(16, 49)
            Me.lblDescrizione.Name = "lblDescrizione"
            Me.lblDescrizione.Size = New System.Drawing.Size(150, 16)
            Me.lblDescrizione.Text = "Descrizione"
            '
            'txtDescrizione
            '
            Me.txtDescrizione.Location = New System.Drawing.Point(174, 46)
            Me.txtDescrizione.Name = "txtDescrizione"
            Me.txtDescrizione.Size = New System.Drawing.Size(260, 21)
            '
            'lblStrutturaBilancio
            '
            Me.lblStrutturaBilancio.Location = New System.Drawing.Point(16, 79)
            Me.lblStrutturaBilancio.Name = "lblStrutturaBilancio"
            Me.lblStrutturaBilancio.Size = New System.Drawing.Size(150, 16)
            Me.lblStrutturaBilancio.Text = "Struttura"
            '
            'txtStrutturaBilancio
            '
            Me.txtStrutturaBilancio.Location = New System.Drawing.Point(174, 76)
            Me.txtStrutturaBilancio.Name = "txtStrutturaBilancio"
            Me.txtStrutturaBilancio.Size = New System.Drawing.Size(260, 21)
            '
            'lblPrimaDivisa
            '
            Me.lblPrimaDivisa.Location = New System.Drawing.Point(16, 109)
            Me.lblPrimaDivisa.Name = "lblPrimaDivisa"
            Me.lblPrimaDivisa.Size = New System.Drawing.Size(150, 16)
            Me.lblPrimaDivisa.Text = "Prima divisa"
            '
            'txtPrimaDivisa
            '
            Me.txtPrimaDivisa.Location = New System.Drawing.Point(174, 106)
            Me.txtPrimaDivisa.Name = "txtPrimaDivisa"
            Me.txtPrimaDivisa.Size = New System.Drawing.Size(260, 21)
            '
            'lblDecimaliContoPD
            '
            Me.lblDecimaliContoPD.Location = New System.Drawing.Point(16, 139)
            Me.lblDecimaliContoPD.Name = "lblDecimaliContoPD"
            Me.lblDecimaliContoPD.Size = New System.Drawing.Size(150, 16)
            Me.lblDecimaliContoPD.Text = "Decimali conto"
            '
            'txtDecimaliContoPD
            '
            Me.txtDecimaliContoPD.Location = New System.Drawing.Point(174, 136)
            Me.txtDecimaliContoPD.Name = "txtDecimaliContoPD"
            Me.txtDecimaliContoPD.Size = New System.Drawing.Size(260, 21)
            '
            'lblDecimaliSottocontoPD
            '
            Me.lblDecimaliSottocontoPD.Location = New System.Drawing.Point(16, 169)
            Me.lblDecimaliSottocontoPD.Name = "lblDecimaliSottocontoPD"
            Me.lblDecimaliSottocontoPD.Size = New System.Drawing.Size(150, 16)
            Me.lblDecimaliSottocontoPD.Text = "Decimali sottoconto"
            '
            'txtDecimaliSottocontoPD
            '
            Me.txtDecimaliSottocontoPD.Location = New System.Drawing.Point(174, 166)
            Me.txtDecimaliSottocontoPD.Name = "txtDecimaliSottocontoPD"
            Me.txtDecimaliSottocontoPD.Size = New System.Drawing.Size(260, 21)
            '
            'lblSecondaDivisa
            '
            Me.lblSecondaDivisa.Location = New System.Drawing.Point(16, 199)
            Me.lblSecondaDivisa.Name = "lblSecondaDivisa"
            Me.lblSecondaDivisa.Size = New System.Drawing.Size(150, 16)
            Me.lblSecondaDivisa.Text = "Seconda divisa"
            '
            'txtSecondaDivisa
            '
            Me.txtSecondaDivisa.Location = New System.Drawing.Point(174, 196)
            Me.txtSecondaDivisa.Name = "txtSecondaDivisa"
            Me.txtSecondaDivisa.Size = New System.Drawing.Size(260, 21)
            '
            'lblDecimaliContoSD
            '
            Me.lblDecimaliContoSD.Location = New System.Drawing.Point(16, 229)
            Me.lblDecimaliContoSD.Name = "lblDecimaliContoSD"
            Me.lblDecimaliContoSD.Size = New System.Drawing.Size(150, 16)
            Me.lblDecimaliContoSD.Text = "Decimali conto (2a)"
            '
            'txtDecimaliContoSD
            '
            Me.txtDecimaliContoSD.Location = New System.Drawing.Point(174, 226)
            Me.txtDecimaliContoSD.Name = "txtDecimaliContoSD"
            Me.txtDecimaliContoSD.Size = New System.Drawing.Size(260, 21)
            '
            'lblDecimaliSottocontoSD
            '
            Me.lblDecimaliSottocontoSD.Location = New System.Drawing.Point(16, 259)
            Me.lblDecimaliSottocontoSD.Name = "lblDecimaliSottocontoSD"
            Me.lblDecimaliSottocontoSD.Size = New System.Drawing.Size(150, 16)
            Me.lblDecimaliSottocontoSD.Text = "Decimali sottoconto (2a)"
            '
            'txtDecimaliSottocontoSD
            '
            Me.txtDecimaliSottocontoSD.Location = New System.Drawing.Point(174, 256)
            Me.txtDecimaliSottocontoSD.Name = "txtDecimaliSottocontoSD"
            Me.txtDecimaliSottocontoSD.Size = New System.Drawing.Size(260, 21)
            '
            'lblIntercompany
            '
            Me.lblIntercompany.Location = New System.Drawing.Point(16, 289)
            Me.lblIntercompany.Name = "lblIntercompany"
            Me.lblIntercompany.Size = New System.Drawing.Size(150, 16)
            Me.lblIntercompany.Text = "Intercompany (T/F)"
            '
            'txtIntercompany
            '
            Me.txtIntercompany.Location = New System.Drawing.Point(174, 286)
            Me.txtIntercompany.Name = "txtIntercompany"
            Me.txtIntercompany.Size = New System.Drawing.Size(260, 21)
            '
            'ParametriBilancio
            '
            Me.DataEntryPanel.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblCodice, Me.txtCodice, Me.lblDescrizione, Me.txtDescrizione, Me.lblStrutturaBilancio, Me.txtStrutturaBilancio, Me.lblPrimaDivisa, Me.txtPrimaDivisa, Me.lblDecimaliContoPD, Me.txtDecimaliContoPD, Me.lblDecimaliSottocontoPD, Me.txtDecimaliSottocontoPD, Me.lblSecondaDivisa, Me.txtSecondaDivisa, Me.lblDecimaliContoSD, Me.txtDecimaliContoSD, Me.lblDecimaliSottocontoSD, Me.txtDecimaliSottocontoSD, Me.lblIntercompany, Me.txtIntercompany})
            Me.ClientSize = New System.Drawing.Size(600, 440)
            Me.Name = "ParametriBilancio"
            Me.Text = "Parametri Bilancio"
            Me.ResumeLayout(False)
        End Sub

    End Class
End Namespace
