Namespace AppBase
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StampaWord
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ProgressBar1 As DorleMex.XtraEditors.ProgressBar
    Friend WithEvents Avanti As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents StatusInfo As System.Windows.Forms.Label
    Protected WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CEOrientamento As DorleMex.XtraEditors.CheckEdit
    Protected WithEvents AppGrid1 As AppComponents.AppGrid
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label2 = New System.Windows.Forms.Label
        Me.ProgressBar1 = New DorleMex.XtraEditors.ProgressBar
        Me.Avanti = New System.Windows.Forms.Button
        Me.AppGrid1 = New AppComponents.AppGrid
        Me.Button3 = New System.Windows.Forms.Button
        Me.StatusInfo = New System.Windows.Forms.Label
        Me.CEOrientamento = New DorleMex.XtraEditors.CheckEdit
        CType(Me.ProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CEOrientamento, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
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
        Me.Label2.TabIndex = 18
        Me.Label2.Text = " Generazione Documenti"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar1.Location = New System.Drawing.Point(8, 480)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Properties.AutoHeight = False
        Me.ProgressBar1.Size = New System.Drawing.Size(728, 24)
        Me.ProgressBar1.TabIndex = 20
        '
        'Avanti
        '
        Me.Avanti.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Avanti.BackColor = System.Drawing.SystemColors.Control
        Me.Avanti.Location = New System.Drawing.Point(616, 512)
        Me.Avanti.Name = "Avanti"
        Me.Avanti.Size = New System.Drawing.Size(120, 32)
        Me.Avanti.TabIndex = 21
        Me.Avanti.Text = "Genera"
        Me.Avanti.UseVisualStyleBackColor = False
        '
        'AppGrid1
        '
        Me.AppGrid1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AppGrid1.AutoCellStyle = False
        Me.AppGrid1.AutoCellStyleColumnIndex = 0
        Me.AppGrid1.AutoRowHeight = False
        Me.AppGrid1.DataSource = Nothing
        Me.AppGrid1.Location = New System.Drawing.Point(8, 56)
        Me.AppGrid1.Name = "AppGrid1"
        Me.AppGrid1.ShowSearchBar = False
        Me.AppGrid1.Size = New System.Drawing.Size(728, 384)
        Me.AppGrid1.StyleColumnName = "CodStile"
        Me.AppGrid1.TabIndex = 22
        Me.AppGrid1.UseFilterMenu = True
        Me.AppGrid1.UseNativeGridMenu = False
        Me.AppGrid1.ViewContextMenu = Nothing
        '
        'Button3
        '
        Me.Button3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button3.BackColor = System.Drawing.SystemColors.Control
        Me.Button3.Location = New System.Drawing.Point(490, 512)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(120, 32)
        Me.Button3.TabIndex = 23
        Me.Button3.Text = "Seleziona Tutto"
        Me.Button3.UseVisualStyleBackColor = False
        '
        'StatusInfo
        '
        Me.StatusInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.StatusInfo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.StatusInfo.Location = New System.Drawing.Point(8, 448)
        Me.StatusInfo.Name = "StatusInfo"
        Me.StatusInfo.Size = New System.Drawing.Size(728, 24)
        Me.StatusInfo.TabIndex = 34
        '
        'CEOrientamento
        '
        Me.CEOrientamento.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CEOrientamento.CheckState = System.Windows.Forms.CheckState.Unchecked
        Me.CEOrientamento.Location = New System.Drawing.Point(10, 519)
        Me.CEOrientamento.Name = "CEOrientamento"
        Me.CEOrientamento.Properties.BorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.NoBorder
        Me.CEOrientamento.Properties.Caption = " Orientamento orizzontale"
        Me.CEOrientamento.Properties.CheckStyle = DorleMex.XtraEditors.Controls.CheckStyles.Standard
        Me.CEOrientamento.Properties.FullFocusRect = False
        Me.CEOrientamento.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", DorleMex.Utils.StyleOptions.StyleEnabled Or DorleMex.Utils.StyleOptions.UseBackColor Or DorleMex.Utils.StyleOptions.UseDrawEndEllipsis Or DorleMex.Utils.StyleOptions.UseDrawFocusRect Or DorleMex.Utils.StyleOptions.UseFont Or DorleMex.Utils.StyleOptions.UseForeColor Or DorleMex.Utils.StyleOptions.UseHorzAlignment Or DorleMex.Utils.StyleOptions.UseImage Or DorleMex.Utils.StyleOptions.UseWordWrap Or DorleMex.Utils.StyleOptions.UseVertAlignment, True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.Color.WhiteSmoke, System.Drawing.SystemColors.WindowText)
        Me.CEOrientamento.Size = New System.Drawing.Size(201, 18)
        Me.CEOrientamento.TabIndex = 160
        '
        'StampaWord
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(744, 558)
        Me.Controls.Add(Me.CEOrientamento)
        Me.Controls.Add(Me.StatusInfo)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.AppGrid1)
        Me.Controls.Add(Me.Avanti)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.Label2)
        Me.Name = "StampaWord"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Gestione Generazione Documenti"
        CType(Me.ProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CEOrientamento, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
