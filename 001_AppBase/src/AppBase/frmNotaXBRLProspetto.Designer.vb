Namespace AppBase
    Partial Class frmNotaXBRLProspetto
        Inherits System.Windows.Forms.Form

        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        Private components As System.ComponentModel.IContainer

        Friend WithEvents AppGrid1 As AppComponents.AppGrid
        Friend WithEvents Panel1 As System.Windows.Forms.Panel
        Friend WithEvents webProspetto As System.Windows.Forms.WebBrowser
        Friend WithEvents btnSalva As System.Windows.Forms.Button
        Friend WithEvents btnColonna As System.Windows.Forms.Button
        Friend WithEvents btnHTML As System.Windows.Forms.Button
        Friend WithEvents btnChiudi As System.Windows.Forms.Button

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.AppGrid1 = New AppComponents.AppGrid
            Me.Panel1 = New System.Windows.Forms.Panel
            Me.webProspetto = New System.Windows.Forms.WebBrowser
            Me.btnSalva = New System.Windows.Forms.Button
            Me.btnColonna = New System.Windows.Forms.Button
            Me.btnHTML = New System.Windows.Forms.Button
            Me.btnChiudi = New System.Windows.Forms.Button
            Me.Panel1.SuspendLayout()
            Me.SuspendLayout()
            '
            'AppGrid1
            '
            Me.AppGrid1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.AppGrid1.Location = New System.Drawing.Point(8, 8)
            Me.AppGrid1.Name = "AppGrid1"
            Me.AppGrid1.Size = New System.Drawing.Size(744, 300)
            '
            'Panel1
            '
            Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.Panel1.Controls.Add(Me.webProspetto)
            Me.Panel1.Location = New System.Drawing.Point(8, 316)
            Me.Panel1.Name = "Panel1"
            Me.Panel1.Size = New System.Drawing.Size(744, 160)
            Me.Panel1.Visible = False
            '
            'webProspetto
            '
            Me.webProspetto.Dock = System.Windows.Forms.DockStyle.Fill
            Me.webProspetto.Name = "webProspetto"
            '
            'btnSalva
            '
            Me.btnSalva.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.btnSalva.Location = New System.Drawing.Point(370, 486)
            Me.btnSalva.Name = "btnSalva"
            Me.btnSalva.Size = New System.Drawing.Size(90, 24)
            Me.btnSalva.Text = "Salva"
            '
            'btnColonna
            '
            Me.btnColonna.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.btnColonna.Location = New System.Drawing.Point(466, 486)
            Me.btnColonna.Name = "btnColonna"
            Me.btnColonna.Size = New System.Drawing.Size(110, 24)
            Me.btnColonna.Text = "Aggiungi colonna"
            '
            'btnHTML
            '
            Me.btnHTML.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.btnHTML.Location = New System.Drawing.Point(582, 486)
            Me.btnHTML.Name = "btnHTML"
            Me.btnHTML.Size = New System.Drawing.Size(80, 24)
            Me.btnHTML.Text = "HTML"
            '
            'btnChiudi
            '
            Me.btnChiudi.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.btnChiudi.Location = New System.Drawing.Point(668, 486)
            Me.btnChiudi.Name = "btnChiudi"
            Me.btnChiudi.Size = New System.Drawing.Size(84, 24)
            Me.btnChiudi.Text = "Chiudi"
            '
            'frmNotaXBRLProspetto
            '
            Me.Controls.Add(Me.AppGrid1)
            Me.Controls.Add(Me.Panel1)
            Me.Controls.Add(Me.btnSalva)
            Me.Controls.Add(Me.btnColonna)
            Me.Controls.Add(Me.btnHTML)
            Me.Controls.Add(Me.btnChiudi)
            Me.ClientSize = New System.Drawing.Size(760, 518)
            Me.Name = "frmNotaXBRLProspetto"
            Me.Text = "Prospetto XBRL"
            Me.Panel1.ResumeLayout(False)
            Me.ResumeLayout(False)
        End Sub

    End Class
End Namespace
