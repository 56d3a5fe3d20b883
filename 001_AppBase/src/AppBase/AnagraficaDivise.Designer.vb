Namespace AppBase
    Partial Class AnagraficaDivise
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
        Friend WithEvents lblSimbolo As System.Windows.Forms.Label
        Friend WithEvents txtSimbolo As DorleMex.XtraEditors.TextEdit
        Friend WithEvents lblNumeroDecimali As System.Windows.Forms.Label
        Friend WithEvents txtNumeroDecimali As DorleMex.XtraEditors.TextEdit

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.lblCodice = New System.Windows.Forms.Label
            Me.txtCodice = New DorleMex.XtraEditors.TextEdit
            Me.lblDescrizione = New System.Windows.Forms.Label
            Me.txtDescrizione = New DorleMex.XtraEditors.TextEdit
            Me.lblSimbolo = New System.Windows.Forms.Label
            Me.txtSimbolo = New DorleMex.XtraEditors.TextEdit
            Me.lblNumeroDecimali = New System.Windows.Forms.Label
            Me.txtNumeroDecimali = New DorleMex.XtraEditors.TextEdit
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
            'lblSimbolo
            '
            Me.lblSimbolo.Location = New System.Drawing.Point(16, 79)
            Me.lblSimbolo.Name = "lblSimbolo"
            Me.lblSimbolo.Size = New System.Drawing.Size(150, 16)
            Me.lblSimbolo.Text = "Simbolo"
            '
            'txtSimbolo
            '
            Me.txtSimbolo.Location = New System.Drawing.Point(174, 76)
            Me.txtSimbolo.Name = "txtSimbolo"
            Me.txtSimbolo.Size = New System.Drawing.Size(260, 21)
            '
            'lblNumeroDecimali
            '
            Me.lblNumeroDecimali.Location = New System.Drawing.Point(16, 109)
            Me.lblNumeroDecimali.Name = "lblNumeroDecimali"
            Me.lblNumeroDecimali.Size = New System.Drawing.Size(150, 16)
            Me.lblNumeroDecimali.Text = "Numero decimali"
            '
            'txtNumeroDecimali
            '
            Me.txtNumeroDecimali.Location = New System.Drawing.Point(174, 106)
            Me.txtNumeroDecimali.Name = "txtNumeroDecimali"
            Me.txtNumeroDecimali.Size = New System.Drawing.Size(260, 21)
            '
            'AnagraficaDivise
            '
            Me.DataEntryPanel.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblCodice, Me.txtCodice, Me.lblDescrizione, Me.txtDescrizione, Me.lblSimbolo, Me.txtSimbolo, Me.lblNumeroDecimali, Me.txtNumeroDecimali})
            Me.ClientSize = New System.Drawing.Size(600, 440)
            Me.Name = "AnagraficaDivise"
            Me.Text = "Anagrafica Divise"
            Me.ResumeLayout(False)
        End Sub

    End Class
End Namespace
