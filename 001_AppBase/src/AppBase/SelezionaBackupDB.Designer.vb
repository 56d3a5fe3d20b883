Namespace AppBase
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SelezionaBackupDB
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
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.StatusInfo = New System.Windows.Forms.Label
        Me.Button3 = New System.Windows.Forms.Button
        Me.AppGrid1 = New AppComponents.AppGrid
        Me.Avanti = New System.Windows.Forms.Button
        Me.ProgressBar1 = New DorleMex.XtraEditors.ProgressBar
        Me.Label2 = New System.Windows.Forms.Label
        CType(Me.ProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'StatusInfo
        '
        Me.StatusInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.StatusInfo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.StatusInfo.Location = New System.Drawing.Point(8, 448)
        Me.StatusInfo.Name = "StatusInfo"
        Me.StatusInfo.Size = New System.Drawing.Size(728, 24)
        Me.StatusInfo.TabIndex = 40
        '
        'Button3
        '
        Me.Button3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button3.BackColor = System.Drawing.SystemColors.Control
        Me.Button3.Location = New System.Drawing.Point(490, 512)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(120, 32)
        Me.Button3.TabIndex = 39
        Me.Button3.Text = "Seleziona Tutto"
        Me.Button3.UseVisualStyleBackColor = False
        '
        'AppGrid1
        '
        Me.AppGrid1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.AppGrid1.AutoCellStyle = False
        Me.AppGrid1.AutoCellStyleColumnIndex = 0
        Me.AppGrid1.AutoRowHeight = False
        Me.AppGrid1.DataSource = Nothing
        Me.AppGrid1.Location = New System.Drawing.Point(8, 56)
        Me.AppGrid1.Name = "AppGrid1"
        Me.AppGrid1.ShowSearchBar = False
        Me.AppGrid1.Size = New System.Drawing.Size(728, 384)
        Me.AppGrid1.StyleColumnName = "CodStile"
        Me.AppGrid1.TabIndex = 38
        Me.AppGrid1.UseFilterMenu = True
        Me.AppGrid1.UseNativeGridMenu = False
        Me.AppGrid1.ViewContextMenu = Nothing
        '
        'Avanti
        '
        Me.Avanti.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Avanti.BackColor = System.Drawing.SystemColors.Control
        Me.Avanti.Location = New System.Drawing.Point(616, 512)
        Me.Avanti.Name = "Avanti"
        Me.Avanti.Size = New System.Drawing.Size(120, 32)
        Me.Avanti.TabIndex = 37
        Me.Avanti.Text = "Genera"
        Me.Avanti.UseVisualStyleBackColor = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar1.Location = New System.Drawing.Point(8, 480)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Properties.AutoHeight = False
        Me.ProgressBar1.Size = New System.Drawing.Size(728, 24)
        Me.ProgressBar1.TabIndex = 36
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BackColor = System.Drawing.Color.DodgerBlue
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(972, 40)
        Me.Label2.TabIndex = 35
        Me.Label2.Text = " Generazione Backup"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SelezionaBackupDB
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(744, 558)
        Me.Controls.Add(Me.StatusInfo)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.AppGrid1)
        Me.Controls.Add(Me.Avanti)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.Label2)
        Me.Name = "SelezionaBackupDB"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Backup dati"
        CType(Me.ProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents StatusInfo As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Protected WithEvents AppGrid1 As AppComponents.AppGrid

    Friend WithEvents Avanti As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As DorleMex.XtraEditors.ProgressBar
    Protected WithEvents Label2 As System.Windows.Forms.Label
End Class
End Namespace
