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

        Friend WithEvents lblCodice As System.Windows.Forms.Label
        Friend WithEvents txtCodice As DorleMex.XtraEditors.TextEdit
        Friend WithEvents lblDescrizione As System.Windows.Forms.Label
        Friend WithEvents txtDescrizione As DorleMex.XtraEditors.TextEdit
        Friend WithEvents lblNomeFile As System.Windows.Forms.Label
        Friend WithEvents txtNomeFile As DorleMex.XtraEditors.TextEdit
        Friend WithEvents lblTipoBilRif As System.Windows.Forms.Label
        Friend WithEvents txtTipoBilRif As DorleMex.XtraEditors.TextEdit

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.lblCodice = New System.Windows.Forms.Label
            Me.txtCodice = New DorleMex.XtraEditors.TextEdit
            Me.lblDescrizione = New System.Windows.Forms.Label
            Me.txtDescrizione = New DorleMex.XtraEditors.TextEdit
            Me.lblNomeFile = New System.Windows.Forms.Label
            Me.txtNomeFile = New DorleMex.XtraEditors.TextEdit
            Me.lblTipoBilRif = New System.Windows.Forms.Label
            Me.txtTipoBilRif = New DorleMex.XtraEditors.TextEdit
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
            'lblNomeFile
            '
            Me.lblNomeFile.Location = New System.Drawing.Point(16, 79)
            Me.lblNomeFile.Name = "lblNomeFile"
            Me.lblNomeFile.Size = New System.Drawing.Size(150, 16)
            Me.lblNomeFile.Text = "File"
            '
            'txtNomeFile
            '
            Me.txtNomeFile.Location = New System.Drawing.Point(174, 76)
            Me.txtNomeFile.Name = "txtNomeFile"
            Me.txtNomeFile.Size = New System.Drawing.Size(260, 21)
            '
            'lblTipoBilRif
            '
            Me.lblTipoBilRif.Location = New System.Drawing.Point(16, 109)
            Me.lblTipoBilRif.Name = "lblTipoBilRif"
            Me.lblTipoBilRif.Size = New System.Drawing.Size(150, 16)
            Me.lblTipoBilRif.Text = "Bilancio di riferimento"
            '
            'txtTipoBilRif
            '
            Me.txtTipoBilRif.Location = New System.Drawing.Point(174, 106)
            Me.txtTipoBilRif.Name = "txtTipoBilRif"
            Me.txtTipoBilRif.Size = New System.Drawing.Size(260, 21)
            '
            'Nota
            '
            Me.DataEntryPanel.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblCodice, Me.txtCodice, Me.lblDescrizione, Me.txtDescrizione, Me.lblNomeFile, Me.txtNomeFile, Me.lblTipoBilRif, Me.txtTipoBilRif})
            Me.ClientSize = New System.Drawing.Size(600, 440)
            Me.Name = "Nota"
            Me.Text = "Nota Integrativa"
            Me.ResumeLayout(False)
        End Sub

    End Class
End Namespace
