Namespace AppBase
    Partial Class Cambi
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

        Friend WithEvents lblPeriodoID As System.Windows.Forms.Label
        Friend WithEvents txtPeriodoID As DorleMex.XtraEditors.LookUpEdit
        Friend WithEvents lblDivisaID1 As System.Windows.Forms.Label
        Friend WithEvents txtDivisaID1 As DorleMex.XtraEditors.LookUpEdit
        Friend WithEvents lblDivisaID2 As System.Windows.Forms.Label
        Friend WithEvents txtDivisaID2 As DorleMex.XtraEditors.LookUpEdit
        Friend WithEvents lblOperatore As System.Windows.Forms.Label
        Friend WithEvents txtOperatore As DorleMex.XtraEditors.LookUpEdit
        Friend WithEvents lblCambioAP As System.Windows.Forms.Label
        Friend WithEvents txtCambioAP As DorleMex.XtraEditors.TextEdit
        Friend WithEvents lblCambioN As System.Windows.Forms.Label
        Friend WithEvents txtCambioN As DorleMex.XtraEditors.TextEdit
        Friend WithEvents lblCambioE As System.Windows.Forms.Label
        Friend WithEvents txtCambioE As DorleMex.XtraEditors.TextEdit
        Friend WithEvents lblCambioO As System.Windows.Forms.Label
        Friend WithEvents txtCambioO As DorleMex.XtraEditors.TextEdit

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.lblPeriodoID = New System.Windows.Forms.Label
            Me.txtPeriodoID = New DorleMex.XtraEditors.LookUpEdit
            Me.lblDivisaID1 = New System.Windows.Forms.Label
            Me.txtDivisaID1 = New DorleMex.XtraEditors.LookUpEdit
            Me.lblDivisaID2 = New System.Windows.Forms.Label
            Me.txtDivisaID2 = New DorleMex.XtraEditors.LookUpEdit
            Me.lblOperatore = New System.Windows.Forms.Label
            Me.txtOperatore = New DorleMex.XtraEditors.LookUpEdit
            Me.lblCambioAP = New System.Windows.Forms.Label
            Me.txtCambioAP = New DorleMex.XtraEditors.TextEdit
            Me.lblCambioN = New System.Windows.Forms.Label
            Me.txtCambioN = New DorleMex.XtraEditors.TextEdit
            Me.lblCambioE = New System.Windows.Forms.Label
            Me.txtCambioE = New DorleMex.XtraEditors.TextEdit
            Me.lblCambioO = New System.Windows.Forms.Label
            Me.txtCambioO = New DorleMex.XtraEditors.TextEdit
            Me.SuspendLayout()
            '
            'lblPeriodoID
            '
            Me.lblPeriodoID.Location = New System.Drawing.Point(16, 19)
            Me.lblPeriodoID.Name = "lblPeriodoID"
            Me.lblPeriodoID.Size = New System.Drawing.Size(150, 16)
            Me.lblPeriodoID.Text = "Periodo"
            '
            'txtPeriodoID
            '
            Me.txtPeriodoID.Location = New System.Drawing.Point(174, 16)
            Me.txtPeriodoID.Name = "txtPeriodoID"
            Me.txtPeriodoID.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
            Me.txtPeriodoID.Size = New System.Drawing.Size(260, 21)
            '
            'lblDivisaID1
            '
            Me.lblDivisaID1.Location = New System.Drawing.Point(16, 49)
            Me.lblDivisaID1.Name = "lblDivisaID1"
            Me.lblDivisaID1.Size = New System.Drawing.Size(150, 16)
            Me.lblDivisaID1.Text = "Divisa"
            '
            'txtDivisaID1
            '
            Me.txtDivisaID1.Location = New System.Drawing.Point(174, 46)
            Me.txtDivisaID1.Name = "txtDivisaID1"
            Me.txtDivisaID1.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
            Me.txtDivisaID1.Size = New System.Drawing.Size(260, 21)
            '
            'lblDivisaID2
            '
            Me.lblDivisaID2.Location = New System.Drawing.Point(16, 79)
            Me.lblDivisaID2.Name = "lblDivisaID2"
            Me.lblDivisaID2.Size = New System.Drawing.Size(150, 16)
            Me.lblDivisaID2.Text = "Divisa di conto"
            '
            'txtDivisaID2
            '
            Me.txtDivisaID2.Location = New System.Drawing.Point(174, 76)
            Me.txtDivisaID2.Name = "txtDivisaID2"
            Me.txtDivisaID2.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
            Me.txtDivisaID2.Size = New System.Drawing.Size(260, 21)
            '
            'lblOperatore
            '
            Me.lblOperatore.Location = New System.Drawing.Point(16, 109)
            Me.lblOperatore.Name = "lblOperatore"
            Me.lblOperatore.Size = New System.Drawing.Size(150, 16)
            Me.lblOperatore.Text = "Operatore (* o /)"
            '
            'txtOperatore
            '
            Me.txtOperatore.Location = New System.Drawing.Point(174, 106)
            Me.txtOperatore.Name = "txtOperatore"
            Me.txtOperatore.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
            Me.txtOperatore.Size = New System.Drawing.Size(260, 21)
            '
            'lblCambioAP
            '
            Me.lblCambioAP.Location = New System.Drawing.Point(16, 139)
            Me.lblCambioAP.Name = "lblCambioAP"
            Me.lblCambioAP.Size = New System.Drawing.Size(150, 16)
            Me.lblCambioAP.Text = "Cambio anno precedente"
            '
            'txtCambioAP
            '
            Me.txtCambioAP.Location = New System.Drawing.Point(174, 136)
            Me.txtCambioAP.Name = "txtCambioAP"
            Me.txtCambioAP.Size = New System.Drawing.Size(260, 21)
            '
            'lblCambioN
            '
            Me.lblCambioN.Location = New System.Drawing.Point(16, 169)
            Me.lblCambioN.Name = "lblCambioN"
            Me.lblCambioN.Size = New System.Drawing.Size(150, 16)
            Me.lblCambioN.Text = "Cambio medio"
            '
            'txtCambioN
            '
            Me.txtCambioN.Location = New System.Drawing.Point(174, 166)
            Me.txtCambioN.Name = "txtCambioN"
            Me.txtCambioN.Size = New System.Drawing.Size(260, 21)
            '
            'lblCambioE
            '
            Me.lblCambioE.Location = New System.Drawing.Point(16, 199)
            Me.lblCambioE.Name = "lblCambioE"
            Me.lblCambioE.Size = New System.Drawing.Size(150, 16)
            Me.lblCambioE.Text = "Cambio fine esercizio"
            '
            'txtCambioE
            '
            Me.txtCambioE.Location = New System.Drawing.Point(174, 196)
            Me.txtCambioE.Name = "txtCambioE"
            Me.txtCambioE.Size = New System.Drawing.Size(260, 21)
            '
            'lblCambioO
            '
            Me.lblCambioO.Location = New System.Drawing.Point(16, 229)
            Me.lblCambioO.Name = "lblCambioO"
            Me.lblCambioO.Size = New System.Drawing.Size(150, 16)
            Me.lblCambioO.Text = "Cambio storico"
            '
            'txtCambioO
            '
            Me.txtCambioO.Location = New System.Drawing.Point(174, 226)
            Me.txtCambioO.Name = "txtCambioO"
            Me.txtCambioO.Size = New System.Drawing.Size(260, 21)
            '
            'Cambi
            '
            Me.DataEntryPanel.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblPeriodoID, Me.txtPeriodoID, Me.lblDivisaID1, Me.txtDivisaID1, Me.lblDivisaID2, Me.txtDivisaID2, Me.lblOperatore, Me.txtOperatore, Me.lblCambioAP, Me.txtCambioAP, Me.lblCambioN, Me.txtCambioN, Me.lblCambioE, Me.txtCambioE, Me.lblCambioO, Me.txtCambioO})
            Me.ClientSize = New System.Drawing.Size(600, 440)
            Me.Name = "Cambi"
            Me.Text = "Cambi"
            Me.ResumeLayout(False)
        End Sub

    End Class
End Namespace
