Namespace AppBase
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmVisualizzaProspetto
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblTitolo = New System.Windows.Forms.Label
        Me.webContenuto = New System.Windows.Forms.WebBrowser
        Me.SuspendLayout()
        '
        'lblTitolo
        '
        Me.lblTitolo.BackColor = System.Drawing.Color.DodgerBlue
        Me.lblTitolo.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblTitolo.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitolo.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lblTitolo.Location = New System.Drawing.Point(0, 0)
        Me.lblTitolo.Name = "lblTitolo"
        Me.lblTitolo.Size = New System.Drawing.Size(792, 40)
        Me.lblTitolo.TabIndex = 19
        Me.lblTitolo.Text = " Prospetto XBRL"
        Me.lblTitolo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'webContenuto
        '
        Me.webContenuto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.webContenuto.Location = New System.Drawing.Point(0, 40)
        Me.webContenuto.MinimumSize = New System.Drawing.Size(20, 20)
        Me.webContenuto.Name = "webContenuto"
        Me.webContenuto.Size = New System.Drawing.Size(792, 532)
        Me.webContenuto.TabIndex = 20
        '
        'frmVisualizzaProspetto
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(792, 572)
        Me.Controls.Add(Me.webContenuto)
        Me.Controls.Add(Me.lblTitolo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "frmVisualizzaProspetto"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " Visualizza prospetto"
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents lblTitolo As System.Windows.Forms.Label

    Friend WithEvents webContenuto As System.Windows.Forms.WebBrowser
End Class
End Namespace
