Namespace AppBase

Partial Class BackupDB
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckEdit1 As DorleMex.XtraEditors.CheckEdit
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Public WithEvents CheckEdit2 As DorleMex.XtraEditors.CheckEdit
    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(BackupDB))
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.CheckEdit2 = New DorleMex.XtraEditors.CheckEdit()
        Me.CheckEdit1 = New DorleMex.XtraEditors.CheckEdit()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        CType(Me.CheckEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.AccessibleDescription = CType(resources.GetObject("Label2.AccessibleDescription"), String)
        Me.Label2.AccessibleName = CType(resources.GetObject("Label2.AccessibleName"), String)
        Me.Label2.Anchor = CType(resources.GetObject("Label2.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = CType(resources.GetObject("Label2.AutoSize"), Boolean)
        Me.Label2.BackColor = System.Drawing.Color.DodgerBlue
        Me.Label2.Dock = CType(resources.GetObject("Label2.Dock"), System.Windows.Forms.DockStyle)
        Me.Label2.Enabled = CType(resources.GetObject("Label2.Enabled"), Boolean)
        Me.Label2.Font = CType(resources.GetObject("Label2.Font"), System.Drawing.Font)
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label2.Image = CType(resources.GetObject("Label2.Image"), System.Drawing.Image)
        Me.Label2.ImageAlign = CType(resources.GetObject("Label2.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Label2.ImageIndex = CType(resources.GetObject("Label2.ImageIndex"), Integer)
        Me.Label2.ImeMode = CType(resources.GetObject("Label2.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Label2.Location = CType(resources.GetObject("Label2.Location"), System.Drawing.Point)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = CType(resources.GetObject("Label2.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Label2.Size = CType(resources.GetObject("Label2.Size"), System.Drawing.Size)
        Me.Label2.TabIndex = CType(resources.GetObject("Label2.TabIndex"), Integer)
        Me.Label2.Text = resources.GetString("Label2.Text")
        Me.Label2.TextAlign = CType(resources.GetObject("Label2.TextAlign"), System.Drawing.ContentAlignment)
        Me.Label2.Visible = CType(resources.GetObject("Label2.Visible"), Boolean)
        '
        'GroupBox1
        '
        Me.GroupBox1.AccessibleDescription = CType(resources.GetObject("GroupBox1.AccessibleDescription"), String)
        Me.GroupBox1.AccessibleName = CType(resources.GetObject("GroupBox1.AccessibleName"), String)
        Me.GroupBox1.Anchor = CType(resources.GetObject("GroupBox1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.BackgroundImage = CType(resources.GetObject("GroupBox1.BackgroundImage"), System.Drawing.Image)
        Me.GroupBox1.Controls.AddRange(New System.Windows.Forms.Control() {Me.CheckEdit2, Me.CheckEdit1})
        Me.GroupBox1.Dock = CType(resources.GetObject("GroupBox1.Dock"), System.Windows.Forms.DockStyle)
        Me.GroupBox1.Enabled = CType(resources.GetObject("GroupBox1.Enabled"), Boolean)
        Me.GroupBox1.Font = CType(resources.GetObject("GroupBox1.Font"), System.Drawing.Font)
        Me.GroupBox1.ImeMode = CType(resources.GetObject("GroupBox1.ImeMode"), System.Windows.Forms.ImeMode)
        Me.GroupBox1.Location = CType(resources.GetObject("GroupBox1.Location"), System.Drawing.Point)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.RightToLeft = CType(resources.GetObject("GroupBox1.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.GroupBox1.Size = CType(resources.GetObject("GroupBox1.Size"), System.Drawing.Size)
        Me.GroupBox1.TabIndex = CType(resources.GetObject("GroupBox1.TabIndex"), Integer)
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = resources.GetString("GroupBox1.Text")
        Me.GroupBox1.Visible = CType(resources.GetObject("GroupBox1.Visible"), Boolean)
        '
        'CheckEdit2
        '
        Me.CheckEdit2.AccessibleDescription = CType(resources.GetObject("CheckEdit2.AccessibleDescription"), String)
        Me.CheckEdit2.AccessibleName = CType(resources.GetObject("CheckEdit2.AccessibleName"), String)
        Me.CheckEdit2.Anchor = CType(resources.GetObject("CheckEdit2.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.CheckEdit2.CheckState = CType(resources.GetObject("CheckEdit2.CheckState"), System.Windows.Forms.CheckState)
        Me.CheckEdit2.Dock = CType(resources.GetObject("CheckEdit2.Dock"), System.Windows.Forms.DockStyle)
        Me.CheckEdit2.Enabled = CType(resources.GetObject("CheckEdit2.Enabled"), Boolean)
        Me.CheckEdit2.ImeMode = CType(resources.GetObject("CheckEdit2.ImeMode"), System.Windows.Forms.ImeMode)
        Me.CheckEdit2.Location = CType(resources.GetObject("CheckEdit2.Location"), System.Drawing.Point)
        Me.CheckEdit2.Name = "CheckEdit2"
        Me.CheckEdit2.Properties.AllowFocused = CType(resources.GetObject("resource.AllowFocused"), Boolean)
        Me.CheckEdit2.Properties.AutoHeight = CType(resources.GetObject("resource.AutoHeight"), Boolean)
        Me.CheckEdit2.Properties.Border3D = CType(resources.GetObject("resource.Border3D"), Boolean)
        Me.CheckEdit2.Properties.BorderSides = CType(resources.GetObject("resource.BorderSides"), DorleMex.XtraEditors.Controls.BorderSide)
        Me.CheckEdit2.Properties.BorderStyle = CType(resources.GetObject("resource.BorderStyle"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.CheckEdit2.Properties.Caption = " Archivi azienda corrente"
        Me.CheckEdit2.Properties.CheckAlign = CType(resources.GetObject("resource.CheckAlign"), DorleMex.XtraEditors.Controls.CheckAlignStyles)
        Me.CheckEdit2.Properties.CheckStyle = CType(resources.GetObject("resource.CheckStyle"), DorleMex.XtraEditors.Controls.CheckStyles)
        Me.CheckEdit2.Properties.Enabled = CType(resources.GetObject("resource.Enabled"), Boolean)
        Me.CheckEdit2.Properties.FormatString = CType(resources.GetObject("resource.FormatString"), String)
        Me.CheckEdit2.Properties.FullFocusRect = CType(resources.GetObject("resource.FullFocusRect"), Boolean)
        Me.CheckEdit2.Properties.NullStyle = CType(resources.GetObject("resource.NullStyle"), DorleMex.XtraEditors.Controls.StyleIndeterminate)
        Me.CheckEdit2.Properties.RadioGroupIndex = CType(resources.GetObject("resource.RadioGroupIndex"), Integer)
        Me.CheckEdit2.Properties.ReadOnly = CType(resources.GetObject("resource.ReadOnly"), Boolean)
        Me.CheckEdit2.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", CType((((((((((DorleMex.Utils.StyleOptions.StyleEnabled Or DorleMex.Utils.StyleOptions.UseBackColor) Or DorleMex.Utils.StyleOptions.UseDrawEndEllipsis) Or DorleMex.Utils.StyleOptions.UseDrawFocusRect) Or DorleMex.Utils.StyleOptions.UseFont) Or DorleMex.Utils.StyleOptions.UseForeColor) Or DorleMex.Utils.StyleOptions.UseHorzAlignment) Or DorleMex.Utils.StyleOptions.UseImage) Or DorleMex.Utils.StyleOptions.UseWordWrap) Or DorleMex.Utils.StyleOptions.UseVertAlignment), DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.Color.WhiteSmoke, System.Drawing.SystemColors.WindowText)
        Me.CheckEdit2.Properties.ValueChecked = CType(resources.GetObject("resource.ValueChecked"), Boolean)
        Me.CheckEdit2.Properties.ValueGrayed = resources.GetObject("resource.ValueGrayed")
        Me.CheckEdit2.Properties.ValueUnchecked = CType(resources.GetObject("resource.ValueUnchecked"), Boolean)
        Me.CheckEdit2.Properties.XPThemeSupport = CType(resources.GetObject("resource.XPThemeSupport"), DorleMex.Utils.XPThemeSupport)
        Me.CheckEdit2.RightToLeft = CType(resources.GetObject("CheckEdit2.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.CheckEdit2.Size = CType(resources.GetObject("CheckEdit2.Size"), System.Drawing.Size)
        Me.CheckEdit2.TabIndex = CType(resources.GetObject("CheckEdit2.TabIndex"), Integer)
        Me.CheckEdit2.Visible = CType(resources.GetObject("CheckEdit2.Visible"), Boolean)
        '
        'CheckEdit1
        '
        Me.CheckEdit1.AccessibleDescription = CType(resources.GetObject("CheckEdit1.AccessibleDescription"), String)
        Me.CheckEdit1.AccessibleName = CType(resources.GetObject("CheckEdit1.AccessibleName"), String)
        Me.CheckEdit1.Anchor = CType(resources.GetObject("CheckEdit1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.CheckEdit1.CheckState = CType(resources.GetObject("CheckEdit1.CheckState"), System.Windows.Forms.CheckState)
        Me.CheckEdit1.Dock = CType(resources.GetObject("CheckEdit1.Dock"), System.Windows.Forms.DockStyle)
        Me.CheckEdit1.Enabled = CType(resources.GetObject("CheckEdit1.Enabled"), Boolean)
        Me.CheckEdit1.ImeMode = CType(resources.GetObject("CheckEdit1.ImeMode"), System.Windows.Forms.ImeMode)
        Me.CheckEdit1.Location = CType(resources.GetObject("CheckEdit1.Location"), System.Drawing.Point)
        Me.CheckEdit1.Name = "CheckEdit1"
        Me.CheckEdit1.Properties.AllowFocused = CType(resources.GetObject("resource.AllowFocused1"), Boolean)
        Me.CheckEdit1.Properties.AutoHeight = CType(resources.GetObject("resource.AutoHeight1"), Boolean)
        Me.CheckEdit1.Properties.Border3D = CType(resources.GetObject("resource.Border3D1"), Boolean)
        Me.CheckEdit1.Properties.BorderSides = CType(resources.GetObject("resource.BorderSides1"), DorleMex.XtraEditors.Controls.BorderSide)
        Me.CheckEdit1.Properties.BorderStyle = CType(resources.GetObject("resource.BorderStyle1"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.CheckEdit1.Properties.Caption = " Archivi di base"
        Me.CheckEdit1.Properties.CheckAlign = CType(resources.GetObject("resource.CheckAlign1"), DorleMex.XtraEditors.Controls.CheckAlignStyles)
        Me.CheckEdit1.Properties.CheckStyle = CType(resources.GetObject("resource.CheckStyle1"), DorleMex.XtraEditors.Controls.CheckStyles)
        Me.CheckEdit1.Properties.Enabled = CType(resources.GetObject("resource.Enabled1"), Boolean)
        Me.CheckEdit1.Properties.FormatString = CType(resources.GetObject("resource.FormatString1"), String)
        Me.CheckEdit1.Properties.FullFocusRect = CType(resources.GetObject("resource.FullFocusRect1"), Boolean)
        Me.CheckEdit1.Properties.NullStyle = CType(resources.GetObject("resource.NullStyle1"), DorleMex.XtraEditors.Controls.StyleIndeterminate)
        Me.CheckEdit1.Properties.RadioGroupIndex = CType(resources.GetObject("resource.RadioGroupIndex1"), Integer)
        Me.CheckEdit1.Properties.ReadOnly = CType(resources.GetObject("resource.ReadOnly1"), Boolean)
        Me.CheckEdit1.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", CType((((((((((DorleMex.Utils.StyleOptions.StyleEnabled Or DorleMex.Utils.StyleOptions.UseBackColor) Or DorleMex.Utils.StyleOptions.UseDrawEndEllipsis) Or DorleMex.Utils.StyleOptions.UseDrawFocusRect) Or DorleMex.Utils.StyleOptions.UseFont) Or DorleMex.Utils.StyleOptions.UseForeColor) Or DorleMex.Utils.StyleOptions.UseHorzAlignment) Or DorleMex.Utils.StyleOptions.UseImage) Or DorleMex.Utils.StyleOptions.UseWordWrap) Or DorleMex.Utils.StyleOptions.UseVertAlignment), DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.Color.WhiteSmoke, System.Drawing.SystemColors.WindowText)
        Me.CheckEdit1.Properties.ValueChecked = CType(resources.GetObject("resource.ValueChecked1"), Boolean)
        Me.CheckEdit1.Properties.ValueGrayed = resources.GetObject("resource.ValueGrayed1")
        Me.CheckEdit1.Properties.ValueUnchecked = CType(resources.GetObject("resource.ValueUnchecked1"), Boolean)
        Me.CheckEdit1.Properties.XPThemeSupport = CType(resources.GetObject("resource.XPThemeSupport1"), DorleMex.Utils.XPThemeSupport)
        Me.CheckEdit1.RightToLeft = CType(resources.GetObject("CheckEdit1.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.CheckEdit1.Size = CType(resources.GetObject("CheckEdit1.Size"), System.Drawing.Size)
        Me.CheckEdit1.TabIndex = CType(resources.GetObject("CheckEdit1.TabIndex"), Integer)
        Me.CheckEdit1.Visible = CType(resources.GetObject("CheckEdit1.Visible"), Boolean)
        '
        'Button1
        '
        Me.Button1.AccessibleDescription = CType(resources.GetObject("Button1.AccessibleDescription"), String)
        Me.Button1.AccessibleName = CType(resources.GetObject("Button1.AccessibleName"), String)
        Me.Button1.Anchor = CType(resources.GetObject("Button1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Button1.BackColor = System.Drawing.SystemColors.Control
        Me.Button1.BackgroundImage = CType(resources.GetObject("Button1.BackgroundImage"), System.Drawing.Image)
        Me.Button1.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Button1.Dock = CType(resources.GetObject("Button1.Dock"), System.Windows.Forms.DockStyle)
        Me.Button1.Enabled = CType(resources.GetObject("Button1.Enabled"), Boolean)
        Me.Button1.FlatStyle = CType(resources.GetObject("Button1.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.Button1.Font = CType(resources.GetObject("Button1.Font"), System.Drawing.Font)
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageAlign = CType(resources.GetObject("Button1.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Button1.ImageIndex = CType(resources.GetObject("Button1.ImageIndex"), Integer)
        Me.Button1.ImeMode = CType(resources.GetObject("Button1.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Button1.Location = CType(resources.GetObject("Button1.Location"), System.Drawing.Point)
        Me.Button1.Name = "Button1"
        Me.Button1.RightToLeft = CType(resources.GetObject("Button1.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Button1.Size = CType(resources.GetObject("Button1.Size"), System.Drawing.Size)
        Me.Button1.TabIndex = CType(resources.GetObject("Button1.TabIndex"), Integer)
        Me.Button1.Text = resources.GetString("Button1.Text")
        Me.Button1.TextAlign = CType(resources.GetObject("Button1.TextAlign"), System.Drawing.ContentAlignment)
        Me.Button1.Visible = CType(resources.GetObject("Button1.Visible"), Boolean)
        '
        'Button2
        '
        Me.Button2.AccessibleDescription = CType(resources.GetObject("Button2.AccessibleDescription"), String)
        Me.Button2.AccessibleName = CType(resources.GetObject("Button2.AccessibleName"), String)
        Me.Button2.Anchor = CType(resources.GetObject("Button2.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Button2.BackColor = System.Drawing.SystemColors.Control
        Me.Button2.BackgroundImage = CType(resources.GetObject("Button2.BackgroundImage"), System.Drawing.Image)
        Me.Button2.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button2.Dock = CType(resources.GetObject("Button2.Dock"), System.Windows.Forms.DockStyle)
        Me.Button2.Enabled = CType(resources.GetObject("Button2.Enabled"), Boolean)
        Me.Button2.FlatStyle = CType(resources.GetObject("Button2.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.Button2.Font = CType(resources.GetObject("Button2.Font"), System.Drawing.Font)
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageAlign = CType(resources.GetObject("Button2.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Button2.ImageIndex = CType(resources.GetObject("Button2.ImageIndex"), Integer)
        Me.Button2.ImeMode = CType(resources.GetObject("Button2.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Button2.Location = CType(resources.GetObject("Button2.Location"), System.Drawing.Point)
        Me.Button2.Name = "Button2"
        Me.Button2.RightToLeft = CType(resources.GetObject("Button2.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Button2.Size = CType(resources.GetObject("Button2.Size"), System.Drawing.Size)
        Me.Button2.TabIndex = CType(resources.GetObject("Button2.TabIndex"), Integer)
        Me.Button2.Text = resources.GetString("Button2.Text")
        Me.Button2.TextAlign = CType(resources.GetObject("Button2.TextAlign"), System.Drawing.ContentAlignment)
        Me.Button2.Visible = CType(resources.GetObject("Button2.Visible"), Boolean)
        '
        'BackupDB
        '
        Me.AccessibleDescription = CType(resources.GetObject("$this.AccessibleDescription"), String)
        Me.AccessibleName = CType(resources.GetObject("$this.AccessibleName"), String)
        Me.Anchor = CType(resources.GetObject("$this.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.AutoScaleBaseSize = CType(resources.GetObject("$this.AutoScaleBaseSize"), System.Drawing.Size)
        Me.AutoScroll = CType(resources.GetObject("$this.AutoScroll"), Boolean)
        Me.AutoScrollMargin = CType(resources.GetObject("$this.AutoScrollMargin"), System.Drawing.Size)
        Me.AutoScrollMinSize = CType(resources.GetObject("$this.AutoScrollMinSize"), System.Drawing.Size)
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = CType(resources.GetObject("$this.ClientSize"), System.Drawing.Size)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Button1, Me.Button2, Me.GroupBox1, Me.Label2})
        Me.Dock = CType(resources.GetObject("$this.Dock"), System.Windows.Forms.DockStyle)
        Me.Enabled = CType(resources.GetObject("$this.Enabled"), Boolean)
        Me.Font = CType(resources.GetObject("$this.Font"), System.Drawing.Font)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.ImeMode = CType(resources.GetObject("$this.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Location = CType(resources.GetObject("$this.Location"), System.Drawing.Point)
        Me.MaximumSize = CType(resources.GetObject("$this.MaximumSize"), System.Drawing.Size)
        Me.MinimumSize = CType(resources.GetObject("$this.MinimumSize"), System.Drawing.Size)
        Me.Name = "BackupDB"
        Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.StartPosition = CType(resources.GetObject("$this.StartPosition"), System.Windows.Forms.FormStartPosition)
        Me.Text = resources.GetString("$this.Text")
        Me.Visible = CType(resources.GetObject("$this.Visible"), Boolean)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.CheckEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CheckEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
