Namespace AppBase
    Partial Class Trascodifica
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

        Friend WithEvents lblContoDatiBil As System.Windows.Forms.Label
        Friend WithEvents txtContoDatiBil As DorleMex.XtraEditors.TextEdit
        Friend WithEvents lblConto As System.Windows.Forms.Label
        Friend WithEvents txtConto As DorleMex.XtraEditors.TextEdit
        Friend WithEvents lblSottoConto As System.Windows.Forms.Label
        Friend WithEvents txtSottoConto As DorleMex.XtraEditors.TextEdit
        Friend WithEvents lblCapoConto As System.Windows.Forms.Label
        Friend WithEvents txtCapoConto As DorleMex.XtraEditors.TextEdit
        Friend WithEvents lblSegno As System.Windows.Forms.Label
        Friend WithEvents txtSegno As DorleMex.XtraEditors.TextEdit
        Friend WithEvents lblRegola As System.Windows.Forms.Label
        Friend WithEvents txtRegola As DorleMex.XtraEditors.TextEdit

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.lblContoDatiBil = New System.Windows.Forms.Label
            Me.txtContoDatiBil = New DorleMex.XtraEditors.TextEdit
            Me.lblConto = New System.Windows.Forms.Label
            Me.txtConto = New DorleMex.XtraEditors.TextEdit
            Me.lblSottoConto = New System.Windows.Forms.Label
            Me.txtSottoConto = New DorleMex.XtraEditors.TextEdit
            Me.lblCapoConto = New System.Windows.Forms.Label
            Me.txtCapoConto = New DorleMex.XtraEditors.TextEdit
            Me.lblSegno = New System.Windows.Forms.Label
            Me.txtSegno = New DorleMex.XtraEditors.TextEdit
            Me.lblRegola = New System.Windows.Forms.Label
            Me.txtRegola = New DorleMex.XtraEditors.TextEdit
            Me.SuspendLayout()
            '
            'lblContoDatiBil
            '
            Me.lblContoDatiBil.Location = New System.Drawing.Point(16, 19)
            Me.lblContoDatiBil.Name = "lblContoDatiBil"
            Me.lblContoDatiBil.Size = New System.Drawing.Size(150, 16)
            Me.lblContoDatiBil.Text = "Conto dati bilancio"
            '
            'txtContoDatiBil
            '
            Me.txtContoDatiBil.Location = New System.Drawing.Point(174, 16)
            Me.txtContoDatiBil.Name = "txtContoDatiBil"
            Me.txtContoDatiBil.Size = New System.Drawing.Size(260, 21)
            '
            'lblConto
            '
            Me.lblConto.Location = New System.Drawing.Point(16, 49)
            Me.lblConto.Name = "lblConto"
            Me.lblConto.Size = New System.Drawing.Size(150, 16)
            Me.lblConto.Text = "Conto"
            '
            'txtConto
            '
            Me.txtConto.Location = New System.Drawing.Point(174, 46)
            Me.txtConto.Name = "txtConto"
            Me.txtConto.Size = New System.Drawing.Size(260, 21)
            '
            'lblSottoConto
            '
            Me.lblSottoConto.Location = New System.Drawing.Point(16, 79)
            Me.lblSottoConto.Name = "lblSottoConto"
            Me.lblSottoConto.Size = New System.Drawing.Size(150, 16)
            Me.lblSottoConto.Text = "Sottoconto"
            '
            'txtSottoConto
            '
            Me.txtSottoConto.Location = New System.Drawing.Point(174, 76)
            Me.txtSottoConto.Name = "txtSottoConto"
            Me.txtSottoConto.Size = New System.Drawing.Size(260, 21)
            '
            'lblCapoConto
            '
            Me.lblCapoConto.Location = New System.Drawing.Point(16, 109)
            Me.lblCapoConto.Name = "lblCapoConto"
            Me.lblCapoConto.Size = New System.Drawing.Size(150, 16)
            Me.lblCapoConto.Text = "Capoconto (T/F)"
            '
            'txtCapoConto
            '
            Me.txtCapoConto.Location = New System.Drawing.Point(174, 106)
            Me.txtCapoConto.Name = "txtCapoConto"
            Me.txtCapoConto.Size = New System.Drawing.Size(260, 21)
            '
            'lblSegno
            '
            Me.lblSegno.Location = New System.Drawing.Point(16, 139)
            Me.lblSegno.Name = "lblSegno"
            Me.lblSegno.Size = New System.Drawing.Size(150, 16)
            Me.lblSegno.Text = "Segno"
            '
            'txtSegno
            '
            Me.txtSegno.Location = New System.Drawing.Point(174, 136)
            Me.txtSegno.Name = "txtSegno"
            Me.txtSegno.Size = New System.Drawing.Size(260, 21)
            '
            'lblRegola
            '
            Me.lblRegola.Location = New System.Drawing.Point(16, 169)
            Me.lblRegola.Name = "lblRegola"
            Me.lblRegola.Size = New System.Drawing.Size(150, 16)
            Me.lblRegola.Text = "Regola"
            '
            'txtRegola
            '
            Me.txtRegola.Location = New System.Drawing.Point(174, 166)
            Me.txtRegola.Name = "txtRegola"
            Me.txtRegola.Size = New System.Drawing.Size(260, 21)
            '
            'Trascodifica
            '
            Me.DataEntryPanel.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblContoDatiBil, Me.txtContoDatiBil, Me.lblConto, Me.txtConto, Me.lblSottoConto, Me.txtSottoConto, Me.lblCapoConto, Me.txtCapoConto, Me.lblSegno, Me.txtSegno, Me.lblRegola, Me.txtRegola})
            Me.ClientSize = New System.Drawing.Size(600, 440)
            Me.Name = "Trascodifica"
            Me.Text = "Trascodifica"
            Me.ResumeLayout(False)
        End Sub

    End Class
End Namespace
