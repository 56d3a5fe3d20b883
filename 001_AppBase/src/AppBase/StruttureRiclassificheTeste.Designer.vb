Namespace AppBase
    Partial Class StruttureRiclassificheTeste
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
        Friend WithEvents lblStrutturaSrc As System.Windows.Forms.Label
        Friend WithEvents txtStrutturaSrc As DorleMex.XtraEditors.TextEdit
        Friend WithEvents lblStrutturaDest As System.Windows.Forms.Label
        Friend WithEvents txtStrutturaDest As DorleMex.XtraEditors.TextEdit
        Friend WithEvents lblUsaSecondaDivisa As System.Windows.Forms.Label
        Friend WithEvents txtUsaSecondaDivisa As DorleMex.XtraEditors.TextEdit

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.lblCodice = New System.Windows.Forms.Label
            Me.txtCodice = New DorleMex.XtraEditors.TextEdit
            Me.lblDescrizione = New System.Windows.Forms.Label
            Me.txtDescrizione = New DorleMex.XtraEditors.TextEdit
            Me.lblStrutturaSrc = New System.Windows.Forms.Label
            Me.txtStrutturaSrc = New DorleMex.XtraEditors.TextEdit
            Me.lblStrutturaDest = New System.Windows.Forms.Label
            Me.txtStrutturaDest = New DorleMex.XtraEditors.TextEdit
            Me.lblUsaSecondaDivisa = New System.Windows.Forms.Label
            Me.txtUsaSecondaDivisa = New DorleMex.XtraEditors.TextEdit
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
            'lblStrutturaSrc
            '
            Me.lblStrutturaSrc.Location = New System.Drawing.Point(16, 79)
            Me.lblStrutturaSrc.Name = "lblStrutturaSrc"
            Me.lblStrutturaSrc.Size = New System.Drawing.Size(150, 16)
            Me.lblStrutturaSrc.Text = "Struttura origine"
            '
            'txtStrutturaSrc
            '
            Me.txtStrutturaSrc.Location = New System.Drawing.Point(174, 76)
            Me.txtStrutturaSrc.Name = "txtStrutturaSrc"
            Me.txtStrutturaSrc.Size = New System.Drawing.Size(260, 21)
            '
            'lblStrutturaDest
            '
            Me.lblStrutturaDest.Location = New System.Drawing.Point(16, 109)
            Me.lblStrutturaDest.Name = "lblStrutturaDest"
            Me.lblStrutturaDest.Size = New System.Drawing.Size(150, 16)
            Me.lblStrutturaDest.Text = "Struttura destinazione"
            '
            'txtStrutturaDest
            '
            Me.txtStrutturaDest.Location = New System.Drawing.Point(174, 106)
            Me.txtStrutturaDest.Name = "txtStrutturaDest"
            Me.txtStrutturaDest.Size = New System.Drawing.Size(260, 21)
            '
            'lblUsaSecondaDivisa
            '
            Me.lblUsaSecondaDivisa.Location = New System.Drawing.Point(16, 139)
            Me.lblUsaSecondaDivisa.Name = "lblUsaSecondaDivisa"
            Me.lblUsaSecondaDivisa.Size = New System.Drawing.Size(150, 16)
            Me.lblUsaSecondaDivisa.Text = "Usa seconda divisa (T/F)"
            '
            'txtUsaSecondaDivisa
            '
            Me.txtUsaSecondaDivisa.Location = New System.Drawing.Point(174, 136)
            Me.txtUsaSecondaDivisa.Name = "txtUsaSecondaDivisa"
            Me.txtUsaSecondaDivisa.Size = New System.Drawing.Size(260, 21)
            '
            'StruttureRiclassificheTeste
            '
            Me.DataEntryPanel.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblCodice, Me.txtCodice, Me.lblDescrizione, Me.txtDescrizione, Me.lblStrutturaSrc, Me.txtStrutturaSrc, Me.lblStrutturaDest, Me.txtStrutturaDest, Me.lblUsaSecondaDivisa, Me.txtUsaSecondaDivisa})
            Me.ClientSize = New System.Drawing.Size(600, 440)
            Me.Name = "StruttureRiclassificheTeste"
            Me.Text = "Riclassifiche"
            Me.ResumeLayout(False)
        End Sub

    End Class
End Namespace
