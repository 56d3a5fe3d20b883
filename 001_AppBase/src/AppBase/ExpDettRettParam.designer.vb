Namespace AppBase
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExpDettRettParam
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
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
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents EspSottoconti As DorleMex.XtraEditors.CheckEdit
    Public WithEvents EspSottocontiVal As DorleMex.XtraEditors.CheckEdit
    Public WithEvents EspContiVal As DorleMex.XtraEditors.CheckEdit

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata utilizzando Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ExpDettRettParam))
        Me.Label2 = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.EspSottocontiVal = New DorleMex.XtraEditors.CheckEdit
        Me.EspSottoconti = New DorleMex.XtraEditors.CheckEdit
        Me.EspContiVal = New DorleMex.XtraEditors.CheckEdit
        CType(Me.EspSottocontiVal, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EspSottoconti, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EspContiVal, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.Button2.DialogResult = System.Windows.Forms.DialogResult.Abort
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
        'EspSottocontiVal
        '
        Me.EspSottocontiVal.AccessibleDescription = CType(resources.GetObject("EspSottocontiVal.AccessibleDescription"), String)
        Me.EspSottocontiVal.AccessibleName = CType(resources.GetObject("EspSottocontiVal.AccessibleName"), String)
        Me.EspSottocontiVal.Anchor = CType(resources.GetObject("EspSottocontiVal.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.EspSottocontiVal.CheckState = CType(resources.GetObject("EspSottocontiVal.CheckState"), System.Windows.Forms.CheckState)
        Me.EspSottocontiVal.Dock = CType(resources.GetObject("EspSottocontiVal.Dock"), System.Windows.Forms.DockStyle)
        Me.EspSottocontiVal.Enabled = CType(resources.GetObject("EspSottocontiVal.Enabled"), Boolean)
        Me.EspSottocontiVal.ImeMode = CType(resources.GetObject("EspSottocontiVal.ImeMode"), System.Windows.Forms.ImeMode)
        Me.EspSottocontiVal.Location = CType(resources.GetObject("EspSottocontiVal.Location"), System.Drawing.Point)
        Me.EspSottocontiVal.Name = "EspSottocontiVal"
        Me.EspSottocontiVal.Properties.AllowFocused = CType(resources.GetObject("resource.AllowFocused"), Boolean)
        Me.EspSottocontiVal.Properties.AutoHeight = CType(resources.GetObject("resource.AutoHeight"), Boolean)
        Me.EspSottocontiVal.Properties.Border3D = CType(resources.GetObject("resource.Border3D"), Boolean)
        Me.EspSottocontiVal.Properties.BorderSides = CType(resources.GetObject("resource.BorderSides"), DorleMex.XtraEditors.Controls.BorderSide)
        Me.EspSottocontiVal.Properties.BorderStyle = CType(resources.GetObject("resource.BorderStyle"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.EspSottocontiVal.Properties.Caption = "Esporta sottoconti valorizzati"
        Me.EspSottocontiVal.Properties.CheckAlign = CType(resources.GetObject("resource.CheckAlign"), DorleMex.XtraEditors.Controls.CheckAlignStyles)
        Me.EspSottocontiVal.Properties.CheckStyle = CType(resources.GetObject("resource.CheckStyle"), DorleMex.XtraEditors.Controls.CheckStyles)
        Me.EspSottocontiVal.Properties.Enabled = CType(resources.GetObject("resource.Enabled"), Boolean)
        Me.EspSottocontiVal.Properties.FormatString = CType(resources.GetObject("resource.FormatString"), String)
        Me.EspSottocontiVal.Properties.FullFocusRect = CType(resources.GetObject("resource.FullFocusRect"), Boolean)
        Me.EspSottocontiVal.Properties.NullStyle = CType(resources.GetObject("resource.NullStyle"), DorleMex.XtraEditors.Controls.StyleIndeterminate)
        Me.EspSottocontiVal.Properties.RadioGroupIndex = CType(resources.GetObject("resource.RadioGroupIndex"), Integer)
        Me.EspSottocontiVal.Properties.ReadOnly = CType(resources.GetObject("resource.ReadOnly"), Boolean)
        Me.EspSottocontiVal.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", CType(1023, DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.Color.WhiteSmoke, System.Drawing.SystemColors.WindowText)
        Me.EspSottocontiVal.Properties.ValueChecked = CType(resources.GetObject("resource.ValueChecked"), Boolean)
        Me.EspSottocontiVal.Properties.ValueGrayed = resources.GetObject("resource.ValueGrayed")
        Me.EspSottocontiVal.Properties.ValueUnchecked = CType(resources.GetObject("resource.ValueUnchecked"), Boolean)
        Me.EspSottocontiVal.Properties.XPThemeSupport = CType(resources.GetObject("resource.XPThemeSupport"), DorleMex.Utils.XPThemeSupport)
        Me.EspSottocontiVal.RightToLeft = CType(resources.GetObject("EspSottocontiVal.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.EspSottocontiVal.Size = CType(resources.GetObject("EspSottocontiVal.Size"), System.Drawing.Size)
        Me.EspSottocontiVal.TabIndex = CType(resources.GetObject("EspSottocontiVal.TabIndex"), Integer)
        Me.EspSottocontiVal.Visible = CType(resources.GetObject("EspSottocontiVal.Visible"), Boolean)
        '
        'EspSottoconti
        '
        Me.EspSottoconti.AccessibleDescription = CType(resources.GetObject("EspSottoconti.AccessibleDescription"), String)
        Me.EspSottoconti.AccessibleName = CType(resources.GetObject("EspSottoconti.AccessibleName"), String)
        Me.EspSottoconti.Anchor = CType(resources.GetObject("EspSottoconti.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.EspSottoconti.CheckState = CType(resources.GetObject("EspSottoconti.CheckState"), System.Windows.Forms.CheckState)
        Me.EspSottoconti.Dock = CType(resources.GetObject("EspSottoconti.Dock"), System.Windows.Forms.DockStyle)
        Me.EspSottoconti.Enabled = CType(resources.GetObject("EspSottoconti.Enabled"), Boolean)
        Me.EspSottoconti.ImeMode = CType(resources.GetObject("EspSottoconti.ImeMode"), System.Windows.Forms.ImeMode)
        Me.EspSottoconti.Location = CType(resources.GetObject("EspSottoconti.Location"), System.Drawing.Point)
        Me.EspSottoconti.Name = "EspSottoconti"
        Me.EspSottoconti.Properties.AllowFocused = CType(resources.GetObject("resource.AllowFocused1"), Boolean)
        Me.EspSottoconti.Properties.AutoHeight = CType(resources.GetObject("resource.AutoHeight1"), Boolean)
        Me.EspSottoconti.Properties.Border3D = CType(resources.GetObject("resource.Border3D1"), Boolean)
        Me.EspSottoconti.Properties.BorderSides = CType(resources.GetObject("resource.BorderSides1"), DorleMex.XtraEditors.Controls.BorderSide)
        Me.EspSottoconti.Properties.BorderStyle = CType(resources.GetObject("resource.BorderStyle1"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.EspSottoconti.Properties.Caption = "Esporta sottoconti"
        Me.EspSottoconti.Properties.CheckAlign = CType(resources.GetObject("resource.CheckAlign1"), DorleMex.XtraEditors.Controls.CheckAlignStyles)
        Me.EspSottoconti.Properties.CheckStyle = CType(resources.GetObject("resource.CheckStyle1"), DorleMex.XtraEditors.Controls.CheckStyles)
        Me.EspSottoconti.Properties.Enabled = CType(resources.GetObject("resource.Enabled1"), Boolean)
        Me.EspSottoconti.Properties.FormatString = CType(resources.GetObject("resource.FormatString1"), String)
        Me.EspSottoconti.Properties.FullFocusRect = CType(resources.GetObject("resource.FullFocusRect1"), Boolean)
        Me.EspSottoconti.Properties.NullStyle = CType(resources.GetObject("resource.NullStyle1"), DorleMex.XtraEditors.Controls.StyleIndeterminate)
        Me.EspSottoconti.Properties.RadioGroupIndex = CType(resources.GetObject("resource.RadioGroupIndex1"), Integer)
        Me.EspSottoconti.Properties.ReadOnly = CType(resources.GetObject("resource.ReadOnly1"), Boolean)
        Me.EspSottoconti.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", CType(1023, DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.Color.WhiteSmoke, System.Drawing.SystemColors.WindowText)
        Me.EspSottoconti.Properties.ValueChecked = CType(resources.GetObject("resource.ValueChecked1"), Boolean)
        Me.EspSottoconti.Properties.ValueGrayed = resources.GetObject("resource.ValueGrayed1")
        Me.EspSottoconti.Properties.ValueUnchecked = CType(resources.GetObject("resource.ValueUnchecked1"), Boolean)
        Me.EspSottoconti.Properties.XPThemeSupport = CType(resources.GetObject("resource.XPThemeSupport1"), DorleMex.Utils.XPThemeSupport)
        Me.EspSottoconti.RightToLeft = CType(resources.GetObject("EspSottoconti.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.EspSottoconti.Size = CType(resources.GetObject("EspSottoconti.Size"), System.Drawing.Size)
        Me.EspSottoconti.TabIndex = CType(resources.GetObject("EspSottoconti.TabIndex"), Integer)
        Me.EspSottoconti.Visible = CType(resources.GetObject("EspSottoconti.Visible"), Boolean)
        '
        'EspContiVal
        '
        Me.EspContiVal.AccessibleDescription = CType(resources.GetObject("EspContiVal.AccessibleDescription"), String)
        Me.EspContiVal.AccessibleName = CType(resources.GetObject("EspContiVal.AccessibleName"), String)
        Me.EspContiVal.Anchor = CType(resources.GetObject("EspContiVal.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.EspContiVal.CheckState = CType(resources.GetObject("EspContiVal.CheckState"), System.Windows.Forms.CheckState)
        Me.EspContiVal.Dock = CType(resources.GetObject("EspContiVal.Dock"), System.Windows.Forms.DockStyle)
        Me.EspContiVal.Enabled = CType(resources.GetObject("EspContiVal.Enabled"), Boolean)
        Me.EspContiVal.ImeMode = CType(resources.GetObject("EspContiVal.ImeMode"), System.Windows.Forms.ImeMode)
        Me.EspContiVal.Location = CType(resources.GetObject("EspContiVal.Location"), System.Drawing.Point)
        Me.EspContiVal.Name = "EspContiVal"
        Me.EspContiVal.Properties.AllowFocused = CType(resources.GetObject("resource.AllowFocused2"), Boolean)
        Me.EspContiVal.Properties.AutoHeight = CType(resources.GetObject("resource.AutoHeight2"), Boolean)
        Me.EspContiVal.Properties.Border3D = CType(resources.GetObject("resource.Border3D2"), Boolean)
        Me.EspContiVal.Properties.BorderSides = CType(resources.GetObject("resource.BorderSides2"), DorleMex.XtraEditors.Controls.BorderSide)
        Me.EspContiVal.Properties.BorderStyle = CType(resources.GetObject("resource.BorderStyle2"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.EspContiVal.Properties.Caption = "Esporta conti valorizzati"
        Me.EspContiVal.Properties.CheckAlign = CType(resources.GetObject("resource.CheckAlign2"), DorleMex.XtraEditors.Controls.CheckAlignStyles)
        Me.EspContiVal.Properties.CheckStyle = CType(resources.GetObject("resource.CheckStyle2"), DorleMex.XtraEditors.Controls.CheckStyles)
        Me.EspContiVal.Properties.Enabled = CType(resources.GetObject("resource.Enabled2"), Boolean)
        Me.EspContiVal.Properties.FormatString = CType(resources.GetObject("resource.FormatString2"), String)
        Me.EspContiVal.Properties.FullFocusRect = CType(resources.GetObject("resource.FullFocusRect2"), Boolean)
        Me.EspContiVal.Properties.NullStyle = CType(resources.GetObject("resource.NullStyle2"), DorleMex.XtraEditors.Controls.StyleIndeterminate)
        Me.EspContiVal.Properties.RadioGroupIndex = CType(resources.GetObject("resource.RadioGroupIndex2"), Integer)
        Me.EspContiVal.Properties.ReadOnly = CType(resources.GetObject("resource.ReadOnly2"), Boolean)
        Me.EspContiVal.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", CType(1023, DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.Color.WhiteSmoke, System.Drawing.SystemColors.WindowText)
        Me.EspContiVal.Properties.ValueChecked = CType(resources.GetObject("resource.ValueChecked2"), Boolean)
        Me.EspContiVal.Properties.ValueGrayed = resources.GetObject("resource.ValueGrayed2")
        Me.EspContiVal.Properties.ValueUnchecked = CType(resources.GetObject("resource.ValueUnchecked2"), Boolean)
        Me.EspContiVal.Properties.XPThemeSupport = CType(resources.GetObject("resource.XPThemeSupport2"), DorleMex.Utils.XPThemeSupport)
        Me.EspContiVal.RightToLeft = CType(resources.GetObject("EspContiVal.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.EspContiVal.Size = CType(resources.GetObject("EspContiVal.Size"), System.Drawing.Size)
        Me.EspContiVal.TabIndex = CType(resources.GetObject("EspContiVal.TabIndex"), Integer)
        Me.EspContiVal.Visible = CType(resources.GetObject("EspContiVal.Visible"), Boolean)
        '
        'ExpDettRettParam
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
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.EspContiVal, Me.Button1, Me.Button2, Me.Label2, Me.EspSottoconti, Me.EspSottocontiVal})
        Me.Dock = CType(resources.GetObject("$this.Dock"), System.Windows.Forms.DockStyle)
        Me.Enabled = CType(resources.GetObject("$this.Enabled"), Boolean)
        Me.Font = CType(resources.GetObject("$this.Font"), System.Drawing.Font)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.ImeMode = CType(resources.GetObject("$this.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Location = CType(resources.GetObject("$this.Location"), System.Drawing.Point)
        Me.MaximumSize = CType(resources.GetObject("$this.MaximumSize"), System.Drawing.Size)
        Me.MinimumSize = CType(resources.GetObject("$this.MinimumSize"), System.Drawing.Size)
        Me.Name = "ExpDettRettParam"
        Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.StartPosition = CType(resources.GetObject("$this.StartPosition"), System.Windows.Forms.FormStartPosition)
        Me.Text = resources.GetString("$this.Text")
        Me.Visible = CType(resources.GetObject("$this.Visible"), Boolean)
        CType(Me.EspSottocontiVal, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EspSottoconti, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EspContiVal, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
