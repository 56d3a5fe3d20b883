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

        Friend WithEvents LCodStruttura As System.Windows.Forms.Label
        Friend WithEvents CodStruttura As DorleMex.XtraEditors.TextEdit
        Friend WithEvents LDescStruttura As System.Windows.Forms.Label
        Friend WithEvents DescStruttura As DorleMex.XtraEditors.TextEdit
        Friend WithEvents LTipoCE As System.Windows.Forms.Label
        Friend WithEvents TipoCE As DorleMex.XtraEditors.SpinEdit
        Friend WithEvents LCodTradDef As System.Windows.Forms.Label
        Friend WithEvents CodTradDef As DorleMex.XtraEditors.LookUpEdit
        Friend WithEvents LStruttCompatibile As System.Windows.Forms.Label
        Friend WithEvents StruttCompatibile As DorleMex.XtraEditors.LookUpEdit
        Friend WithEvents LTipoStruttura As System.Windows.Forms.Label
        Friend WithEvents TipoStruttura As DorleMex.XtraEditors.LookUpEdit
        Friend WithEvents LCodTassonomia As System.Windows.Forms.Label
        Friend WithEvents CodTassonomia As DorleMex.XtraEditors.LookUpEdit
        Friend WithEvents LEntitaLocale As System.Windows.Forms.Label
        Friend WithEvents EntitaLocale As DorleMex.XtraEditors.CheckEdit

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.LCodStruttura = New System.Windows.Forms.Label
            Me.CodStruttura = New DorleMex.XtraEditors.TextEdit
            Me.LDescStruttura = New System.Windows.Forms.Label
            Me.DescStruttura = New DorleMex.XtraEditors.TextEdit
            Me.LTipoCE = New System.Windows.Forms.Label
            Me.TipoCE = New DorleMex.XtraEditors.SpinEdit
            Me.LCodTradDef = New System.Windows.Forms.Label
            Me.CodTradDef = New DorleMex.XtraEditors.LookUpEdit
            Me.LStruttCompatibile = New System.Windows.Forms.Label
            Me.StruttCompatibile = New DorleMex.XtraEditors.LookUpEdit
            Me.LTipoStruttura = New System.Windows.Forms.Label
            Me.TipoStruttura = New DorleMex.XtraEditors.LookUpEdit
            Me.LCodTassonomia = New System.Windows.Forms.Label
            Me.CodTassonomia = New DorleMex.XtraEditors.LookUpEdit
            Me.LEntitaLocale = New System.Windows.Forms.Label
            Me.EntitaLocale = New DorleMex.XtraEditors.CheckEdit
            Me.SuspendLayout()
            '
            'LCodStruttura
            '
            Me.LCodStruttura.Location = New System.Drawing.Point(16, 19)
            Me.LCodStruttura.Name = "LCodStruttura"
            Me.LCodStruttura.Size = New System.Drawing.Size(150, 16)
            Me.LCodStruttura.Text = "Codice struttura"
            '
            'CodStruttura
            '
            Me.CodStruttura.Location = New System.Drawing.Point(174, 16)
            Me.CodStruttura.Name = "CodStruttura"
            Me.CodStruttura.Size = New System.Drawing.Size(260, 21)
            '
            'LDescStruttura
            '
            Me.LDescStruttura.Location = New System.Drawing.Point(16, 45)
            Me.LDescStruttura.Name = "LDescStruttura"
            Me.LDescStruttura.Size = New System.Drawing.Size(150, 16)
            Me.LDescStruttura.Text = "Descrizione"
            '
            'DescStruttura
            '
            Me.DescStruttura.Location = New System.Drawing.Point(174, 42)
            Me.DescStruttura.Name = "DescStruttura"
            Me.DescStruttura.Size = New System.Drawing.Size(260, 21)
            '
            'LTipoCE
            '
            Me.LTipoCE.Location = New System.Drawing.Point(16, 71)
            Me.LTipoCE.Name = "LTipoCE"
            Me.LTipoCE.Size = New System.Drawing.Size(150, 16)
            Me.LTipoCE.Text = "Tipo conto economico"
            '
            'TipoCE
            '
            Me.TipoCE.Location = New System.Drawing.Point(174, 68)
            Me.TipoCE.Name = "TipoCE"
            Me.TipoCE.Size = New System.Drawing.Size(260, 21)
            '
            'LCodTradDef
            '
            Me.LCodTradDef.Location = New System.Drawing.Point(16, 97)
            Me.LCodTradDef.Name = "LCodTradDef"
            Me.LCodTradDef.Size = New System.Drawing.Size(150, 16)
            Me.LCodTradDef.Text = "Lingua predefinita"
            '
            'CodTradDef
            '
            Me.CodTradDef.Location = New System.Drawing.Point(174, 94)
            Me.CodTradDef.Name = "CodTradDef"
            Me.CodTradDef.Size = New System.Drawing.Size(260, 21)
            '
            'LStruttCompatibile
            '
            Me.LStruttCompatibile.Location = New System.Drawing.Point(16, 123)
            Me.LStruttCompatibile.Name = "LStruttCompatibile"
            Me.LStruttCompatibile.Size = New System.Drawing.Size(150, 16)
            Me.LStruttCompatibile.Text = "Struttura compatibile"
            '
            'StruttCompatibile
            '
            Me.StruttCompatibile.Location = New System.Drawing.Point(174, 120)
            Me.StruttCompatibile.Name = "StruttCompatibile"
            Me.StruttCompatibile.Size = New System.Drawing.Size(260, 21)
            '
            'LTipoStruttura
            '
            Me.LTipoStruttura.Location = New System.Drawing.Point(16, 149)
            Me.LTipoStruttura.Name = "LTipoStruttura"
            Me.LTipoStruttura.Size = New System.Drawing.Size(150, 16)
            Me.LTipoStruttura.Text = "Tipo struttura"
            '
            'TipoStruttura
            '
            Me.TipoStruttura.Location = New System.Drawing.Point(174, 146)
            Me.TipoStruttura.Name = "TipoStruttura"
            Me.TipoStruttura.Size = New System.Drawing.Size(260, 21)
            '
            'LCodTassonomia
            '
            Me.LCodTassonomia.Location = New System.Drawing.Point(16, 175)
            Me.LCodTassonomia.Name = "LCodTassonomia"
            Me.LCodTassonomia.Size = New System.Drawing.Size(150, 16)
            Me.LCodTassonomia.Text = "Tassonomia XBRL"
            '
            'CodTassonomia
            '
            Me.CodTassonomia.Location = New System.Drawing.Point(174, 172)
            Me.CodTassonomia.Name = "CodTassonomia"
            Me.CodTassonomia.Size = New System.Drawing.Size(260, 21)
            '
            'LEntitaLocale
            '
            Me.LEntitaLocale.Location = New System.Drawing.Point(16, 201)
            Me.LEntitaLocale.Name = "LEntitaLocale"
            Me.LEntitaLocale.Size = New System.Drawing.Size(150, 16)
            Me.LEntitaLocale.Text = "Entità locale"
            '
            'EntitaLocale
            '
            Me.EntitaLocale.Location = New System.Drawing.Point(174, 198)
            Me.EntitaLocale.Name = "EntitaLocale"
            Me.EntitaLocale.Properties.Caption = ""
            Me.EntitaLocale.Properties.ValueChecked = "T"
            Me.EntitaLocale.Properties.ValueUnchecked = "F"
            Me.EntitaLocale.Size = New System.Drawing.Size(24, 21)
            '
            'StruttureTeste
            '
            Me.DataEntryPanel.Controls.AddRange(New System.Windows.Forms.Control() {Me.LCodStruttura, Me.CodStruttura, Me.LDescStruttura, Me.DescStruttura, Me.LTipoCE, Me.TipoCE, Me.LCodTradDef, Me.CodTradDef, Me.LStruttCompatibile, Me.StruttCompatibile, Me.LTipoStruttura, Me.TipoStruttura, Me.LCodTassonomia, Me.CodTassonomia, Me.LEntitaLocale, Me.EntitaLocale})
            Me.ClientSize = New System.Drawing.Size(784, 414)
            Me.Name = "StruttureTeste"
            Me.Text = "Strutture di Bilancio"
            Me.ResumeLayout(False)
        End Sub

    End Class
End Namespace
