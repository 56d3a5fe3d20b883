Namespace AppBase
    Partial Class XBRLTassonomieTeste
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
        Friend WithEvents lblDescTassonomia As System.Windows.Forms.Label
        Friend WithEvents txtDescTassonomia As DorleMex.XtraEditors.TextEdit
        Friend WithEvents lblVersione As System.Windows.Forms.Label
        Friend WithEvents txtVersione As DorleMex.XtraEditors.TextEdit
        Friend WithEvents lblTipo As System.Windows.Forms.Label
        Friend WithEvents txtTipo As DorleMex.XtraEditors.TextEdit
        Friend WithEvents lblTipoDati As System.Windows.Forms.Label
        Friend WithEvents txtTipoDati As DorleMex.XtraEditors.TextEdit
        Friend WithEvents lblTassonomia As System.Windows.Forms.Label
        Friend WithEvents txtTassonomia As DorleMex.XtraEditors.TextEdit
        Friend WithEvents lblNameSpace As System.Windows.Forms.Label
        Friend WithEvents txtNameSpace As DorleMex.XtraEditors.TextEdit
        Friend WithEvents lblDataRilascio As System.Windows.Forms.Label
        Friend WithEvents txtDataRilascio As DorleMex.XtraEditors.DateEdit
        Friend WithEvents lblNomeFileSchema As System.Windows.Forms.Label
        Friend WithEvents txtNomeFileSchema As DorleMex.XtraEditors.TextEdit

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.lblCodice = New System.Windows.Forms.Label
            Me.txtCodice = New DorleMex.XtraEditors.TextEdit
            Me.lblDescTassonomia = New System.Windows.Forms.Label
            Me.txtDescTassonomia = New DorleMex.XtraEditors.TextEdit
            Me.lblVersione = New System.Windows.Forms.Label
            Me.txtVersione = New DorleMex.XtraEditors.TextEdit
            Me.lblTipo = New System.Windows.Forms.Label
            Me.txtTipo = New DorleMex.XtraEditors.TextEdit
            Me.lblTipoDati = New System.Windows.Forms.Label
            Me.txtTipoDati = New DorleMex.XtraEditors.TextEdit
            Me.lblTassonomia = New System.Windows.Forms.Label
            Me.txtTassonomia = New DorleMex.XtraEditors.TextEdit
            Me.lblNameSpace = New System.Windows.Forms.Label
            Me.txtNameSpace = New DorleMex.XtraEditors.TextEdit
            Me.lblDataRilascio = New System.Windows.Forms.Label
            Me.txtDataRilascio = New DorleMex.XtraEditors.DateEdit
            Me.lblNomeFileSchema = New System.Windows.Forms.Label
            Me.txtNomeFileSchema = New DorleMex.XtraEditors.TextEdit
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
            'lblDescTassonomia
            '
            Me.lblDescTassonomia.Location = New System.Drawing.Point(16, 49)
            Me.lblDescTassonomia.Name = "lblDescTassonomia"
            Me.lblDescTassonomia.Size = New System.Drawing.Size(150, 16)
            Me.lblDescTassonomia.Text = "Descrizione"
            '
            'txtDescTassonomia
            '
            Me.txtDescTassonomia.Location = New System.Drawing.Point(174, 46)
            Me.txtDescTassonomia.Name = "txtDescTassonomia"
            Me.txtDescTassonomia.Size = New System.Drawing.Size(260, 21)
            '
            'lblVersione
            '
            Me.lblVersione.Location = New System.Drawing.Point(16, 79)
            Me.lblVersione.Name = "lblVersione"
            Me.lblVersione.Size = New System.Drawing.Size(150, 16)
            Me.lblVersione.Text = "Versione"
            '
            'txtVersione
            '
            Me.txtVersione.Location = New System.Drawing.Point(174, 76)
            Me.txtVersione.Name = "txtVersione"
            Me.txtVersione.Size = New System.Drawing.Size(260, 21)
            '
            'lblTipo
            '
            Me.lblTipo.Location = New System.Drawing.Point(16, 109)
            Me.lblTipo.Name = "lblTipo"
            Me.lblTipo.Size = New System.Drawing.Size(150, 16)
            Me.lblTipo.Text = "Tipo"
            '
            'txtTipo
            '
            Me.txtTipo.Location = New System.Drawing.Point(174, 106)
            Me.txtTipo.Name = "txtTipo"
            Me.txtTipo.Size = New System.Drawing.Size(260, 21)
            '
            'lblTipoDati
            '
            Me.lblTipoDati.Location = New System.Drawing.Point(16, 139)
            Me.lblTipoDati.Name = "lblTipoDati"
            Me.lblTipoDati.Size = New System.Drawing.Size(150, 16)
            Me.lblTipoDati.Text = "Tipo dati"
            '
            'txtTipoDati
            '
            Me.txtTipoDati.Location = New System.Drawing.Point(174, 136)
            Me.txtTipoDati.Name = "txtTipoDati"
            Me.txtTipoDati.Size = New System.Drawing.Size(260, 21)
            '
            'lblTassonomia
            '
            Me.lblTassonomia.Location = New System.Drawing.Point(16, 169)
            Me.lblTassonomia.Name = "lblTassonomia"
            Me.lblTassonomia.Size = New System.Drawing.Size(150, 16)
            Me.lblTassonomia.Text = "Tassonomia"
            '
            'txtTassonomia
            '
            Me.txtTassonomia.Location = New System.Drawing.Point(174, 166)
            Me.txtTassonomia.Name = "txtTassonomia"
            Me.txtTassonomia.Size = New System.Drawing.Size(260, 21)
            '
            'lblNameSpace
            '
            Me.lblNameSpace.Location = New System.Drawing.Point(16, 199)
            Me.lblNameSpace.Name = "lblNameSpace"
            Me.lblNameSpace.Size = New System.Drawing.Size(150, 16)
            Me.lblNameSpace.Text = "Namespace"
            '
            'txtNameSpace
            '
            Me.txtNameSpace.Location = New System.Drawing.Point(174, 196)
            Me.txtNameSpace.Name = "txtNameSpace"
            Me.txtNameSpace.Size = New System.Drawing.Size(260, 21)
            '
            'lblDataRilascio
            '
            Me.lblDataRilascio.Location = New System.Drawing.Point(16, 229)
            Me.lblDataRilascio.Name = "lblDataRilascio"
            Me.lblDataRilascio.Size = New System.Drawing.Size(150, 16)
            Me.lblDataRilascio.Text = "Data rilascio"
            '
            'txtDataRilascio
            '
            Me.txtDataRilascio.Location = New System.Drawing.Point(174, 226)
            Me.txtDataRilascio.Name = "txtDataRilascio"
            Me.txtDataRilascio.Size = New System.Drawing.Size(260, 21)
            '
            'lblNomeFileSchema
            '
            Me.lblNomeFileSchema.Location = New System.Drawing.Point(16, 259)
            Me.lblNomeFileSchema.Name = "lblNomeFileSchema"
            Me.lblNomeFileSchema.Size = New System.Drawing.Size(150, 16)
            Me.lblNomeFileSchema.Text = "File schema"
            '
            'txtNomeFileSchema
            '
            Me.txtNomeFileSchema.Location = New System.Drawing.Point(174, 256)
            Me.txtNomeFileSchema.Name = "txtNomeFileSchema"
            Me.txtNomeFileSchema.Size = New System.Drawing.Size(260, 21)
            '
            'XBRLTassonomieTeste
            '
            Me.DataEntryPanel.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblCodice, Me.txtCodice, Me.lblDescTassonomia, Me.txtDescTassonomia, Me.lblVersione, Me.txtVersione, Me.lblTipo, Me.txtTipo, Me.lblTipoDati, Me.txtTipoDati, Me.lblTassonomia, Me.txtTassonomia, Me.lblNameSpace, Me.txtNameSpace, Me.lblDataRilascio, Me.txtDataRilascio, Me.lblNomeFileSchema, Me.txtNomeFileSchema})
            Me.ClientSize = New System.Drawing.Size(600, 440)
            Me.Name = "XBRLTassonomieTeste"
            Me.Text = "Tassonomie XBRL"
            Me.ResumeLayout(False)
        End Sub

    End Class
End Namespace
