Namespace AppBase
    Partial Class TabelleRigheCol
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
        Friend WithEvents lblPosizione As System.Windows.Forms.Label
        Friend WithEvents txtPosizione As DorleMex.XtraEditors.TextEdit
        Friend WithEvents lblCodStile As System.Windows.Forms.Label
        Friend WithEvents lueCodStile As DorleMex.XtraEditors.LookUpEdit
        Friend WithEvents lblDimensione As System.Windows.Forms.Label
        Friend WithEvents txtDimensione As DorleMex.XtraEditors.TextEdit
        Friend WithEvents lblNumeroDecimali As System.Windows.Forms.Label
        Friend WithEvents txtNumeroDecimali As DorleMex.XtraEditors.TextEdit
        Friend WithEvents lblTipoVisibilita As System.Windows.Forms.Label
        Friend WithEvents lueTipoVisibilita As DorleMex.XtraEditors.LookUpEdit
        Friend WithEvents lblTipoContenuto As System.Windows.Forms.Label
        Friend WithEvents lueTipoContenuto As DorleMex.XtraEditors.LookUpEdit
        Friend WithEvents lblAllineamento As System.Windows.Forms.Label
        Friend WithEvents lueAllineamento As DorleMex.XtraEditors.LookUpEdit
        Friend WithEvents lblBordo As System.Windows.Forms.Label
        Friend WithEvents txtBordo As DorleMex.XtraEditors.TextEdit
        Friend WithEvents lblAppCambioRidDec As System.Windows.Forms.Label
        Friend WithEvents chkAppCambioRidDec As DorleMex.XtraEditors.CheckEdit

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.lblPosizione = New System.Windows.Forms.Label
            Me.txtPosizione = New DorleMex.XtraEditors.TextEdit
            Me.lblCodStile = New System.Windows.Forms.Label
            Me.lueCodStile = New DorleMex.XtraEditors.LookUpEdit
            Me.lblDimensione = New System.Windows.Forms.Label
            Me.txtDimensione = New DorleMex.XtraEditors.TextEdit
            Me.lblNumeroDecimali = New System.Windows.Forms.Label
            Me.txtNumeroDecimali = New DorleMex.XtraEditors.TextEdit
            Me.lblTipoVisibilita = New System.Windows.Forms.Label
            Me.lueTipoVisibilita = New DorleMex.XtraEditors.LookUpEdit
            Me.lblTipoContenuto = New System.Windows.Forms.Label
            Me.lueTipoContenuto = New DorleMex.XtraEditors.LookUpEdit
            Me.lblAllineamento = New System.Windows.Forms.Label
            Me.lueAllineamento = New DorleMex.XtraEditors.LookUpEdit
            Me.lblBordo = New System.Windows.Forms.Label
            Me.txtBordo = New DorleMex.XtraEditors.TextEdit
            Me.lblAppCambioRidDec = New System.Windows.Forms.Label
            Me.chkAppCambioRidDec = New DorleMex.XtraEditors.CheckEdit
            Me.SuspendLayout()
            '
            'lblPosizione
            '
            Me.lblPosizione.Location = New System.Drawing.Point(16, 19)
            Me.lblPosizione.Name = "lblPosizione"
            Me.lblPosizione.Size = New System.Drawing.Size(150, 16)
            Me.lblPosizione.Text = "Posizione"
            '
            'txtPosizione
            '
            Me.txtPosizione.Location = New System.Drawing.Point(174, 16)
            Me.txtPosizione.Name = "txtPosizione"
            Me.txtPosizione.Size = New System.Drawing.Size(260, 21)
            '
            'lblCodStile
            '
            Me.lblCodStile.Location = New System.Drawing.Point(16, 49)
            Me.lblCodStile.Name = "lblCodStile"
            Me.lblCodStile.Size = New System.Drawing.Size(150, 16)
            Me.lblCodStile.Text = "Stile"
            '
            'lueCodStile
            '
            Me.lueCodStile.Location = New System.Drawing.Point(174, 46)
            Me.lueCodStile.Name = "lueCodStile"
            Me.lueCodStile.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
            Me.lueCodStile.Size = New System.Drawing.Size(260, 21)
            '
            'lblDimensione
            '
            Me.lblDimensione.Location = New System.Drawing.Point(16, 79)
            Me.lblDimensione.Name = "lblDimensione"
            Me.lblDimensione.Size = New System.Drawing.Size(150, 16)
            Me.lblDimensione.Text = "Dimensione"
            '
            'txtDimensione
            '
            Me.txtDimensione.Location = New System.Drawing.Point(174, 76)
            Me.txtDimensione.Name = "txtDimensione"
            Me.txtDimensione.Size = New System.Drawing.Size(260, 21)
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
            'lblTipoVisibilita
            '
            Me.lblTipoVisibilita.Location = New System.Drawing.Point(16, 139)
            Me.lblTipoVisibilita.Name = "lblTipoVisibilita"
            Me.lblTipoVisibilita.Size = New System.Drawing.Size(150, 16)
            Me.lblTipoVisibilita.Text = "Visibilità"
            '
            'lueTipoVisibilita
            '
            Me.lueTipoVisibilita.Location = New System.Drawing.Point(174, 136)
            Me.lueTipoVisibilita.Name = "lueTipoVisibilita"
            Me.lueTipoVisibilita.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
            Me.lueTipoVisibilita.Size = New System.Drawing.Size(260, 21)
            '
            'lblTipoContenuto
            '
            Me.lblTipoContenuto.Location = New System.Drawing.Point(16, 169)
            Me.lblTipoContenuto.Name = "lblTipoContenuto"
            Me.lblTipoContenuto.Size = New System.Drawing.Size(150, 16)
            Me.lblTipoContenuto.Text = "Tipo contenuto"
            '
            'lueTipoContenuto
            '
            Me.lueTipoContenuto.Location = New System.Drawing.Point(174, 166)
            Me.lueTipoContenuto.Name = "lueTipoContenuto"
            Me.lueTipoContenuto.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
            Me.lueTipoContenuto.Size = New System.Drawing.Size(260, 21)
            '
            'lblAllineamento
            '
            Me.lblAllineamento.Location = New System.Drawing.Point(16, 199)
            Me.lblAllineamento.Name = "lblAllineamento"
            Me.lblAllineamento.Size = New System.Drawing.Size(150, 16)
            Me.lblAllineamento.Text = "Allineamento"
            '
            'lueAllineamento
            '
            Me.lueAllineamento.Location = New System.Drawing.Point(174, 196)
            Me.lueAllineamento.Name = "lueAllineamento"
            Me.lueAllineamento.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
            Me.lueAllineamento.Size = New System.Drawing.Size(260, 21)
            '
            'lblBordo
            '
            Me.lblBordo.Location = New System.Drawing.Point(16, 229)
            Me.lblBordo.Name = "lblBordo"
            Me.lblBordo.Size = New System.Drawing.Size(150, 16)
            Me.lblBordo.Text = "Bordo"
            '
            'txtBordo
            '
            Me.txtBordo.Location = New System.Drawing.Point(174, 226)
            Me.txtBordo.Name = "txtBordo"
            Me.txtBordo.Size = New System.Drawing.Size(260, 21)
            '
            'lblAppCambioRidDec
            '
            Me.lblAppCambioRidDec.Location = New System.Drawing.Point(16, 259)
            Me.lblAppCambioRidDec.Name = "lblAppCambioRidDec"
            Me.lblAppCambioRidDec.Size = New System.Drawing.Size(150, 16)
            Me.lblAppCambioRidDec.Text = "Cambio e riduzione decimali"
            '
            'chkAppCambioRidDec
            '
            Me.chkAppCambioRidDec.Location = New System.Drawing.Point(174, 256)
            Me.chkAppCambioRidDec.Name = "chkAppCambioRidDec"
            Me.chkAppCambioRidDec.Properties.Caption = ""
            Me.chkAppCambioRidDec.Properties.ValueChecked = "T"
            Me.chkAppCambioRidDec.Properties.ValueUnchecked = "F"
            Me.chkAppCambioRidDec.Size = New System.Drawing.Size(260, 21)
            '
            'TabelleRigheCol
            '
            Me.DataEntryPanel.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblPosizione, Me.txtPosizione, Me.lblCodStile, Me.lueCodStile, Me.lblDimensione, Me.txtDimensione, Me.lblNumeroDecimali, Me.txtNumeroDecimali, Me.lblTipoVisibilita, Me.lueTipoVisibilita, Me.lblTipoContenuto, Me.lueTipoContenuto, Me.lblAllineamento, Me.lueAllineamento, Me.lblBordo, Me.txtBordo, Me.lblAppCambioRidDec, Me.chkAppCambioRidDec})
            Me.ClientSize = New System.Drawing.Size(640, 440)
            Me.Name = "TabelleRigheCol"
            Me.Text = "Proprietà righe/colonne"
            Me.ResumeLayout(False)
        End Sub

    End Class
End Namespace
