Namespace AppBase
    Partial Class StruttureTeste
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
        Friend WithEvents lblCodStruttura As System.Windows.Forms.Label
        Friend WithEvents txtCodStruttura As DorleMex.XtraEditors.TextEdit
        Friend WithEvents lblDescStruttura As System.Windows.Forms.Label
        Friend WithEvents txtDescStruttura As DorleMex.XtraEditors.TextEdit
        Friend WithEvents lblTipoCE As System.Windows.Forms.Label
        Friend WithEvents txtTipoCE As DorleMex.XtraEditors.TextEdit
        Friend WithEvents lblCodTradDef As System.Windows.Forms.Label
        Friend WithEvents txtCodTradDef As DorleMex.XtraEditors.TextEdit
        Friend WithEvents lblTipoStruttura As System.Windows.Forms.Label
        Friend WithEvents txtTipoStruttura As DorleMex.XtraEditors.TextEdit
        Friend WithEvents lblCodTassonomia As System.Windows.Forms.Label
        Friend WithEvents txtCodTassonomia As DorleMex.XtraEditors.TextEdit

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.lblCodice = New System.Windows.Forms.Label
            Me.txtCodice = New DorleMex.XtraEditors.TextEdit
            Me.lblCodStruttura = New System.Windows.Forms.Label
            Me.txtCodStruttura = New DorleMex.XtraEditors.TextEdit
            Me.lblDescStruttura = New System.Windows.Forms.Label
            Me.txtDescStruttura = New DorleMex.XtraEditors.TextEdit
            Me.lblTipoCE = New System.Windows.Forms.Label
            Me.txtTipoCE = New DorleMex.XtraEditors.TextEdit
            Me.lblCodTradDef = New System.Windows.Forms.Label
            Me.txtCodTradDef = New DorleMex.XtraEditors.TextEdit
            Me.lblTipoStruttura = New System.Windows.Forms.Label
            Me.txtTipoStruttura = New DorleMex.XtraEditors.TextEdit
            Me.lblCodTassonomia = New System.Windows.Forms.Label
            Me.txtCodTassonomia = New DorleMex.XtraEditors.TextEdit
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
            'lblCodStruttura
            '
            Me.lblCodStruttura.Location = New System.Drawing.Point(16, 49)
            Me.lblCodStruttura.Name = "lblCodStruttura"
            Me.lblCodStruttura.Size = New System.Drawing.Size(150, 16)
            Me.lblCodStruttura.Text = "Codice struttura"
            '
            'txtCodStruttura
            '
            Me.txtCodStruttura.Location = New System.Drawing.Point(174, 46)
            Me.txtCodStruttura.Name = "txtCodStruttura"
            Me.txtCodStruttura.Size = New System.Drawing.Size(260, 21)
            '
            'lblDescStruttura
            '
            Me.lblDescStruttura.Location = New System.Drawing.Point(16, 79)
            Me.lblDescStruttura.Name = "lblDescStruttura"
            Me.lblDescStruttura.Size = New System.Drawing.Size(150, 16)
            Me.lblDescStruttura.Text = "Descrizione"
            '
            'txtDescStruttura
            '
            Me.txtDescStruttura.Location = New System.Drawing.Point(174, 76)
            Me.txtDescStruttura.Name = "txtDescStruttura"
            Me.txtDescStruttura.Size = New System.Drawing.Size(260, 21)
            '
            'lblTipoCE
            '
            Me.lblTipoCE.Location = New System.Drawing.Point(16, 109)
            Me.lblTipoCE.Name = "lblTipoCE"
            Me.lblTipoCE.Size = New System.Drawing.Size(150, 16)
            Me.lblTipoCE.Text = "Tipo conto economico"
            '
            'txtTipoCE
            '
            Me.txtTipoCE.Location = New System.Drawing.Point(174, 106)
            Me.txtTipoCE.Name = "txtTipoCE"
            Me.txtTipoCE.Size = New System.Drawing.Size(260, 21)
            '
            'lblCodTradDef
            '
            Me.lblCodTradDef.Location = New System.Drawing.Point(16, 139)
            Me.lblCodTradDef.Name = "lblCodTradDef"
            Me.lblCodTradDef.Size = New System.Drawing.Size(150, 16)
            Me.lblCodTradDef.Text = "Traduzione"
            '
            'txtCodTradDef
            '
            Me.txtCodTradDef.Location = New System.Drawing.Point(174, 136)
            Me.txtCodTradDef.Name = "txtCodTradDef"
            Me.txtCodTradDef.Size = New System.Drawing.Size(260, 21)
            '
            'lblTipoStruttura
            '
            Me.lblTipoStruttura.Location = New System.Drawing.Point(16, 169)
            Me.lblTipoStruttura.Name = "lblTipoStruttura"
            Me.lblTipoStruttura.Size = New System.Drawing.Size(150, 16)
            Me.lblTipoStruttura.Text = "Tipo struttura"
            '
            'txtTipoStruttura
            '
            Me.txtTipoStruttura.Location = New System.Drawing.Point(174, 166)
            Me.txtTipoStruttura.Name = "txtTipoStruttura"
            Me.txtTipoStruttura.Size = New System.Drawing.Size(260, 21)
            '
            'lblCodTassonomia
            '
            Me.lblCodTassonomia.Location = New System.Drawing.Point(16, 199)
            Me.lblCodTassonomia.Name = "lblCodTassonomia"
            Me.lblCodTassonomia.Size = New System.Drawing.Size(150, 16)
            Me.lblCodTassonomia.Text = "Tassonomia XBRL"
            '
            'txtCodTassonomia
            '
            Me.txtCodTassonomia.Location = New System.Drawing.Point(174, 196)
            Me.txtCodTassonomia.Name = "txtCodTassonomia"
            Me.txtCodTassonomia.Size = New System.Drawing.Size(260, 21)
            '
            'StruttureTeste
            '
            Me.DataEntryPanel.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblCodice, Me.txtCodice, Me.lblCodStruttura, Me.txtCodStruttura, Me.lblDescStruttura, Me.txtDescStruttura, Me.lblTipoCE, Me.txtTipoCE, Me.lblCodTradDef, Me.txtCodTradDef, Me.lblTipoStruttura, Me.txtTipoStruttura, Me.lblCodTassonomia, Me.txtCodTassonomia})
            Me.ClientSize = New System.Drawing.Size(600, 440)
            Me.Name = "StruttureTeste"
            Me.Text = "Strutture di Bilancio"
            Me.ResumeLayout(False)
        End Sub

    End Class
End Namespace
