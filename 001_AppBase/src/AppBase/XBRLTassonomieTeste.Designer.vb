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

        Friend WithEvents LDescTassonomia As System.Windows.Forms.Label
        Friend WithEvents DescTassonomia As DorleMex.XtraEditors.TextEdit
        Friend WithEvents LVersione As System.Windows.Forms.Label
        Friend WithEvents Versione As DorleMex.XtraEditors.TextEdit
        Friend WithEvents LTipo As System.Windows.Forms.Label
        Friend WithEvents Tipo As DorleMex.XtraEditors.TextEdit
        Friend WithEvents LCodTradDef As System.Windows.Forms.Label
        Friend WithEvents CodTradDef As DorleMex.XtraEditors.LookUpEdit

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.LDescTassonomia = New System.Windows.Forms.Label
            Me.DescTassonomia = New DorleMex.XtraEditors.TextEdit
            Me.LVersione = New System.Windows.Forms.Label
            Me.Versione = New DorleMex.XtraEditors.TextEdit
            Me.LTipo = New System.Windows.Forms.Label
            Me.Tipo = New DorleMex.XtraEditors.TextEdit
            Me.LCodTradDef = New System.Windows.Forms.Label
            Me.CodTradDef = New DorleMex.XtraEditors.LookUpEdit
            Me.SuspendLayout()
            '
            'LDescTassonomia
            '
            Me.LDescTassonomia.Location = New System.Drawing.Point(16, 19)
            Me.LDescTassonomia.Name = "LDescTassonomia"
            Me.LDescTassonomia.Size = New System.Drawing.Size(150, 16)
            Me.LDescTassonomia.Text = "Descrizione"
            '
            'DescTassonomia
            '
            Me.DescTassonomia.Location = New System.Drawing.Point(174, 16)
            Me.DescTassonomia.Name = "DescTassonomia"
            Me.DescTassonomia.Size = New System.Drawing.Size(260, 21)
            '
            'LVersione
            '
            Me.LVersione.Location = New System.Drawing.Point(16, 45)
            Me.LVersione.Name = "LVersione"
            Me.LVersione.Size = New System.Drawing.Size(150, 16)
            Me.LVersione.Text = "Versione"
            '
            'Versione
            '
            Me.Versione.Location = New System.Drawing.Point(174, 42)
            Me.Versione.Name = "Versione"
            Me.Versione.Size = New System.Drawing.Size(260, 21)
            '
            'LTipo
            '
            Me.LTipo.Location = New System.Drawing.Point(16, 71)
            Me.LTipo.Name = "LTipo"
            Me.LTipo.Size = New System.Drawing.Size(150, 16)
            Me.LTipo.Text = "Tipo"
            '
            'Tipo
            '
            Me.Tipo.Location = New System.Drawing.Point(174, 68)
            Me.Tipo.Name = "Tipo"
            Me.Tipo.Size = New System.Drawing.Size(260, 21)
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
            'XBRLTassonomieTeste
            '
            Me.DataEntryPanel.Controls.AddRange(New System.Windows.Forms.Control() {Me.LDescTassonomia, Me.DescTassonomia, Me.LVersione, Me.Versione, Me.LTipo, Me.Tipo, Me.LCodTradDef, Me.CodTradDef})
            Me.ClientSize = New System.Drawing.Size(784, 414)
            Me.Name = "XBRLTassonomieTeste"
            Me.Text = "Tassonomie XBRL"
            Me.ResumeLayout(False)
        End Sub

    End Class
End Namespace
