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
        Friend WithEvents lblStrutturaBilancioID As System.Windows.Forms.Label
        Friend WithEvents txtStrutturaBilancioID As DorleMex.XtraEditors.TextEdit
        Friend WithEvents lblPrimaDivisaID As System.Windows.Forms.Label
        Friend WithEvents txtPrimaDivisaID As DorleMex.XtraEditors.TextEdit
        Friend WithEvents lblSecondaDivisaID As System.Windows.Forms.Label
        Friend WithEvents txtSecondaDivisaID As DorleMex.XtraEditors.TextEdit

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.lblCodice = New System.Windows.Forms.Label
            Me.txtCodice = New DorleMex.XtraEditors.TextEdit
            Me.lblStrutturaBilancioID = New System.Windows.Forms.Label
            Me.txtStrutturaBilancioID = New DorleMex.XtraEditors.TextEdit
            Me.lblPrimaDivisaID = New System.Windows.Forms.Label
            Me.txtPrimaDivisaID = New DorleMex.XtraEditors.TextEdit
            Me.lblSecondaDivisaID = New System.Windows.Forms.Label
            Me.txtSecondaDivisaID = New DorleMex.XtraEditors.TextEdit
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
            'lblStrutturaBilancioID
            '
            Me.lblStrutturaBilancioID.Location = New System.Drawing.Point(16, 49)
            Me.lblStrutturaBilancioID.Name = "lblStrutturaBilancioID"
            Me.lblStrutturaBilancioID.Size = New System.Drawing.Size(150, 16)
            Me.lblStrutturaBilancioID.Text = "Struttura"
            '
            'txtStrutturaBilancioID
            '
            Me.txtStrutturaBilancioID.Location = New System.Drawing.Point(174, 46)
            Me.txtStrutturaBilancioID.Name = "txtStrutturaBilancioID"
            Me.txtStrutturaBilancioID.Size = New System.Drawing.Size(260, 21)
            '
            'lblPrimaDivisaID
            '
            Me.lblPrimaDivisaID.Location = New System.Drawing.Point(16, 79)
            Me.lblPrimaDivisaID.Name = "lblPrimaDivisaID"
            Me.lblPrimaDivisaID.Size = New System.Drawing.Size(150, 16)
            Me.lblPrimaDivisaID.Text = "Prima divisa"
            '
            'txtPrimaDivisaID
            '
            Me.txtPrimaDivisaID.Location = New System.Drawing.Point(174, 76)
            Me.txtPrimaDivisaID.Name = "txtPrimaDivisaID"
            Me.txtPrimaDivisaID.Size = New System.Drawing.Size(260, 21)
            '
            'lblSecondaDivisaID
            '
            Me.lblSecondaDivisaID.Location = New System.Drawing.Point(16, 109)
            Me.lblSecondaDivisaID.Name = "lblSecondaDivisaID"
            Me.lblSecondaDivisaID.Size = New System.Drawing.Size(150, 16)
            Me.lblSecondaDivisaID.Text = "Seconda divisa"
            '
            'txtSecondaDivisaID
            '
            Me.txtSecondaDivisaID.Location = New System.Drawing.Point(174, 106)
            Me.txtSecondaDivisaID.Name = "txtSecondaDivisaID"
            Me.txtSecondaDivisaID.Size = New System.Drawing.Size(260, 21)
            '
            'CambioStorico
            '
            Me.DataEntryPanel.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblCodice, Me.txtCodice, Me.lblStrutturaBilancioID, Me.txtStrutturaBilancioID, Me.lblPrimaDivisaID, Me.txtPrimaDivisaID, Me.lblSecondaDivisaID, Me.txtSecondaDivisaID})
            Me.ClientSize = New System.Drawing.Size(600, 440)
            Me.Name = "CambioStorico"
            Me.Text = "Cambio Storico"
            Me.ResumeLayout(False)
        End Sub

    End Class
End Namespace
