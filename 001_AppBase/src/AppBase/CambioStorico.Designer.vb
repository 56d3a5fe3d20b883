Namespace AppBase
    Partial Class CambioStorico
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
        Friend WithEvents lblAzienda As System.Windows.Forms.Label
        Friend WithEvents luAzienda As DorleMex.XtraEditors.LookUpEdit
        Friend WithEvents lblStrutturaBilancioID As System.Windows.Forms.Label
        Friend WithEvents luStruttura As DorleMex.XtraEditors.LookUpEdit
        Friend WithEvents lblPrimaDivisaID As System.Windows.Forms.Label
        Friend WithEvents luPrimaDivisa As DorleMex.XtraEditors.LookUpEdit
        Friend WithEvents lblSecondaDivisaID As System.Windows.Forms.Label
        Friend WithEvents luSecondaDivisa As DorleMex.XtraEditors.LookUpEdit

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.lblCodice = New System.Windows.Forms.Label
            Me.txtCodice = New DorleMex.XtraEditors.TextEdit
            Me.lblAzienda = New System.Windows.Forms.Label
            Me.luAzienda = New DorleMex.XtraEditors.LookUpEdit
            Me.lblStrutturaBilancioID = New System.Windows.Forms.Label
            Me.luStruttura = New DorleMex.XtraEditors.LookUpEdit
            Me.lblPrimaDivisaID = New System.Windows.Forms.Label
            Me.luPrimaDivisa = New DorleMex.XtraEditors.LookUpEdit
            Me.lblSecondaDivisaID = New System.Windows.Forms.Label
            Me.luSecondaDivisa = New DorleMex.XtraEditors.LookUpEdit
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
            Me.txtCodice.Size = New System.Drawing.Size(80, 21)
            '
            'lblAzienda
            '
            Me.lblAzienda.Location = New System.Drawing.Point(16, 49)
            Me.lblAzienda.Name = "lblAzienda"
            Me.lblAzienda.Size = New System.Drawing.Size(150, 16)
            Me.lblAzienda.Text = "Azienda"
            '
            'luAzienda
            '
            Me.luAzienda.Location = New System.Drawing.Point(174, 46)
            Me.luAzienda.Name = "luAzienda"
            Me.luAzienda.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
            Me.luAzienda.Size = New System.Drawing.Size(260, 21)
            '
            'lblStrutturaBilancioID
            '
            Me.lblStrutturaBilancioID.Location = New System.Drawing.Point(16, 79)
            Me.lblStrutturaBilancioID.Name = "lblStrutturaBilancioID"
            Me.lblStrutturaBilancioID.Size = New System.Drawing.Size(150, 16)
            Me.lblStrutturaBilancioID.Text = "Struttura"
            '
            'luStruttura
            '
            Me.luStruttura.Location = New System.Drawing.Point(174, 76)
            Me.luStruttura.Name = "luStruttura"
            Me.luStruttura.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
            Me.luStruttura.Size = New System.Drawing.Size(260, 21)
            '
            'lblPrimaDivisaID
            '
            Me.lblPrimaDivisaID.Location = New System.Drawing.Point(16, 109)
            Me.lblPrimaDivisaID.Name = "lblPrimaDivisaID"
            Me.lblPrimaDivisaID.Size = New System.Drawing.Size(150, 16)
            Me.lblPrimaDivisaID.Text = "Prima divisa"
            '
            'luPrimaDivisa
            '
            Me.luPrimaDivisa.Location = New System.Drawing.Point(174, 106)
            Me.luPrimaDivisa.Name = "luPrimaDivisa"
            Me.luPrimaDivisa.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
            Me.luPrimaDivisa.Size = New System.Drawing.Size(260, 21)
            '
            'lblSecondaDivisaID
            '
            Me.lblSecondaDivisaID.Location = New System.Drawing.Point(16, 139)
            Me.lblSecondaDivisaID.Name = "lblSecondaDivisaID"
            Me.lblSecondaDivisaID.Size = New System.Drawing.Size(150, 16)
            Me.lblSecondaDivisaID.Text = "Seconda divisa"
            '
            'luSecondaDivisa
            '
            Me.luSecondaDivisa.Location = New System.Drawing.Point(174, 136)
            Me.luSecondaDivisa.Name = "luSecondaDivisa"
            Me.luSecondaDivisa.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
            Me.luSecondaDivisa.Size = New System.Drawing.Size(260, 21)
            '
            'CambioStorico
            '
            Me.DataEntryPanel.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblCodice, Me.txtCodice, Me.lblAzienda, Me.luAzienda, Me.lblStrutturaBilancioID, Me.luStruttura, Me.lblPrimaDivisaID, Me.luPrimaDivisa, Me.lblSecondaDivisaID, Me.luSecondaDivisa})
            Me.ClientSize = New System.Drawing.Size(760, 440)
            Me.Name = "CambioStorico"
            Me.Text = "Cambio Storico"
            Me.ResumeLayout(False)
        End Sub

    End Class
End Namespace
