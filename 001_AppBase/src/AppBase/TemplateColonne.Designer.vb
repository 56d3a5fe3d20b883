Imports AppComponents
Namespace AppBase
Partial Public Class TemplateColonne
    Inherits AppWindows.SinglePageForm

    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Intestazione As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents BordoLatoUp As DorleMex.XtraEditors.CheckEdit
    Friend WithEvents BordoLatoDx As DorleMex.XtraEditors.CheckEdit
    Friend WithEvents BordoLatoDw As DorleMex.XtraEditors.CheckEdit
    Friend WithEvents BordoLatoSx As DorleMex.XtraEditors.CheckEdit
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Allineamento As DorleMex.XtraEditors.LookUpEdit
    Friend WithEvents LAllineamento As System.Windows.Forms.Label
    Friend WithEvents Stile As DorleMex.XtraEditors.LookUpEdit
    Friend WithEvents LStile As System.Windows.Forms.Label
    Friend WithEvents Formula As DorleMex.XtraEditors.MemoEdit
    Friend WithEvents LFormula As System.Windows.Forms.Label
    Friend WithEvents TipoContenuto As DorleMex.XtraEditors.LookUpEdit
    Friend WithEvents LTipoContenuto As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Posizione As DorleMex.XtraEditors.SpinEdit
    Friend WithEvents Divisa As DorleMex.XtraEditors.LookUpEdit
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Periodo As DorleMex.XtraEditors.LookUpEdit
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TipoBilancio As DorleMex.XtraEditors.LookUpEdit
    Friend WithEvents NoContenuto As DorleMex.XtraEditors.CheckEdit
    Friend WithEvents LSDescConto As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents StatusBarPanel1 As System.Windows.Forms.StatusBarPanel

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(TemplateColonne))
        Me.Label7 = New System.Windows.Forms.Label
        Me.Intestazione = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.BordoLatoUp = New DorleMex.XtraEditors.CheckEdit
        Me.BordoLatoDx = New DorleMex.XtraEditors.CheckEdit
        Me.BordoLatoDw = New DorleMex.XtraEditors.CheckEdit
        Me.BordoLatoSx = New DorleMex.XtraEditors.CheckEdit
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Allineamento = New DorleMex.XtraEditors.LookUpEdit
        Me.LAllineamento = New System.Windows.Forms.Label
        Me.Stile = New DorleMex.XtraEditors.LookUpEdit
        Me.LStile = New System.Windows.Forms.Label
        Me.Formula = New DorleMex.XtraEditors.MemoEdit
        Me.LFormula = New System.Windows.Forms.Label
        Me.TipoContenuto = New DorleMex.XtraEditors.LookUpEdit
        Me.LTipoContenuto = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Posizione = New DorleMex.XtraEditors.SpinEdit
        Me.Divisa = New DorleMex.XtraEditors.LookUpEdit
        Me.Label3 = New System.Windows.Forms.Label
        Me.Periodo = New DorleMex.XtraEditors.LookUpEdit
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.TipoBilancio = New DorleMex.XtraEditors.LookUpEdit
        Me.Label6 = New System.Windows.Forms.Label
        Me.NoContenuto = New DorleMex.XtraEditors.CheckEdit
        Me.LSDescConto = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.StatusBarPanel1 = New System.Windows.Forms.StatusBarPanel
        Me.Panel1.SuspendLayout()
        Me.DataEntryPanel.SuspendLayout()
        CType(Me.BordoLatoUp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BordoLatoDx, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BordoLatoDw, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BordoLatoSx, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Allineamento, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Stile, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Formula, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TipoContenuto, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Posizione, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Divisa, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Periodo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TipoBilancio, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NoContenuto, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ListGrid
        '
        Me.ListGrid.Size = CType(resources.GetObject("ListGrid.Size"), System.Drawing.Size)
        Me.ListGrid.Visible = CType(resources.GetObject("ListGrid.Visible"), Boolean)
        '
        'FormStatusBar
        '
        Me.FormStatusBar.Location = CType(resources.GetObject("FormStatusBar.Location"), System.Drawing.Point)
        Me.FormStatusBar.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StatusBarPanel1})
        Me.FormStatusBar.Size = CType(resources.GetObject("FormStatusBar.Size"), System.Drawing.Size)
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        '
        'Panel1
        '
        Me.Panel1.Size = CType(resources.GetObject("Panel1.Size"), System.Drawing.Size)
        Me.Panel1.Visible = CType(resources.GetObject("Panel1.Visible"), Boolean)
        '
        'CmdToolBar
        '
        Me.CmdToolBar.Location = CType(resources.GetObject("CmdToolBar.Location"), System.Drawing.Point)
        Me.CmdToolBar.Size = CType(resources.GetObject("CmdToolBar.Size"), System.Drawing.Size)
        Me.CmdToolBar.Visible = CType(resources.GetObject("CmdToolBar.Visible"), Boolean)
        '
        'DataEntryPanel
        '
        Me.DataEntryPanel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.DataEntryPanel.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label8, Me.Label10, Me.LSDescConto, Me.Label9, Me.NoContenuto, Me.TipoBilancio, Me.Label6, Me.Label5, Me.Periodo, Me.Label4, Me.Divisa, Me.Label3, Me.Label2, Me.Posizione, Me.TipoContenuto, Me.LTipoContenuto, Me.Allineamento, Me.LAllineamento, Me.Stile, Me.LStile, Me.LFormula, Me.Label1, Me.BordoLatoUp, Me.BordoLatoDx, Me.BordoLatoDw, Me.BordoLatoSx, Me.GroupBox1, Me.Intestazione, Me.Label7, Me.Formula})
        Me.DataEntryPanel.Size = CType(resources.GetObject("DataEntryPanel.Size"), System.Drawing.Size)
        Me.DataEntryPanel.Visible = CType(resources.GetObject("DataEntryPanel.Visible"), Boolean)
        '
        'ConfToolBar
        '
        Me.ConfToolBar.Size = CType(resources.GetObject("ConfToolBar.Size"), System.Drawing.Size)
        '
        'Splitter1
        '
        Me.Splitter1.Size = CType(resources.GetObject("Splitter1.Size"), System.Drawing.Size)
        Me.Splitter1.Visible = CType(resources.GetObject("Splitter1.Visible"), Boolean)
        '
        'Label7
        '
        Me.Label7.AccessibleDescription = CType(resources.GetObject("Label7.AccessibleDescription"), String)
        Me.Label7.AccessibleName = CType(resources.GetObject("Label7.AccessibleName"), String)
        Me.Label7.Anchor = CType(resources.GetObject("Label7.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label7.AutoSize = CType(resources.GetObject("Label7.AutoSize"), Boolean)
        Me.Label7.BackColor = System.Drawing.Color.LightBlue
        Me.Label7.Dock = CType(resources.GetObject("Label7.Dock"), System.Windows.Forms.DockStyle)
        Me.Label7.Enabled = CType(resources.GetObject("Label7.Enabled"), Boolean)
        Me.Label7.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label7.Font = CType(resources.GetObject("Label7.Font"), System.Drawing.Font)
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Image = CType(resources.GetObject("Label7.Image"), System.Drawing.Image)
        Me.Label7.ImageAlign = CType(resources.GetObject("Label7.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Label7.ImageIndex = CType(resources.GetObject("Label7.ImageIndex"), Integer)
        Me.Label7.ImeMode = CType(resources.GetObject("Label7.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Label7.Location = CType(resources.GetObject("Label7.Location"), System.Drawing.Point)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = CType(resources.GetObject("Label7.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Label7.Size = CType(resources.GetObject("Label7.Size"), System.Drawing.Size)
        Me.Label7.TabIndex = CType(resources.GetObject("Label7.TabIndex"), Integer)
        Me.Label7.Text = resources.GetString("Label7.Text")
        Me.Label7.TextAlign = CType(resources.GetObject("Label7.TextAlign"), System.Drawing.ContentAlignment)
        Me.Label7.Visible = CType(resources.GetObject("Label7.Visible"), Boolean)
        '
        'Intestazione
        '
        Me.Intestazione.AccessibleDescription = CType(resources.GetObject("Intestazione.AccessibleDescription"), String)
        Me.Intestazione.AccessibleName = CType(resources.GetObject("Intestazione.AccessibleName"), String)
        Me.Intestazione.Anchor = CType(resources.GetObject("Intestazione.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Intestazione.AutoSize = CType(resources.GetObject("Intestazione.AutoSize"), Boolean)
        Me.Intestazione.BackColor = System.Drawing.Color.DodgerBlue
        Me.Intestazione.Dock = CType(resources.GetObject("Intestazione.Dock"), System.Windows.Forms.DockStyle)
        Me.Intestazione.Enabled = CType(resources.GetObject("Intestazione.Enabled"), Boolean)
        Me.Intestazione.Font = CType(resources.GetObject("Intestazione.Font"), System.Drawing.Font)
        Me.Intestazione.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Intestazione.Image = CType(resources.GetObject("Intestazione.Image"), System.Drawing.Image)
        Me.Intestazione.ImageAlign = CType(resources.GetObject("Intestazione.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Intestazione.ImageIndex = CType(resources.GetObject("Intestazione.ImageIndex"), Integer)
        Me.Intestazione.ImeMode = CType(resources.GetObject("Intestazione.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Intestazione.Location = CType(resources.GetObject("Intestazione.Location"), System.Drawing.Point)
        Me.Intestazione.Name = "Intestazione"
        Me.Intestazione.RightToLeft = CType(resources.GetObject("Intestazione.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Intestazione.Size = CType(resources.GetObject("Intestazione.Size"), System.Drawing.Size)
        Me.Intestazione.TabIndex = CType(resources.GetObject("Intestazione.TabIndex"), Integer)
        Me.Intestazione.Text = resources.GetString("Intestazione.Text")
        Me.Intestazione.TextAlign = CType(resources.GetObject("Intestazione.TextAlign"), System.Drawing.ContentAlignment)
        Me.Intestazione.Visible = CType(resources.GetObject("Intestazione.Visible"), Boolean)
        '
        'Label1
        '
        Me.Label1.AccessibleDescription = CType(resources.GetObject("Label1.AccessibleDescription"), String)
        Me.Label1.AccessibleName = CType(resources.GetObject("Label1.AccessibleName"), String)
        Me.Label1.Anchor = CType(resources.GetObject("Label1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = CType(resources.GetObject("Label1.AutoSize"), Boolean)
        Me.Label1.BackColor = System.Drawing.Color.LightBlue
        Me.Label1.Dock = CType(resources.GetObject("Label1.Dock"), System.Windows.Forms.DockStyle)
        Me.Label1.Enabled = CType(resources.GetObject("Label1.Enabled"), Boolean)
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Font = CType(resources.GetObject("Label1.Font"), System.Drawing.Font)
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Image = CType(resources.GetObject("Label1.Image"), System.Drawing.Image)
        Me.Label1.ImageAlign = CType(resources.GetObject("Label1.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Label1.ImageIndex = CType(resources.GetObject("Label1.ImageIndex"), Integer)
        Me.Label1.ImeMode = CType(resources.GetObject("Label1.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Label1.Location = CType(resources.GetObject("Label1.Location"), System.Drawing.Point)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = CType(resources.GetObject("Label1.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Label1.Size = CType(resources.GetObject("Label1.Size"), System.Drawing.Size)
        Me.Label1.TabIndex = CType(resources.GetObject("Label1.TabIndex"), Integer)
        Me.Label1.Text = resources.GetString("Label1.Text")
        Me.Label1.TextAlign = CType(resources.GetObject("Label1.TextAlign"), System.Drawing.ContentAlignment)
        Me.Label1.Visible = CType(resources.GetObject("Label1.Visible"), Boolean)
        '
        'BordoLatoUp
        '
        Me.BordoLatoUp.AccessibleDescription = CType(resources.GetObject("BordoLatoUp.AccessibleDescription"), String)
        Me.BordoLatoUp.AccessibleName = CType(resources.GetObject("BordoLatoUp.AccessibleName"), String)
        Me.BordoLatoUp.Anchor = CType(resources.GetObject("BordoLatoUp.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.BordoLatoUp.CheckState = CType(resources.GetObject("BordoLatoUp.CheckState"), System.Windows.Forms.CheckState)
        Me.BordoLatoUp.Dock = CType(resources.GetObject("BordoLatoUp.Dock"), System.Windows.Forms.DockStyle)
        Me.BordoLatoUp.Enabled = CType(resources.GetObject("BordoLatoUp.Enabled"), Boolean)
        Me.BordoLatoUp.ImeMode = CType(resources.GetObject("BordoLatoUp.ImeMode"), System.Windows.Forms.ImeMode)
        Me.BordoLatoUp.Location = CType(resources.GetObject("BordoLatoUp.Location"), System.Drawing.Point)
        Me.BordoLatoUp.Name = "BordoLatoUp"
        Me.BordoLatoUp.Properties.AllowFocused = CType(resources.GetObject("resource.AllowFocused"), Boolean)
        Me.BordoLatoUp.Properties.AllowGrayed = True
        Me.BordoLatoUp.Properties.AutoHeight = CType(resources.GetObject("resource.AutoHeight"), Boolean)
        Me.BordoLatoUp.Properties.Border3D = CType(resources.GetObject("resource.Border3D"), Boolean)
        Me.BordoLatoUp.Properties.BorderSides = CType(resources.GetObject("resource.BorderSides"), DorleMex.XtraEditors.Controls.BorderSide)
        Me.BordoLatoUp.Properties.BorderStyle = CType(resources.GetObject("resource.BorderStyle"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.BordoLatoUp.Properties.Caption = "Top"
        Me.BordoLatoUp.Properties.CheckAlign = CType(resources.GetObject("resource.CheckAlign"), DorleMex.XtraEditors.Controls.CheckAlignStyles)
        Me.BordoLatoUp.Properties.CheckStyle = CType(resources.GetObject("resource.CheckStyle"), DorleMex.XtraEditors.Controls.CheckStyles)
        Me.BordoLatoUp.Properties.Enabled = CType(resources.GetObject("resource.Enabled"), Boolean)
        Me.BordoLatoUp.Properties.FormatString = CType(resources.GetObject("resource.FormatString"), String)
        Me.BordoLatoUp.Properties.FullFocusRect = CType(resources.GetObject("resource.FullFocusRect"), Boolean)
        Me.BordoLatoUp.Properties.NullStyle = CType(resources.GetObject("resource.NullStyle"), DorleMex.XtraEditors.Controls.StyleIndeterminate)
        Me.BordoLatoUp.Properties.RadioGroupIndex = CType(resources.GetObject("resource.RadioGroupIndex"), Integer)
        Me.BordoLatoUp.Properties.ReadOnly = CType(resources.GetObject("resource.ReadOnly"), Boolean)
        Me.BordoLatoUp.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", CType(1023, DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.Color.WhiteSmoke, System.Drawing.SystemColors.WindowText)
        Me.BordoLatoUp.Properties.ValueChecked = resources.GetString("resource.ValueChecked")
        Me.BordoLatoUp.Properties.ValueGrayed = resources.GetObject("resource.ValueGrayed")
        Me.BordoLatoUp.Properties.ValueUnchecked = resources.GetString("resource.ValueUnchecked")
        Me.BordoLatoUp.Properties.XPThemeSupport = CType(resources.GetObject("resource.XPThemeSupport"), DorleMex.Utils.XPThemeSupport)
        Me.BordoLatoUp.RightToLeft = CType(resources.GetObject("BordoLatoUp.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.BordoLatoUp.Size = CType(resources.GetObject("BordoLatoUp.Size"), System.Drawing.Size)
        Me.BordoLatoUp.TabIndex = CType(resources.GetObject("BordoLatoUp.TabIndex"), Integer)
        Me.BordoLatoUp.Visible = CType(resources.GetObject("BordoLatoUp.Visible"), Boolean)
        '
        'BordoLatoDx
        '
        Me.BordoLatoDx.AccessibleDescription = CType(resources.GetObject("BordoLatoDx.AccessibleDescription"), String)
        Me.BordoLatoDx.AccessibleName = CType(resources.GetObject("BordoLatoDx.AccessibleName"), String)
        Me.BordoLatoDx.Anchor = CType(resources.GetObject("BordoLatoDx.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.BordoLatoDx.CheckState = CType(resources.GetObject("BordoLatoDx.CheckState"), System.Windows.Forms.CheckState)
        Me.BordoLatoDx.Dock = CType(resources.GetObject("BordoLatoDx.Dock"), System.Windows.Forms.DockStyle)
        Me.BordoLatoDx.Enabled = CType(resources.GetObject("BordoLatoDx.Enabled"), Boolean)
        Me.BordoLatoDx.ImeMode = CType(resources.GetObject("BordoLatoDx.ImeMode"), System.Windows.Forms.ImeMode)
        Me.BordoLatoDx.Location = CType(resources.GetObject("BordoLatoDx.Location"), System.Drawing.Point)
        Me.BordoLatoDx.Name = "BordoLatoDx"
        Me.BordoLatoDx.Properties.AllowFocused = CType(resources.GetObject("resource.AllowFocused1"), Boolean)
        Me.BordoLatoDx.Properties.AllowGrayed = True
        Me.BordoLatoDx.Properties.AutoHeight = CType(resources.GetObject("resource.AutoHeight1"), Boolean)
        Me.BordoLatoDx.Properties.Border3D = CType(resources.GetObject("resource.Border3D1"), Boolean)
        Me.BordoLatoDx.Properties.BorderSides = CType(resources.GetObject("resource.BorderSides1"), DorleMex.XtraEditors.Controls.BorderSide)
        Me.BordoLatoDx.Properties.BorderStyle = CType(resources.GetObject("resource.BorderStyle1"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.BordoLatoDx.Properties.Caption = "Right"
        Me.BordoLatoDx.Properties.CheckAlign = CType(resources.GetObject("resource.CheckAlign1"), DorleMex.XtraEditors.Controls.CheckAlignStyles)
        Me.BordoLatoDx.Properties.CheckStyle = CType(resources.GetObject("resource.CheckStyle1"), DorleMex.XtraEditors.Controls.CheckStyles)
        Me.BordoLatoDx.Properties.Enabled = CType(resources.GetObject("resource.Enabled1"), Boolean)
        Me.BordoLatoDx.Properties.FormatString = CType(resources.GetObject("resource.FormatString1"), String)
        Me.BordoLatoDx.Properties.FullFocusRect = CType(resources.GetObject("resource.FullFocusRect1"), Boolean)
        Me.BordoLatoDx.Properties.NullStyle = CType(resources.GetObject("resource.NullStyle1"), DorleMex.XtraEditors.Controls.StyleIndeterminate)
        Me.BordoLatoDx.Properties.RadioGroupIndex = CType(resources.GetObject("resource.RadioGroupIndex1"), Integer)
        Me.BordoLatoDx.Properties.ReadOnly = CType(resources.GetObject("resource.ReadOnly1"), Boolean)
        Me.BordoLatoDx.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", CType(1023, DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.Color.WhiteSmoke, System.Drawing.SystemColors.WindowText)
        Me.BordoLatoDx.Properties.ValueChecked = resources.GetString("resource.ValueChecked1")
        Me.BordoLatoDx.Properties.ValueGrayed = resources.GetObject("resource.ValueGrayed1")
        Me.BordoLatoDx.Properties.ValueUnchecked = resources.GetString("resource.ValueUnchecked1")
        Me.BordoLatoDx.Properties.XPThemeSupport = CType(resources.GetObject("resource.XPThemeSupport1"), DorleMex.Utils.XPThemeSupport)
        Me.BordoLatoDx.RightToLeft = CType(resources.GetObject("BordoLatoDx.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.BordoLatoDx.Size = CType(resources.GetObject("BordoLatoDx.Size"), System.Drawing.Size)
        Me.BordoLatoDx.TabIndex = CType(resources.GetObject("BordoLatoDx.TabIndex"), Integer)
        Me.BordoLatoDx.Visible = CType(resources.GetObject("BordoLatoDx.Visible"), Boolean)
        '
        'BordoLatoDw
        '
        Me.BordoLatoDw.AccessibleDescription = CType(resources.GetObject("BordoLatoDw.AccessibleDescription"), String)
        Me.BordoLatoDw.AccessibleName = CType(resources.GetObject("BordoLatoDw.AccessibleName"), String)
        Me.BordoLatoDw.Anchor = CType(resources.GetObject("BordoLatoDw.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.BordoLatoDw.CheckState = CType(resources.GetObject("BordoLatoDw.CheckState"), System.Windows.Forms.CheckState)
        Me.BordoLatoDw.Dock = CType(resources.GetObject("BordoLatoDw.Dock"), System.Windows.Forms.DockStyle)
        Me.BordoLatoDw.Enabled = CType(resources.GetObject("BordoLatoDw.Enabled"), Boolean)
        Me.BordoLatoDw.ImeMode = CType(resources.GetObject("BordoLatoDw.ImeMode"), System.Windows.Forms.ImeMode)
        Me.BordoLatoDw.Location = CType(resources.GetObject("BordoLatoDw.Location"), System.Drawing.Point)
        Me.BordoLatoDw.Name = "BordoLatoDw"
        Me.BordoLatoDw.Properties.AllowFocused = CType(resources.GetObject("resource.AllowFocused2"), Boolean)
        Me.BordoLatoDw.Properties.AllowGrayed = True
        Me.BordoLatoDw.Properties.AutoHeight = CType(resources.GetObject("resource.AutoHeight2"), Boolean)
        Me.BordoLatoDw.Properties.Border3D = CType(resources.GetObject("resource.Border3D2"), Boolean)
        Me.BordoLatoDw.Properties.BorderSides = CType(resources.GetObject("resource.BorderSides2"), DorleMex.XtraEditors.Controls.BorderSide)
        Me.BordoLatoDw.Properties.BorderStyle = CType(resources.GetObject("resource.BorderStyle2"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.BordoLatoDw.Properties.Caption = "Bottom"
        Me.BordoLatoDw.Properties.CheckAlign = CType(resources.GetObject("resource.CheckAlign2"), DorleMex.XtraEditors.Controls.CheckAlignStyles)
        Me.BordoLatoDw.Properties.CheckStyle = CType(resources.GetObject("resource.CheckStyle2"), DorleMex.XtraEditors.Controls.CheckStyles)
        Me.BordoLatoDw.Properties.Enabled = CType(resources.GetObject("resource.Enabled2"), Boolean)
        Me.BordoLatoDw.Properties.FormatString = CType(resources.GetObject("resource.FormatString2"), String)
        Me.BordoLatoDw.Properties.FullFocusRect = CType(resources.GetObject("resource.FullFocusRect2"), Boolean)
        Me.BordoLatoDw.Properties.NullStyle = CType(resources.GetObject("resource.NullStyle2"), DorleMex.XtraEditors.Controls.StyleIndeterminate)
        Me.BordoLatoDw.Properties.RadioGroupIndex = CType(resources.GetObject("resource.RadioGroupIndex2"), Integer)
        Me.BordoLatoDw.Properties.ReadOnly = CType(resources.GetObject("resource.ReadOnly2"), Boolean)
        Me.BordoLatoDw.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", CType(1023, DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.Color.WhiteSmoke, System.Drawing.SystemColors.WindowText)
        Me.BordoLatoDw.Properties.ValueChecked = resources.GetString("resource.ValueChecked2")
        Me.BordoLatoDw.Properties.ValueGrayed = resources.GetObject("resource.ValueGrayed2")
        Me.BordoLatoDw.Properties.ValueUnchecked = resources.GetString("resource.ValueUnchecked2")
        Me.BordoLatoDw.Properties.XPThemeSupport = CType(resources.GetObject("resource.XPThemeSupport2"), DorleMex.Utils.XPThemeSupport)
        Me.BordoLatoDw.RightToLeft = CType(resources.GetObject("BordoLatoDw.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.BordoLatoDw.Size = CType(resources.GetObject("BordoLatoDw.Size"), System.Drawing.Size)
        Me.BordoLatoDw.TabIndex = CType(resources.GetObject("BordoLatoDw.TabIndex"), Integer)
        Me.BordoLatoDw.Visible = CType(resources.GetObject("BordoLatoDw.Visible"), Boolean)
        '
        'BordoLatoSx
        '
        Me.BordoLatoSx.AccessibleDescription = CType(resources.GetObject("BordoLatoSx.AccessibleDescription"), String)
        Me.BordoLatoSx.AccessibleName = CType(resources.GetObject("BordoLatoSx.AccessibleName"), String)
        Me.BordoLatoSx.Anchor = CType(resources.GetObject("BordoLatoSx.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.BordoLatoSx.CheckState = CType(resources.GetObject("BordoLatoSx.CheckState"), System.Windows.Forms.CheckState)
        Me.BordoLatoSx.Dock = CType(resources.GetObject("BordoLatoSx.Dock"), System.Windows.Forms.DockStyle)
        Me.BordoLatoSx.Enabled = CType(resources.GetObject("BordoLatoSx.Enabled"), Boolean)
        Me.BordoLatoSx.ImeMode = CType(resources.GetObject("BordoLatoSx.ImeMode"), System.Windows.Forms.ImeMode)
        Me.BordoLatoSx.Location = CType(resources.GetObject("BordoLatoSx.Location"), System.Drawing.Point)
        Me.BordoLatoSx.Name = "BordoLatoSx"
        Me.BordoLatoSx.Properties.AllowFocused = CType(resources.GetObject("resource.AllowFocused3"), Boolean)
        Me.BordoLatoSx.Properties.AllowGrayed = True
        Me.BordoLatoSx.Properties.AutoHeight = CType(resources.GetObject("resource.AutoHeight3"), Boolean)
        Me.BordoLatoSx.Properties.Border3D = CType(resources.GetObject("resource.Border3D3"), Boolean)
        Me.BordoLatoSx.Properties.BorderSides = CType(resources.GetObject("resource.BorderSides3"), DorleMex.XtraEditors.Controls.BorderSide)
        Me.BordoLatoSx.Properties.BorderStyle = CType(resources.GetObject("resource.BorderStyle3"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.BordoLatoSx.Properties.Caption = "Sinistra"
        Me.BordoLatoSx.Properties.CheckAlign = CType(resources.GetObject("resource.CheckAlign3"), DorleMex.XtraEditors.Controls.CheckAlignStyles)
        Me.BordoLatoSx.Properties.CheckStyle = CType(resources.GetObject("resource.CheckStyle3"), DorleMex.XtraEditors.Controls.CheckStyles)
        Me.BordoLatoSx.Properties.Enabled = CType(resources.GetObject("resource.Enabled3"), Boolean)
        Me.BordoLatoSx.Properties.FormatString = CType(resources.GetObject("resource.FormatString3"), String)
        Me.BordoLatoSx.Properties.FullFocusRect = CType(resources.GetObject("resource.FullFocusRect3"), Boolean)
        Me.BordoLatoSx.Properties.NullStyle = CType(resources.GetObject("resource.NullStyle3"), DorleMex.XtraEditors.Controls.StyleIndeterminate)
        Me.BordoLatoSx.Properties.RadioGroupIndex = CType(resources.GetObject("resource.RadioGroupIndex3"), Integer)
        Me.BordoLatoSx.Properties.ReadOnly = CType(resources.GetObject("resource.ReadOnly3"), Boolean)
        Me.BordoLatoSx.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", CType(1023, DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.Color.WhiteSmoke, System.Drawing.SystemColors.WindowText)
        Me.BordoLatoSx.Properties.ValueChecked = resources.GetString("resource.ValueChecked3")
        Me.BordoLatoSx.Properties.ValueGrayed = resources.GetObject("resource.ValueGrayed3")
        Me.BordoLatoSx.Properties.ValueUnchecked = resources.GetString("resource.ValueUnchecked3")
        Me.BordoLatoSx.Properties.XPThemeSupport = CType(resources.GetObject("resource.XPThemeSupport3"), DorleMex.Utils.XPThemeSupport)
        Me.BordoLatoSx.RightToLeft = CType(resources.GetObject("BordoLatoSx.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.BordoLatoSx.Size = CType(resources.GetObject("BordoLatoSx.Size"), System.Drawing.Size)
        Me.BordoLatoSx.TabIndex = CType(resources.GetObject("BordoLatoSx.TabIndex"), Integer)
        Me.BordoLatoSx.Visible = CType(resources.GetObject("BordoLatoSx.Visible"), Boolean)
        '
        'GroupBox1
        '
        Me.GroupBox1.AccessibleDescription = CType(resources.GetObject("GroupBox1.AccessibleDescription"), String)
        Me.GroupBox1.AccessibleName = CType(resources.GetObject("GroupBox1.AccessibleName"), String)
        Me.GroupBox1.Anchor = CType(resources.GetObject("GroupBox1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.BackgroundImage = CType(resources.GetObject("GroupBox1.BackgroundImage"), System.Drawing.Image)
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
        'Allineamento
        '
        Me.Allineamento.AccessibleDescription = CType(resources.GetObject("Allineamento.AccessibleDescription"), String)
        Me.Allineamento.AccessibleName = CType(resources.GetObject("Allineamento.AccessibleName"), String)
        Me.Allineamento.Anchor = CType(resources.GetObject("Allineamento.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Allineamento.Dock = CType(resources.GetObject("Allineamento.Dock"), System.Windows.Forms.DockStyle)
        Me.Allineamento.Enabled = CType(resources.GetObject("Allineamento.Enabled"), Boolean)
        Me.Allineamento.ImeMode = CType(resources.GetObject("Allineamento.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Allineamento.Location = CType(resources.GetObject("Allineamento.Location"), System.Drawing.Point)
        Me.Allineamento.Name = "Allineamento"
        Me.Allineamento.Properties.ActionButtonIndex = CType(resources.GetObject("resource.ActionButtonIndex"), Integer)
        Me.Allineamento.Properties.AllowFocused = CType(resources.GetObject("resource.AllowFocused4"), Boolean)
        Me.Allineamento.Properties.AutoComplete = CType(resources.GetObject("resource.AutoComplete"), Boolean)
        Me.Allineamento.Properties.AutoHeight = CType(resources.GetObject("resource.AutoHeight4"), Boolean)
        Me.Allineamento.Properties.AutoSearchColumnIndex = CType(resources.GetObject("resource.AutoSearchColumnIndex"), Integer)
        Me.Allineamento.Properties.BorderSides = CType(resources.GetObject("resource.BorderSides4"), DorleMex.XtraEditors.Controls.BorderSide)
        Me.Allineamento.Properties.BorderStyle = CType(resources.GetObject("resource.BorderStyle4"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.Allineamento.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.Allineamento.Properties.ButtonsBorderStyle = CType(resources.GetObject("resource.ButtonsBorderStyle"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.Allineamento.Properties.CaseSensitiveSearch = CType(resources.GetObject("resource.CaseSensitiveSearch"), Boolean)
        Me.Allineamento.Properties.CharacterCasing = CType(resources.GetObject("resource.CharacterCasing"), System.Windows.Forms.CharacterCasing)
        Me.Allineamento.Properties.CloseUpKey = CType(resources.GetObject("resource.CloseUpKey"), System.Windows.Forms.Keys)
        Me.Allineamento.Properties.DropDownRows = CType(resources.GetObject("resource.DropDownRows"), Integer)
        Me.Allineamento.Properties.Enabled = CType(resources.GetObject("resource.Enabled4"), Boolean)
        Me.Allineamento.Properties.FormatString = CType(resources.GetObject("resource.FormatString4"), String)
        Me.Allineamento.Properties.HideSelection = CType(resources.GetObject("resource.HideSelection"), Boolean)
        Me.Allineamento.Properties.HotTrackRows = CType(resources.GetObject("resource.HotTrackRows"), Boolean)
        Me.Allineamento.Properties.ImmediatePopup = CType(resources.GetObject("resource.ImmediatePopup"), Boolean)
        Me.Allineamento.Properties.MaskData.BeepOnError = CType(resources.GetObject("resource.BeepOnError"), Boolean)
        Me.Allineamento.Properties.MaskData.Blank = resources.GetString("resource.Blank")
        Me.Allineamento.Properties.MaskData.EditMask = resources.GetString("resource.EditMask")
        Me.Allineamento.Properties.MaskData.IgnoreMaskBlank = CType(resources.GetObject("resource.IgnoreMaskBlank"), Boolean)
        Me.Allineamento.Properties.MaskData.MaskType = CType(resources.GetObject("resource.MaskType"), DorleMex.XtraEditors.Controls.MaskType)
        Me.Allineamento.Properties.MaskData.SaveLiteral = CType(resources.GetObject("resource.SaveLiteral"), Boolean)
        Me.Allineamento.Properties.MaxLength = CType(resources.GetObject("resource.MaxLength"), Integer)
        Me.Allineamento.Properties.NullString = resources.GetString("resource.NullString")
        Me.Allineamento.Properties.PopupBorderStyle = CType(resources.GetObject("resource.PopupBorderStyle"), DorleMex.XtraEditors.Controls.PopupBorderStyles)
        Me.Allineamento.Properties.PopupControlsBorderStyle = CType(resources.GetObject("resource.PopupControlsBorderStyle"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.Allineamento.Properties.PopupWidth = CType(resources.GetObject("resource.PopupWidth"), Integer)
        Me.Allineamento.Properties.ReadOnly = CType(resources.GetObject("resource.ReadOnly4"), Boolean)
        Me.Allineamento.Properties.ShowDropDown = CType(resources.GetObject("resource.ShowDropDown"), DorleMex.XtraEditors.Controls.ShowDropDown)
        Me.Allineamento.Properties.ShowFooter = CType(resources.GetObject("resource.ShowFooter"), Boolean)
        Me.Allineamento.Properties.ShowHeader = CType(resources.GetObject("resource.ShowHeader"), Boolean)
        Me.Allineamento.Properties.ShowLines = CType(resources.GetObject("resource.ShowLines"), Boolean)
        Me.Allineamento.Properties.ShowPopupShadow = CType(resources.GetObject("resource.ShowPopupShadow"), Boolean)
        Me.Allineamento.Properties.Sizeable = CType(resources.GetObject("resource.Sizeable"), Boolean)
        Me.Allineamento.Properties.SyncButtonsBorderStyleWithPopupControls = CType(resources.GetObject("resource.SyncButtonsBorderStyleWithPopupControls"), Boolean)
        Me.Allineamento.Properties.TextEditStyle = CType(resources.GetObject("resource.TextEditStyle"), DorleMex.XtraEditors.Controls.TextEditStyles)
        Me.Allineamento.Properties.ThrowExceptionOnInvalidLookUpEditValueType = CType(resources.GetObject("resource.ThrowExceptionOnInvalidLookUpEditValueType"), Boolean)
        Me.Allineamento.Properties.XPThemeSupport = CType(resources.GetObject("resource.XPThemeSupport4"), DorleMex.Utils.XPThemeSupport)
        Me.Allineamento.RightToLeft = CType(resources.GetObject("Allineamento.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Allineamento.Size = CType(resources.GetObject("Allineamento.Size"), System.Drawing.Size)
        Me.Allineamento.TabIndex = CType(resources.GetObject("Allineamento.TabIndex"), Integer)
        Me.Allineamento.TabStop = CType(resources.GetObject("Allineamento.TabStop"), Boolean)
        Me.Allineamento.Visible = CType(resources.GetObject("Allineamento.Visible"), Boolean)
        '
        'LAllineamento
        '
        Me.LAllineamento.AccessibleDescription = CType(resources.GetObject("LAllineamento.AccessibleDescription"), String)
        Me.LAllineamento.AccessibleName = CType(resources.GetObject("LAllineamento.AccessibleName"), String)
        Me.LAllineamento.Anchor = CType(resources.GetObject("LAllineamento.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.LAllineamento.AutoSize = CType(resources.GetObject("LAllineamento.AutoSize"), Boolean)
        Me.LAllineamento.BackColor = System.Drawing.Color.LightBlue
        Me.LAllineamento.Dock = CType(resources.GetObject("LAllineamento.Dock"), System.Windows.Forms.DockStyle)
        Me.LAllineamento.Enabled = CType(resources.GetObject("LAllineamento.Enabled"), Boolean)
        Me.LAllineamento.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LAllineamento.Font = CType(resources.GetObject("LAllineamento.Font"), System.Drawing.Font)
        Me.LAllineamento.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LAllineamento.Image = CType(resources.GetObject("LAllineamento.Image"), System.Drawing.Image)
        Me.LAllineamento.ImageAlign = CType(resources.GetObject("LAllineamento.ImageAlign"), System.Drawing.ContentAlignment)
        Me.LAllineamento.ImageIndex = CType(resources.GetObject("LAllineamento.ImageIndex"), Integer)
        Me.LAllineamento.ImeMode = CType(resources.GetObject("LAllineamento.ImeMode"), System.Windows.Forms.ImeMode)
        Me.LAllineamento.Location = CType(resources.GetObject("LAllineamento.Location"), System.Drawing.Point)
        Me.LAllineamento.Name = "LAllineamento"
        Me.LAllineamento.RightToLeft = CType(resources.GetObject("LAllineamento.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.LAllineamento.Size = CType(resources.GetObject("LAllineamento.Size"), System.Drawing.Size)
        Me.LAllineamento.TabIndex = CType(resources.GetObject("LAllineamento.TabIndex"), Integer)
        Me.LAllineamento.Text = resources.GetString("LAllineamento.Text")
        Me.LAllineamento.TextAlign = CType(resources.GetObject("LAllineamento.TextAlign"), System.Drawing.ContentAlignment)
        Me.LAllineamento.Visible = CType(resources.GetObject("LAllineamento.Visible"), Boolean)
        '
        'Stile
        '
        Me.Stile.AccessibleDescription = CType(resources.GetObject("Stile.AccessibleDescription"), String)
        Me.Stile.AccessibleName = CType(resources.GetObject("Stile.AccessibleName"), String)
        Me.Stile.Anchor = CType(resources.GetObject("Stile.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Stile.Dock = CType(resources.GetObject("Stile.Dock"), System.Windows.Forms.DockStyle)
        Me.Stile.Enabled = CType(resources.GetObject("Stile.Enabled"), Boolean)
        Me.Stile.ImeMode = CType(resources.GetObject("Stile.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Stile.Location = CType(resources.GetObject("Stile.Location"), System.Drawing.Point)
        Me.Stile.Name = "Stile"
        Me.Stile.Properties.ActionButtonIndex = CType(resources.GetObject("resource.ActionButtonIndex1"), Integer)
        Me.Stile.Properties.AllowFocused = CType(resources.GetObject("resource.AllowFocused5"), Boolean)
        Me.Stile.Properties.AutoComplete = CType(resources.GetObject("resource.AutoComplete1"), Boolean)
        Me.Stile.Properties.AutoHeight = CType(resources.GetObject("resource.AutoHeight5"), Boolean)
        Me.Stile.Properties.AutoSearchColumnIndex = CType(resources.GetObject("resource.AutoSearchColumnIndex1"), Integer)
        Me.Stile.Properties.BorderSides = CType(resources.GetObject("resource.BorderSides5"), DorleMex.XtraEditors.Controls.BorderSide)
        Me.Stile.Properties.BorderStyle = CType(resources.GetObject("resource.BorderStyle5"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.Stile.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.Stile.Properties.ButtonsBorderStyle = CType(resources.GetObject("resource.ButtonsBorderStyle1"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.Stile.Properties.CaseSensitiveSearch = CType(resources.GetObject("resource.CaseSensitiveSearch1"), Boolean)
        Me.Stile.Properties.CharacterCasing = CType(resources.GetObject("resource.CharacterCasing1"), System.Windows.Forms.CharacterCasing)
        Me.Stile.Properties.CloseUpKey = CType(resources.GetObject("resource.CloseUpKey1"), System.Windows.Forms.Keys)
        Me.Stile.Properties.DropDownRows = CType(resources.GetObject("resource.DropDownRows1"), Integer)
        Me.Stile.Properties.Enabled = CType(resources.GetObject("resource.Enabled5"), Boolean)
        Me.Stile.Properties.FormatString = CType(resources.GetObject("resource.FormatString5"), String)
        Me.Stile.Properties.HideSelection = CType(resources.GetObject("resource.HideSelection1"), Boolean)
        Me.Stile.Properties.HotTrackRows = CType(resources.GetObject("resource.HotTrackRows1"), Boolean)
        Me.Stile.Properties.ImmediatePopup = CType(resources.GetObject("resource.ImmediatePopup1"), Boolean)
        Me.Stile.Properties.MaskData.BeepOnError = CType(resources.GetObject("resource.BeepOnError1"), Boolean)
        Me.Stile.Properties.MaskData.Blank = resources.GetString("resource.Blank1")
        Me.Stile.Properties.MaskData.EditMask = resources.GetString("resource.EditMask1")
        Me.Stile.Properties.MaskData.IgnoreMaskBlank = CType(resources.GetObject("resource.IgnoreMaskBlank1"), Boolean)
        Me.Stile.Properties.MaskData.MaskType = CType(resources.GetObject("resource.MaskType1"), DorleMex.XtraEditors.Controls.MaskType)
        Me.Stile.Properties.MaskData.SaveLiteral = CType(resources.GetObject("resource.SaveLiteral1"), Boolean)
        Me.Stile.Properties.MaxLength = CType(resources.GetObject("resource.MaxLength1"), Integer)
        Me.Stile.Properties.NullString = resources.GetString("resource.NullString1")
        Me.Stile.Properties.PopupBorderStyle = CType(resources.GetObject("resource.PopupBorderStyle1"), DorleMex.XtraEditors.Controls.PopupBorderStyles)
        Me.Stile.Properties.PopupControlsBorderStyle = CType(resources.GetObject("resource.PopupControlsBorderStyle1"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.Stile.Properties.PopupWidth = CType(resources.GetObject("resource.PopupWidth1"), Integer)
        Me.Stile.Properties.ReadOnly = CType(resources.GetObject("resource.ReadOnly5"), Boolean)
        Me.Stile.Properties.ShowDropDown = CType(resources.GetObject("resource.ShowDropDown1"), DorleMex.XtraEditors.Controls.ShowDropDown)
        Me.Stile.Properties.ShowFooter = CType(resources.GetObject("resource.ShowFooter1"), Boolean)
        Me.Stile.Properties.ShowHeader = CType(resources.GetObject("resource.ShowHeader1"), Boolean)
        Me.Stile.Properties.ShowLines = CType(resources.GetObject("resource.ShowLines1"), Boolean)
        Me.Stile.Properties.ShowPopupShadow = CType(resources.GetObject("resource.ShowPopupShadow1"), Boolean)
        Me.Stile.Properties.Sizeable = CType(resources.GetObject("resource.Sizeable1"), Boolean)
        Me.Stile.Properties.SyncButtonsBorderStyleWithPopupControls = CType(resources.GetObject("resource.SyncButtonsBorderStyleWithPopupControls1"), Boolean)
        Me.Stile.Properties.TextEditStyle = CType(resources.GetObject("resource.TextEditStyle1"), DorleMex.XtraEditors.Controls.TextEditStyles)
        Me.Stile.Properties.ThrowExceptionOnInvalidLookUpEditValueType = CType(resources.GetObject("resource.ThrowExceptionOnInvalidLookUpEditValueType1"), Boolean)
        Me.Stile.Properties.XPThemeSupport = CType(resources.GetObject("resource.XPThemeSupport5"), DorleMex.Utils.XPThemeSupport)
        Me.Stile.RightToLeft = CType(resources.GetObject("Stile.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Stile.Size = CType(resources.GetObject("Stile.Size"), System.Drawing.Size)
        Me.Stile.TabIndex = CType(resources.GetObject("Stile.TabIndex"), Integer)
        Me.Stile.TabStop = CType(resources.GetObject("Stile.TabStop"), Boolean)
        Me.Stile.Visible = CType(resources.GetObject("Stile.Visible"), Boolean)
        '
        'LStile
        '
        Me.LStile.AccessibleDescription = CType(resources.GetObject("LStile.AccessibleDescription"), String)
        Me.LStile.AccessibleName = CType(resources.GetObject("LStile.AccessibleName"), String)
        Me.LStile.Anchor = CType(resources.GetObject("LStile.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.LStile.AutoSize = CType(resources.GetObject("LStile.AutoSize"), Boolean)
        Me.LStile.BackColor = System.Drawing.Color.LightBlue
        Me.LStile.Dock = CType(resources.GetObject("LStile.Dock"), System.Windows.Forms.DockStyle)
        Me.LStile.Enabled = CType(resources.GetObject("LStile.Enabled"), Boolean)
        Me.LStile.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LStile.Font = CType(resources.GetObject("LStile.Font"), System.Drawing.Font)
        Me.LStile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LStile.Image = CType(resources.GetObject("LStile.Image"), System.Drawing.Image)
        Me.LStile.ImageAlign = CType(resources.GetObject("LStile.ImageAlign"), System.Drawing.ContentAlignment)
        Me.LStile.ImageIndex = CType(resources.GetObject("LStile.ImageIndex"), Integer)
        Me.LStile.ImeMode = CType(resources.GetObject("LStile.ImeMode"), System.Windows.Forms.ImeMode)
        Me.LStile.Location = CType(resources.GetObject("LStile.Location"), System.Drawing.Point)
        Me.LStile.Name = "LStile"
        Me.LStile.RightToLeft = CType(resources.GetObject("LStile.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.LStile.Size = CType(resources.GetObject("LStile.Size"), System.Drawing.Size)
        Me.LStile.TabIndex = CType(resources.GetObject("LStile.TabIndex"), Integer)
        Me.LStile.Text = resources.GetString("LStile.Text")
        Me.LStile.TextAlign = CType(resources.GetObject("LStile.TextAlign"), System.Drawing.ContentAlignment)
        Me.LStile.Visible = CType(resources.GetObject("LStile.Visible"), Boolean)
        '
        'Formula
        '
        Me.Formula.AccessibleDescription = CType(resources.GetObject("Formula.AccessibleDescription"), String)
        Me.Formula.AccessibleName = CType(resources.GetObject("Formula.AccessibleName"), String)
        Me.Formula.Anchor = CType(resources.GetObject("Formula.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Formula.Dock = CType(resources.GetObject("Formula.Dock"), System.Windows.Forms.DockStyle)
        Me.Formula.Enabled = CType(resources.GetObject("Formula.Enabled"), Boolean)
        Me.Formula.ImeMode = CType(resources.GetObject("Formula.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Formula.Location = CType(resources.GetObject("Formula.Location"), System.Drawing.Point)
        Me.Formula.Name = "Formula"
        Me.Formula.Properties.AcceptsReturn = CType(resources.GetObject("resource.AcceptsReturn"), Boolean)
        Me.Formula.Properties.AcceptsTab = CType(resources.GetObject("resource.AcceptsTab"), Boolean)
        Me.Formula.Properties.AllowFocused = CType(resources.GetObject("resource.AllowFocused6"), Boolean)
        Me.Formula.Properties.BorderSides = CType(resources.GetObject("resource.BorderSides6"), DorleMex.XtraEditors.Controls.BorderSide)
        Me.Formula.Properties.BorderStyle = CType(resources.GetObject("resource.BorderStyle6"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.Formula.Properties.CharacterCasing = CType(resources.GetObject("resource.CharacterCasing2"), System.Windows.Forms.CharacterCasing)
        Me.Formula.Properties.Enabled = CType(resources.GetObject("resource.Enabled6"), Boolean)
        Me.Formula.Properties.FormatString = CType(resources.GetObject("resource.FormatString6"), String)
        Me.Formula.Properties.HideSelection = CType(resources.GetObject("resource.HideSelection2"), Boolean)
        Me.Formula.Properties.LinesCount = CType(resources.GetObject("resource.LinesCount"), Integer)
        Me.Formula.Properties.MaxLength = CType(resources.GetObject("resource.MaxLength2"), Integer)
        Me.Formula.Properties.ReadOnly = CType(resources.GetObject("resource.ReadOnly6"), Boolean)
        Me.Formula.Properties.ScrollBars = CType(resources.GetObject("resource.ScrollBars"), System.Windows.Forms.ScrollBars)
        Me.Formula.Properties.TextEditStyle = CType(resources.GetObject("resource.TextEditStyle2"), DorleMex.XtraEditors.Controls.TextEditStyles)
        Me.Formula.Properties.WordWrap = CType(resources.GetObject("resource.WordWrap"), Boolean)
        Me.Formula.Properties.XPThemeSupport = CType(resources.GetObject("resource.XPThemeSupport6"), DorleMex.Utils.XPThemeSupport)
        Me.Formula.RightToLeft = CType(resources.GetObject("Formula.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Formula.Size = CType(resources.GetObject("Formula.Size"), System.Drawing.Size)
        Me.Formula.TabIndex = CType(resources.GetObject("Formula.TabIndex"), Integer)
        Me.Formula.TabStop = CType(resources.GetObject("Formula.TabStop"), Boolean)
        Me.Formula.Text = resources.GetString("Formula.Text")
        Me.Formula.Visible = CType(resources.GetObject("Formula.Visible"), Boolean)
        '
        'LFormula
        '
        Me.LFormula.AccessibleDescription = CType(resources.GetObject("LFormula.AccessibleDescription"), String)
        Me.LFormula.AccessibleName = CType(resources.GetObject("LFormula.AccessibleName"), String)
        Me.LFormula.Anchor = CType(resources.GetObject("LFormula.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.LFormula.AutoSize = CType(resources.GetObject("LFormula.AutoSize"), Boolean)
        Me.LFormula.BackColor = System.Drawing.Color.LightBlue
        Me.LFormula.Dock = CType(resources.GetObject("LFormula.Dock"), System.Windows.Forms.DockStyle)
        Me.LFormula.Enabled = CType(resources.GetObject("LFormula.Enabled"), Boolean)
        Me.LFormula.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LFormula.Font = CType(resources.GetObject("LFormula.Font"), System.Drawing.Font)
        Me.LFormula.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LFormula.Image = CType(resources.GetObject("LFormula.Image"), System.Drawing.Image)
        Me.LFormula.ImageAlign = CType(resources.GetObject("LFormula.ImageAlign"), System.Drawing.ContentAlignment)
        Me.LFormula.ImageIndex = CType(resources.GetObject("LFormula.ImageIndex"), Integer)
        Me.LFormula.ImeMode = CType(resources.GetObject("LFormula.ImeMode"), System.Windows.Forms.ImeMode)
        Me.LFormula.Location = CType(resources.GetObject("LFormula.Location"), System.Drawing.Point)
        Me.LFormula.Name = "LFormula"
        Me.LFormula.RightToLeft = CType(resources.GetObject("LFormula.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.LFormula.Size = CType(resources.GetObject("LFormula.Size"), System.Drawing.Size)
        Me.LFormula.TabIndex = CType(resources.GetObject("LFormula.TabIndex"), Integer)
        Me.LFormula.Text = resources.GetString("LFormula.Text")
        Me.LFormula.TextAlign = CType(resources.GetObject("LFormula.TextAlign"), System.Drawing.ContentAlignment)
        Me.LFormula.Visible = CType(resources.GetObject("LFormula.Visible"), Boolean)
        '
        'TipoContenuto
        '
        Me.TipoContenuto.AccessibleDescription = CType(resources.GetObject("TipoContenuto.AccessibleDescription"), String)
        Me.TipoContenuto.AccessibleName = CType(resources.GetObject("TipoContenuto.AccessibleName"), String)
        Me.TipoContenuto.Anchor = CType(resources.GetObject("TipoContenuto.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.TipoContenuto.Dock = CType(resources.GetObject("TipoContenuto.Dock"), System.Windows.Forms.DockStyle)
        Me.TipoContenuto.Enabled = CType(resources.GetObject("TipoContenuto.Enabled"), Boolean)
        Me.TipoContenuto.ImeMode = CType(resources.GetObject("TipoContenuto.ImeMode"), System.Windows.Forms.ImeMode)
        Me.TipoContenuto.Location = CType(resources.GetObject("TipoContenuto.Location"), System.Drawing.Point)
        Me.TipoContenuto.Name = "TipoContenuto"
        Me.TipoContenuto.Properties.ActionButtonIndex = CType(resources.GetObject("resource.ActionButtonIndex2"), Integer)
        Me.TipoContenuto.Properties.AllowFocused = CType(resources.GetObject("resource.AllowFocused7"), Boolean)
        Me.TipoContenuto.Properties.AutoComplete = CType(resources.GetObject("resource.AutoComplete2"), Boolean)
        Me.TipoContenuto.Properties.AutoHeight = CType(resources.GetObject("resource.AutoHeight6"), Boolean)
        Me.TipoContenuto.Properties.AutoSearchColumnIndex = CType(resources.GetObject("resource.AutoSearchColumnIndex2"), Integer)
        Me.TipoContenuto.Properties.BorderSides = CType(resources.GetObject("resource.BorderSides7"), DorleMex.XtraEditors.Controls.BorderSide)
        Me.TipoContenuto.Properties.BorderStyle = CType(resources.GetObject("resource.BorderStyle7"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.TipoContenuto.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.TipoContenuto.Properties.ButtonsBorderStyle = CType(resources.GetObject("resource.ButtonsBorderStyle2"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.TipoContenuto.Properties.CaseSensitiveSearch = CType(resources.GetObject("resource.CaseSensitiveSearch2"), Boolean)
        Me.TipoContenuto.Properties.CharacterCasing = CType(resources.GetObject("resource.CharacterCasing3"), System.Windows.Forms.CharacterCasing)
        Me.TipoContenuto.Properties.CloseUpKey = CType(resources.GetObject("resource.CloseUpKey2"), System.Windows.Forms.Keys)
        Me.TipoContenuto.Properties.DropDownRows = CType(resources.GetObject("resource.DropDownRows2"), Integer)
        Me.TipoContenuto.Properties.Enabled = CType(resources.GetObject("resource.Enabled7"), Boolean)
        Me.TipoContenuto.Properties.FormatString = CType(resources.GetObject("resource.FormatString7"), String)
        Me.TipoContenuto.Properties.HideSelection = CType(resources.GetObject("resource.HideSelection3"), Boolean)
        Me.TipoContenuto.Properties.HotTrackRows = CType(resources.GetObject("resource.HotTrackRows2"), Boolean)
        Me.TipoContenuto.Properties.ImmediatePopup = CType(resources.GetObject("resource.ImmediatePopup2"), Boolean)
        Me.TipoContenuto.Properties.MaskData.BeepOnError = CType(resources.GetObject("resource.BeepOnError2"), Boolean)
        Me.TipoContenuto.Properties.MaskData.Blank = resources.GetString("resource.Blank2")
        Me.TipoContenuto.Properties.MaskData.EditMask = resources.GetString("resource.EditMask2")
        Me.TipoContenuto.Properties.MaskData.IgnoreMaskBlank = CType(resources.GetObject("resource.IgnoreMaskBlank2"), Boolean)
        Me.TipoContenuto.Properties.MaskData.MaskType = CType(resources.GetObject("resource.MaskType2"), DorleMex.XtraEditors.Controls.MaskType)
        Me.TipoContenuto.Properties.MaskData.SaveLiteral = CType(resources.GetObject("resource.SaveLiteral2"), Boolean)
        Me.TipoContenuto.Properties.MaxLength = CType(resources.GetObject("resource.MaxLength3"), Integer)
        Me.TipoContenuto.Properties.NullString = resources.GetString("resource.NullString2")
        Me.TipoContenuto.Properties.PopupBorderStyle = CType(resources.GetObject("resource.PopupBorderStyle2"), DorleMex.XtraEditors.Controls.PopupBorderStyles)
        Me.TipoContenuto.Properties.PopupControlsBorderStyle = CType(resources.GetObject("resource.PopupControlsBorderStyle2"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.TipoContenuto.Properties.PopupWidth = CType(resources.GetObject("resource.PopupWidth2"), Integer)
        Me.TipoContenuto.Properties.ReadOnly = CType(resources.GetObject("resource.ReadOnly7"), Boolean)
        Me.TipoContenuto.Properties.ShowDropDown = CType(resources.GetObject("resource.ShowDropDown2"), DorleMex.XtraEditors.Controls.ShowDropDown)
        Me.TipoContenuto.Properties.ShowFooter = CType(resources.GetObject("resource.ShowFooter2"), Boolean)
        Me.TipoContenuto.Properties.ShowHeader = CType(resources.GetObject("resource.ShowHeader2"), Boolean)
        Me.TipoContenuto.Properties.ShowLines = CType(resources.GetObject("resource.ShowLines2"), Boolean)
        Me.TipoContenuto.Properties.ShowPopupShadow = CType(resources.GetObject("resource.ShowPopupShadow2"), Boolean)
        Me.TipoContenuto.Properties.Sizeable = CType(resources.GetObject("resource.Sizeable2"), Boolean)
        Me.TipoContenuto.Properties.SyncButtonsBorderStyleWithPopupControls = CType(resources.GetObject("resource.SyncButtonsBorderStyleWithPopupControls2"), Boolean)
        Me.TipoContenuto.Properties.TextEditStyle = CType(resources.GetObject("resource.TextEditStyle3"), DorleMex.XtraEditors.Controls.TextEditStyles)
        Me.TipoContenuto.Properties.ThrowExceptionOnInvalidLookUpEditValueType = CType(resources.GetObject("resource.ThrowExceptionOnInvalidLookUpEditValueType2"), Boolean)
        Me.TipoContenuto.Properties.XPThemeSupport = CType(resources.GetObject("resource.XPThemeSupport7"), DorleMex.Utils.XPThemeSupport)
        Me.TipoContenuto.RightToLeft = CType(resources.GetObject("TipoContenuto.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.TipoContenuto.Size = CType(resources.GetObject("TipoContenuto.Size"), System.Drawing.Size)
        Me.TipoContenuto.TabIndex = CType(resources.GetObject("TipoContenuto.TabIndex"), Integer)
        Me.TipoContenuto.TabStop = CType(resources.GetObject("TipoContenuto.TabStop"), Boolean)
        Me.TipoContenuto.Visible = CType(resources.GetObject("TipoContenuto.Visible"), Boolean)
        '
        'LTipoContenuto
        '
        Me.LTipoContenuto.AccessibleDescription = CType(resources.GetObject("LTipoContenuto.AccessibleDescription"), String)
        Me.LTipoContenuto.AccessibleName = CType(resources.GetObject("LTipoContenuto.AccessibleName"), String)
        Me.LTipoContenuto.Anchor = CType(resources.GetObject("LTipoContenuto.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.LTipoContenuto.AutoSize = CType(resources.GetObject("LTipoContenuto.AutoSize"), Boolean)
        Me.LTipoContenuto.BackColor = System.Drawing.Color.LightBlue
        Me.LTipoContenuto.Dock = CType(resources.GetObject("LTipoContenuto.Dock"), System.Windows.Forms.DockStyle)
        Me.LTipoContenuto.Enabled = CType(resources.GetObject("LTipoContenuto.Enabled"), Boolean)
        Me.LTipoContenuto.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LTipoContenuto.Font = CType(resources.GetObject("LTipoContenuto.Font"), System.Drawing.Font)
        Me.LTipoContenuto.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LTipoContenuto.Image = CType(resources.GetObject("LTipoContenuto.Image"), System.Drawing.Image)
        Me.LTipoContenuto.ImageAlign = CType(resources.GetObject("LTipoContenuto.ImageAlign"), System.Drawing.ContentAlignment)
        Me.LTipoContenuto.ImageIndex = CType(resources.GetObject("LTipoContenuto.ImageIndex"), Integer)
        Me.LTipoContenuto.ImeMode = CType(resources.GetObject("LTipoContenuto.ImeMode"), System.Windows.Forms.ImeMode)
        Me.LTipoContenuto.Location = CType(resources.GetObject("LTipoContenuto.Location"), System.Drawing.Point)
        Me.LTipoContenuto.Name = "LTipoContenuto"
        Me.LTipoContenuto.RightToLeft = CType(resources.GetObject("LTipoContenuto.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.LTipoContenuto.Size = CType(resources.GetObject("LTipoContenuto.Size"), System.Drawing.Size)
        Me.LTipoContenuto.TabIndex = CType(resources.GetObject("LTipoContenuto.TabIndex"), Integer)
        Me.LTipoContenuto.Text = resources.GetString("LTipoContenuto.Text")
        Me.LTipoContenuto.TextAlign = CType(resources.GetObject("LTipoContenuto.TextAlign"), System.Drawing.ContentAlignment)
        Me.LTipoContenuto.Visible = CType(resources.GetObject("LTipoContenuto.Visible"), Boolean)
        '
        'Label2
        '
        Me.Label2.AccessibleDescription = CType(resources.GetObject("Label2.AccessibleDescription"), String)
        Me.Label2.AccessibleName = CType(resources.GetObject("Label2.AccessibleName"), String)
        Me.Label2.Anchor = CType(resources.GetObject("Label2.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = CType(resources.GetObject("Label2.AutoSize"), Boolean)
        Me.Label2.BackColor = System.Drawing.Color.LightBlue
        Me.Label2.Dock = CType(resources.GetObject("Label2.Dock"), System.Windows.Forms.DockStyle)
        Me.Label2.Enabled = CType(resources.GetObject("Label2.Enabled"), Boolean)
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.Font = CType(resources.GetObject("Label2.Font"), System.Drawing.Font)
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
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
        'Posizione
        '
        Me.Posizione.AccessibleDescription = CType(resources.GetObject("Posizione.AccessibleDescription"), String)
        Me.Posizione.AccessibleName = CType(resources.GetObject("Posizione.AccessibleName"), String)
        Me.Posizione.Anchor = CType(resources.GetObject("Posizione.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Posizione.Dock = CType(resources.GetObject("Posizione.Dock"), System.Windows.Forms.DockStyle)
        Me.Posizione.Enabled = CType(resources.GetObject("Posizione.Enabled"), Boolean)
        Me.Posizione.ImeMode = CType(resources.GetObject("Posizione.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Posizione.Location = CType(resources.GetObject("Posizione.Location"), System.Drawing.Point)
        Me.Posizione.Name = "Posizione"
        Me.Posizione.Properties.AllowFocused = CType(resources.GetObject("resource.AllowFocused8"), Boolean)
        Me.Posizione.Properties.AutoHeight = CType(resources.GetObject("resource.AutoHeight7"), Boolean)
        Me.Posizione.Properties.BorderSides = CType(resources.GetObject("resource.BorderSides8"), DorleMex.XtraEditors.Controls.BorderSide)
        Me.Posizione.Properties.BorderStyle = CType(resources.GetObject("resource.BorderStyle8"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.Posizione.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton)
        Me.Posizione.Properties.ButtonsBorderStyle = CType(resources.GetObject("resource.ButtonsBorderStyle3"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.Posizione.Properties.CharacterCasing = CType(resources.GetObject("resource.CharacterCasing4"), System.Windows.Forms.CharacterCasing)
        Me.Posizione.Properties.Enabled = CType(resources.GetObject("resource.Enabled8"), Boolean)
        Me.Posizione.Properties.FormatString = CType(resources.GetObject("resource.FormatString8"), String)
        Me.Posizione.Properties.HideSelection = CType(resources.GetObject("resource.HideSelection4"), Boolean)
        Me.Posizione.Properties.IsFloatValue = CType(resources.GetObject("resource.IsFloatValue"), Boolean)
        Me.Posizione.Properties.MaxLength = CType(resources.GetObject("resource.MaxLength4"), Integer)
        Me.Posizione.Properties.ReadOnly = CType(resources.GetObject("resource.ReadOnly8"), Boolean)
        Me.Posizione.Properties.SpinButtonIndex = CType(resources.GetObject("resource.SpinButtonIndex"), Integer)
        Me.Posizione.Properties.SpinStyle = CType(resources.GetObject("resource.SpinStyle"), DorleMex.XtraEditors.Controls.SpinStyles)
        Me.Posizione.Properties.TextEditStyle = CType(resources.GetObject("resource.TextEditStyle4"), DorleMex.XtraEditors.Controls.TextEditStyles)
        Me.Posizione.Properties.UseCtrlIncrement = CType(resources.GetObject("resource.UseCtrlIncrement"), Boolean)
        Me.Posizione.Properties.XPThemeSupport = CType(resources.GetObject("resource.XPThemeSupport8"), DorleMex.Utils.XPThemeSupport)
        Me.Posizione.RightToLeft = CType(resources.GetObject("Posizione.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Posizione.Size = CType(resources.GetObject("Posizione.Size"), System.Drawing.Size)
        Me.Posizione.TabIndex = CType(resources.GetObject("Posizione.TabIndex"), Integer)
        Me.Posizione.TabStop = CType(resources.GetObject("Posizione.TabStop"), Boolean)
        Me.Posizione.Text = resources.GetString("Posizione.Text")
        Me.Posizione.Visible = CType(resources.GetObject("Posizione.Visible"), Boolean)
        '
        'Divisa
        '
        Me.Divisa.AccessibleDescription = CType(resources.GetObject("Divisa.AccessibleDescription"), String)
        Me.Divisa.AccessibleName = CType(resources.GetObject("Divisa.AccessibleName"), String)
        Me.Divisa.Anchor = CType(resources.GetObject("Divisa.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Divisa.Dock = CType(resources.GetObject("Divisa.Dock"), System.Windows.Forms.DockStyle)
        Me.Divisa.Enabled = CType(resources.GetObject("Divisa.Enabled"), Boolean)
        Me.Divisa.ImeMode = CType(resources.GetObject("Divisa.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Divisa.Location = CType(resources.GetObject("Divisa.Location"), System.Drawing.Point)
        Me.Divisa.Name = "Divisa"
        Me.Divisa.Properties.ActionButtonIndex = CType(resources.GetObject("resource.ActionButtonIndex3"), Integer)
        Me.Divisa.Properties.AllowFocused = CType(resources.GetObject("resource.AllowFocused9"), Boolean)
        Me.Divisa.Properties.AutoComplete = CType(resources.GetObject("resource.AutoComplete3"), Boolean)
        Me.Divisa.Properties.AutoHeight = CType(resources.GetObject("resource.AutoHeight8"), Boolean)
        Me.Divisa.Properties.AutoSearchColumnIndex = CType(resources.GetObject("resource.AutoSearchColumnIndex3"), Integer)
        Me.Divisa.Properties.BorderSides = CType(resources.GetObject("resource.BorderSides9"), DorleMex.XtraEditors.Controls.BorderSide)
        Me.Divisa.Properties.BorderStyle = CType(resources.GetObject("resource.BorderStyle9"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.Divisa.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.Divisa.Properties.ButtonsBorderStyle = CType(resources.GetObject("resource.ButtonsBorderStyle4"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.Divisa.Properties.CaseSensitiveSearch = CType(resources.GetObject("resource.CaseSensitiveSearch3"), Boolean)
        Me.Divisa.Properties.CharacterCasing = CType(resources.GetObject("resource.CharacterCasing5"), System.Windows.Forms.CharacterCasing)
        Me.Divisa.Properties.CloseUpKey = CType(resources.GetObject("resource.CloseUpKey3"), System.Windows.Forms.Keys)
        Me.Divisa.Properties.DropDownRows = CType(resources.GetObject("resource.DropDownRows3"), Integer)
        Me.Divisa.Properties.Enabled = CType(resources.GetObject("resource.Enabled9"), Boolean)
        Me.Divisa.Properties.FormatString = CType(resources.GetObject("resource.FormatString9"), String)
        Me.Divisa.Properties.HideSelection = CType(resources.GetObject("resource.HideSelection5"), Boolean)
        Me.Divisa.Properties.HotTrackRows = CType(resources.GetObject("resource.HotTrackRows3"), Boolean)
        Me.Divisa.Properties.ImmediatePopup = CType(resources.GetObject("resource.ImmediatePopup3"), Boolean)
        Me.Divisa.Properties.MaskData.BeepOnError = CType(resources.GetObject("resource.BeepOnError3"), Boolean)
        Me.Divisa.Properties.MaskData.Blank = resources.GetString("resource.Blank3")
        Me.Divisa.Properties.MaskData.EditMask = resources.GetString("resource.EditMask3")
        Me.Divisa.Properties.MaskData.IgnoreMaskBlank = CType(resources.GetObject("resource.IgnoreMaskBlank3"), Boolean)
        Me.Divisa.Properties.MaskData.MaskType = CType(resources.GetObject("resource.MaskType3"), DorleMex.XtraEditors.Controls.MaskType)
        Me.Divisa.Properties.MaskData.SaveLiteral = CType(resources.GetObject("resource.SaveLiteral3"), Boolean)
        Me.Divisa.Properties.MaxLength = CType(resources.GetObject("resource.MaxLength5"), Integer)
        Me.Divisa.Properties.NullString = resources.GetString("resource.NullString3")
        Me.Divisa.Properties.PopupBorderStyle = CType(resources.GetObject("resource.PopupBorderStyle3"), DorleMex.XtraEditors.Controls.PopupBorderStyles)
        Me.Divisa.Properties.PopupControlsBorderStyle = CType(resources.GetObject("resource.PopupControlsBorderStyle3"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.Divisa.Properties.PopupWidth = CType(resources.GetObject("resource.PopupWidth3"), Integer)
        Me.Divisa.Properties.ReadOnly = CType(resources.GetObject("resource.ReadOnly9"), Boolean)
        Me.Divisa.Properties.ShowDropDown = CType(resources.GetObject("resource.ShowDropDown3"), DorleMex.XtraEditors.Controls.ShowDropDown)
        Me.Divisa.Properties.ShowFooter = CType(resources.GetObject("resource.ShowFooter3"), Boolean)
        Me.Divisa.Properties.ShowHeader = CType(resources.GetObject("resource.ShowHeader3"), Boolean)
        Me.Divisa.Properties.ShowLines = CType(resources.GetObject("resource.ShowLines3"), Boolean)
        Me.Divisa.Properties.ShowPopupShadow = CType(resources.GetObject("resource.ShowPopupShadow3"), Boolean)
        Me.Divisa.Properties.Sizeable = CType(resources.GetObject("resource.Sizeable3"), Boolean)
        Me.Divisa.Properties.SyncButtonsBorderStyleWithPopupControls = CType(resources.GetObject("resource.SyncButtonsBorderStyleWithPopupControls3"), Boolean)
        Me.Divisa.Properties.TextEditStyle = CType(resources.GetObject("resource.TextEditStyle5"), DorleMex.XtraEditors.Controls.TextEditStyles)
        Me.Divisa.Properties.ThrowExceptionOnInvalidLookUpEditValueType = CType(resources.GetObject("resource.ThrowExceptionOnInvalidLookUpEditValueType3"), Boolean)
        Me.Divisa.Properties.XPThemeSupport = CType(resources.GetObject("resource.XPThemeSupport9"), DorleMex.Utils.XPThemeSupport)
        Me.Divisa.RightToLeft = CType(resources.GetObject("Divisa.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Divisa.Size = CType(resources.GetObject("Divisa.Size"), System.Drawing.Size)
        Me.Divisa.TabIndex = CType(resources.GetObject("Divisa.TabIndex"), Integer)
        Me.Divisa.TabStop = CType(resources.GetObject("Divisa.TabStop"), Boolean)
        Me.Divisa.Visible = CType(resources.GetObject("Divisa.Visible"), Boolean)
        '
        'Label3
        '
        Me.Label3.AccessibleDescription = CType(resources.GetObject("Label3.AccessibleDescription"), String)
        Me.Label3.AccessibleName = CType(resources.GetObject("Label3.AccessibleName"), String)
        Me.Label3.Anchor = CType(resources.GetObject("Label3.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = CType(resources.GetObject("Label3.AutoSize"), Boolean)
        Me.Label3.BackColor = System.Drawing.Color.LightBlue
        Me.Label3.Dock = CType(resources.GetObject("Label3.Dock"), System.Windows.Forms.DockStyle)
        Me.Label3.Enabled = CType(resources.GetObject("Label3.Enabled"), Boolean)
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label3.Font = CType(resources.GetObject("Label3.Font"), System.Drawing.Font)
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Image = CType(resources.GetObject("Label3.Image"), System.Drawing.Image)
        Me.Label3.ImageAlign = CType(resources.GetObject("Label3.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Label3.ImageIndex = CType(resources.GetObject("Label3.ImageIndex"), Integer)
        Me.Label3.ImeMode = CType(resources.GetObject("Label3.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Label3.Location = CType(resources.GetObject("Label3.Location"), System.Drawing.Point)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = CType(resources.GetObject("Label3.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Label3.Size = CType(resources.GetObject("Label3.Size"), System.Drawing.Size)
        Me.Label3.TabIndex = CType(resources.GetObject("Label3.TabIndex"), Integer)
        Me.Label3.Text = resources.GetString("Label3.Text")
        Me.Label3.TextAlign = CType(resources.GetObject("Label3.TextAlign"), System.Drawing.ContentAlignment)
        Me.Label3.Visible = CType(resources.GetObject("Label3.Visible"), Boolean)
        '
        'Periodo
        '
        Me.Periodo.AccessibleDescription = CType(resources.GetObject("Periodo.AccessibleDescription"), String)
        Me.Periodo.AccessibleName = CType(resources.GetObject("Periodo.AccessibleName"), String)
        Me.Periodo.Anchor = CType(resources.GetObject("Periodo.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Periodo.Dock = CType(resources.GetObject("Periodo.Dock"), System.Windows.Forms.DockStyle)
        Me.Periodo.Enabled = CType(resources.GetObject("Periodo.Enabled"), Boolean)
        Me.Periodo.ImeMode = CType(resources.GetObject("Periodo.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Periodo.Location = CType(resources.GetObject("Periodo.Location"), System.Drawing.Point)
        Me.Periodo.Name = "Periodo"
        Me.Periodo.Properties.ActionButtonIndex = CType(resources.GetObject("resource.ActionButtonIndex4"), Integer)
        Me.Periodo.Properties.AllowFocused = CType(resources.GetObject("resource.AllowFocused10"), Boolean)
        Me.Periodo.Properties.AutoComplete = CType(resources.GetObject("resource.AutoComplete4"), Boolean)
        Me.Periodo.Properties.AutoHeight = CType(resources.GetObject("resource.AutoHeight9"), Boolean)
        Me.Periodo.Properties.AutoSearchColumnIndex = CType(resources.GetObject("resource.AutoSearchColumnIndex4"), Integer)
        Me.Periodo.Properties.BorderSides = CType(resources.GetObject("resource.BorderSides10"), DorleMex.XtraEditors.Controls.BorderSide)
        Me.Periodo.Properties.BorderStyle = CType(resources.GetObject("resource.BorderStyle10"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.Periodo.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.Periodo.Properties.ButtonsBorderStyle = CType(resources.GetObject("resource.ButtonsBorderStyle5"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.Periodo.Properties.CaseSensitiveSearch = CType(resources.GetObject("resource.CaseSensitiveSearch4"), Boolean)
        Me.Periodo.Properties.CharacterCasing = CType(resources.GetObject("resource.CharacterCasing6"), System.Windows.Forms.CharacterCasing)
        Me.Periodo.Properties.CloseUpKey = CType(resources.GetObject("resource.CloseUpKey4"), System.Windows.Forms.Keys)
        Me.Periodo.Properties.DropDownRows = CType(resources.GetObject("resource.DropDownRows4"), Integer)
        Me.Periodo.Properties.Enabled = CType(resources.GetObject("resource.Enabled10"), Boolean)
        Me.Periodo.Properties.FormatString = CType(resources.GetObject("resource.FormatString10"), String)
        Me.Periodo.Properties.HideSelection = CType(resources.GetObject("resource.HideSelection6"), Boolean)
        Me.Periodo.Properties.HotTrackRows = CType(resources.GetObject("resource.HotTrackRows4"), Boolean)
        Me.Periodo.Properties.ImmediatePopup = CType(resources.GetObject("resource.ImmediatePopup4"), Boolean)
        Me.Periodo.Properties.MaskData.BeepOnError = CType(resources.GetObject("resource.BeepOnError4"), Boolean)
        Me.Periodo.Properties.MaskData.Blank = resources.GetString("resource.Blank4")
        Me.Periodo.Properties.MaskData.EditMask = resources.GetString("resource.EditMask4")
        Me.Periodo.Properties.MaskData.IgnoreMaskBlank = CType(resources.GetObject("resource.IgnoreMaskBlank4"), Boolean)
        Me.Periodo.Properties.MaskData.MaskType = CType(resources.GetObject("resource.MaskType4"), DorleMex.XtraEditors.Controls.MaskType)
        Me.Periodo.Properties.MaskData.SaveLiteral = CType(resources.GetObject("resource.SaveLiteral4"), Boolean)
        Me.Periodo.Properties.MaxLength = CType(resources.GetObject("resource.MaxLength6"), Integer)
        Me.Periodo.Properties.NullString = resources.GetString("resource.NullString4")
        Me.Periodo.Properties.PopupBorderStyle = CType(resources.GetObject("resource.PopupBorderStyle4"), DorleMex.XtraEditors.Controls.PopupBorderStyles)
        Me.Periodo.Properties.PopupControlsBorderStyle = CType(resources.GetObject("resource.PopupControlsBorderStyle4"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.Periodo.Properties.PopupWidth = CType(resources.GetObject("resource.PopupWidth4"), Integer)
        Me.Periodo.Properties.ReadOnly = CType(resources.GetObject("resource.ReadOnly10"), Boolean)
        Me.Periodo.Properties.ShowDropDown = CType(resources.GetObject("resource.ShowDropDown4"), DorleMex.XtraEditors.Controls.ShowDropDown)
        Me.Periodo.Properties.ShowFooter = CType(resources.GetObject("resource.ShowFooter4"), Boolean)
        Me.Periodo.Properties.ShowHeader = CType(resources.GetObject("resource.ShowHeader4"), Boolean)
        Me.Periodo.Properties.ShowLines = CType(resources.GetObject("resource.ShowLines4"), Boolean)
        Me.Periodo.Properties.ShowPopupShadow = CType(resources.GetObject("resource.ShowPopupShadow4"), Boolean)
        Me.Periodo.Properties.Sizeable = CType(resources.GetObject("resource.Sizeable4"), Boolean)
        Me.Periodo.Properties.SyncButtonsBorderStyleWithPopupControls = CType(resources.GetObject("resource.SyncButtonsBorderStyleWithPopupControls4"), Boolean)
        Me.Periodo.Properties.TextEditStyle = CType(resources.GetObject("resource.TextEditStyle6"), DorleMex.XtraEditors.Controls.TextEditStyles)
        Me.Periodo.Properties.ThrowExceptionOnInvalidLookUpEditValueType = CType(resources.GetObject("resource.ThrowExceptionOnInvalidLookUpEditValueType4"), Boolean)
        Me.Periodo.Properties.XPThemeSupport = CType(resources.GetObject("resource.XPThemeSupport10"), DorleMex.Utils.XPThemeSupport)
        Me.Periodo.RightToLeft = CType(resources.GetObject("Periodo.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Periodo.Size = CType(resources.GetObject("Periodo.Size"), System.Drawing.Size)
        Me.Periodo.TabIndex = CType(resources.GetObject("Periodo.TabIndex"), Integer)
        Me.Periodo.TabStop = CType(resources.GetObject("Periodo.TabStop"), Boolean)
        Me.Periodo.Visible = CType(resources.GetObject("Periodo.Visible"), Boolean)
        '
        'Label4
        '
        Me.Label4.AccessibleDescription = CType(resources.GetObject("Label4.AccessibleDescription"), String)
        Me.Label4.AccessibleName = CType(resources.GetObject("Label4.AccessibleName"), String)
        Me.Label4.Anchor = CType(resources.GetObject("Label4.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = CType(resources.GetObject("Label4.AutoSize"), Boolean)
        Me.Label4.BackColor = System.Drawing.Color.LightBlue
        Me.Label4.Dock = CType(resources.GetObject("Label4.Dock"), System.Windows.Forms.DockStyle)
        Me.Label4.Enabled = CType(resources.GetObject("Label4.Enabled"), Boolean)
        Me.Label4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label4.Font = CType(resources.GetObject("Label4.Font"), System.Drawing.Font)
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Image = CType(resources.GetObject("Label4.Image"), System.Drawing.Image)
        Me.Label4.ImageAlign = CType(resources.GetObject("Label4.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Label4.ImageIndex = CType(resources.GetObject("Label4.ImageIndex"), Integer)
        Me.Label4.ImeMode = CType(resources.GetObject("Label4.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Label4.Location = CType(resources.GetObject("Label4.Location"), System.Drawing.Point)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = CType(resources.GetObject("Label4.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Label4.Size = CType(resources.GetObject("Label4.Size"), System.Drawing.Size)
        Me.Label4.TabIndex = CType(resources.GetObject("Label4.TabIndex"), Integer)
        Me.Label4.Text = resources.GetString("Label4.Text")
        Me.Label4.TextAlign = CType(resources.GetObject("Label4.TextAlign"), System.Drawing.ContentAlignment)
        Me.Label4.Visible = CType(resources.GetObject("Label4.Visible"), Boolean)
        '
        'Label5
        '
        Me.Label5.AccessibleDescription = CType(resources.GetObject("Label5.AccessibleDescription"), String)
        Me.Label5.AccessibleName = CType(resources.GetObject("Label5.AccessibleName"), String)
        Me.Label5.Anchor = CType(resources.GetObject("Label5.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label5.AutoSize = CType(resources.GetObject("Label5.AutoSize"), Boolean)
        Me.Label5.BackColor = System.Drawing.Color.LightBlue
        Me.Label5.Dock = CType(resources.GetObject("Label5.Dock"), System.Windows.Forms.DockStyle)
        Me.Label5.Enabled = CType(resources.GetObject("Label5.Enabled"), Boolean)
        Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label5.Font = CType(resources.GetObject("Label5.Font"), System.Drawing.Font)
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Image = CType(resources.GetObject("Label5.Image"), System.Drawing.Image)
        Me.Label5.ImageAlign = CType(resources.GetObject("Label5.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Label5.ImageIndex = CType(resources.GetObject("Label5.ImageIndex"), Integer)
        Me.Label5.ImeMode = CType(resources.GetObject("Label5.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Label5.Location = CType(resources.GetObject("Label5.Location"), System.Drawing.Point)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = CType(resources.GetObject("Label5.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Label5.Size = CType(resources.GetObject("Label5.Size"), System.Drawing.Size)
        Me.Label5.TabIndex = CType(resources.GetObject("Label5.TabIndex"), Integer)
        Me.Label5.Text = resources.GetString("Label5.Text")
        Me.Label5.TextAlign = CType(resources.GetObject("Label5.TextAlign"), System.Drawing.ContentAlignment)
        Me.Label5.Visible = CType(resources.GetObject("Label5.Visible"), Boolean)
        '
        'TipoBilancio
        '
        Me.TipoBilancio.AccessibleDescription = CType(resources.GetObject("TipoBilancio.AccessibleDescription"), String)
        Me.TipoBilancio.AccessibleName = CType(resources.GetObject("TipoBilancio.AccessibleName"), String)
        Me.TipoBilancio.Anchor = CType(resources.GetObject("TipoBilancio.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.TipoBilancio.Dock = CType(resources.GetObject("TipoBilancio.Dock"), System.Windows.Forms.DockStyle)
        Me.TipoBilancio.Enabled = CType(resources.GetObject("TipoBilancio.Enabled"), Boolean)
        Me.TipoBilancio.ImeMode = CType(resources.GetObject("TipoBilancio.ImeMode"), System.Windows.Forms.ImeMode)
        Me.TipoBilancio.Location = CType(resources.GetObject("TipoBilancio.Location"), System.Drawing.Point)
        Me.TipoBilancio.Name = "TipoBilancio"
        Me.TipoBilancio.Properties.ActionButtonIndex = CType(resources.GetObject("resource.ActionButtonIndex5"), Integer)
        Me.TipoBilancio.Properties.AllowFocused = CType(resources.GetObject("resource.AllowFocused11"), Boolean)
        Me.TipoBilancio.Properties.AutoComplete = CType(resources.GetObject("resource.AutoComplete5"), Boolean)
        Me.TipoBilancio.Properties.AutoHeight = CType(resources.GetObject("resource.AutoHeight10"), Boolean)
        Me.TipoBilancio.Properties.AutoSearchColumnIndex = CType(resources.GetObject("resource.AutoSearchColumnIndex5"), Integer)
        Me.TipoBilancio.Properties.BorderSides = CType(resources.GetObject("resource.BorderSides11"), DorleMex.XtraEditors.Controls.BorderSide)
        Me.TipoBilancio.Properties.BorderStyle = CType(resources.GetObject("resource.BorderStyle11"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.TipoBilancio.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.TipoBilancio.Properties.ButtonsBorderStyle = CType(resources.GetObject("resource.ButtonsBorderStyle6"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.TipoBilancio.Properties.CaseSensitiveSearch = CType(resources.GetObject("resource.CaseSensitiveSearch5"), Boolean)
        Me.TipoBilancio.Properties.CharacterCasing = CType(resources.GetObject("resource.CharacterCasing7"), System.Windows.Forms.CharacterCasing)
        Me.TipoBilancio.Properties.CloseUpKey = CType(resources.GetObject("resource.CloseUpKey5"), System.Windows.Forms.Keys)
        Me.TipoBilancio.Properties.DropDownRows = CType(resources.GetObject("resource.DropDownRows5"), Integer)
        Me.TipoBilancio.Properties.Enabled = CType(resources.GetObject("resource.Enabled11"), Boolean)
        Me.TipoBilancio.Properties.FormatString = CType(resources.GetObject("resource.FormatString11"), String)
        Me.TipoBilancio.Properties.HideSelection = CType(resources.GetObject("resource.HideSelection7"), Boolean)
        Me.TipoBilancio.Properties.HotTrackRows = CType(resources.GetObject("resource.HotTrackRows5"), Boolean)
        Me.TipoBilancio.Properties.ImmediatePopup = CType(resources.GetObject("resource.ImmediatePopup5"), Boolean)
        Me.TipoBilancio.Properties.MaskData.BeepOnError = CType(resources.GetObject("resource.BeepOnError5"), Boolean)
        Me.TipoBilancio.Properties.MaskData.Blank = resources.GetString("resource.Blank5")
        Me.TipoBilancio.Properties.MaskData.EditMask = resources.GetString("resource.EditMask5")
        Me.TipoBilancio.Properties.MaskData.IgnoreMaskBlank = CType(resources.GetObject("resource.IgnoreMaskBlank5"), Boolean)
        Me.TipoBilancio.Properties.MaskData.MaskType = CType(resources.GetObject("resource.MaskType5"), DorleMex.XtraEditors.Controls.MaskType)
        Me.TipoBilancio.Properties.MaskData.SaveLiteral = CType(resources.GetObject("resource.SaveLiteral5"), Boolean)
        Me.TipoBilancio.Properties.MaxLength = CType(resources.GetObject("resource.MaxLength7"), Integer)
        Me.TipoBilancio.Properties.NullString = resources.GetString("resource.NullString5")
        Me.TipoBilancio.Properties.PopupBorderStyle = CType(resources.GetObject("resource.PopupBorderStyle5"), DorleMex.XtraEditors.Controls.PopupBorderStyles)
        Me.TipoBilancio.Properties.PopupControlsBorderStyle = CType(resources.GetObject("resource.PopupControlsBorderStyle5"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.TipoBilancio.Properties.PopupWidth = CType(resources.GetObject("resource.PopupWidth5"), Integer)
        Me.TipoBilancio.Properties.ReadOnly = CType(resources.GetObject("resource.ReadOnly11"), Boolean)
        Me.TipoBilancio.Properties.ShowDropDown = CType(resources.GetObject("resource.ShowDropDown5"), DorleMex.XtraEditors.Controls.ShowDropDown)
        Me.TipoBilancio.Properties.ShowFooter = CType(resources.GetObject("resource.ShowFooter5"), Boolean)
        Me.TipoBilancio.Properties.ShowHeader = CType(resources.GetObject("resource.ShowHeader5"), Boolean)
        Me.TipoBilancio.Properties.ShowLines = CType(resources.GetObject("resource.ShowLines5"), Boolean)
        Me.TipoBilancio.Properties.ShowPopupShadow = CType(resources.GetObject("resource.ShowPopupShadow5"), Boolean)
        Me.TipoBilancio.Properties.Sizeable = CType(resources.GetObject("resource.Sizeable5"), Boolean)
        Me.TipoBilancio.Properties.SyncButtonsBorderStyleWithPopupControls = CType(resources.GetObject("resource.SyncButtonsBorderStyleWithPopupControls5"), Boolean)
        Me.TipoBilancio.Properties.TextEditStyle = CType(resources.GetObject("resource.TextEditStyle7"), DorleMex.XtraEditors.Controls.TextEditStyles)
        Me.TipoBilancio.Properties.ThrowExceptionOnInvalidLookUpEditValueType = CType(resources.GetObject("resource.ThrowExceptionOnInvalidLookUpEditValueType5"), Boolean)
        Me.TipoBilancio.Properties.XPThemeSupport = CType(resources.GetObject("resource.XPThemeSupport11"), DorleMex.Utils.XPThemeSupport)
        Me.TipoBilancio.RightToLeft = CType(resources.GetObject("TipoBilancio.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.TipoBilancio.Size = CType(resources.GetObject("TipoBilancio.Size"), System.Drawing.Size)
        Me.TipoBilancio.TabIndex = CType(resources.GetObject("TipoBilancio.TabIndex"), Integer)
        Me.TipoBilancio.TabStop = CType(resources.GetObject("TipoBilancio.TabStop"), Boolean)
        Me.TipoBilancio.Visible = CType(resources.GetObject("TipoBilancio.Visible"), Boolean)
        '
        'Label6
        '
        Me.Label6.AccessibleDescription = CType(resources.GetObject("Label6.AccessibleDescription"), String)
        Me.Label6.AccessibleName = CType(resources.GetObject("Label6.AccessibleName"), String)
        Me.Label6.Anchor = CType(resources.GetObject("Label6.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label6.AutoSize = CType(resources.GetObject("Label6.AutoSize"), Boolean)
        Me.Label6.BackColor = System.Drawing.Color.LightBlue
        Me.Label6.Dock = CType(resources.GetObject("Label6.Dock"), System.Windows.Forms.DockStyle)
        Me.Label6.Enabled = CType(resources.GetObject("Label6.Enabled"), Boolean)
        Me.Label6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label6.Font = CType(resources.GetObject("Label6.Font"), System.Drawing.Font)
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Image = CType(resources.GetObject("Label6.Image"), System.Drawing.Image)
        Me.Label6.ImageAlign = CType(resources.GetObject("Label6.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Label6.ImageIndex = CType(resources.GetObject("Label6.ImageIndex"), Integer)
        Me.Label6.ImeMode = CType(resources.GetObject("Label6.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Label6.Location = CType(resources.GetObject("Label6.Location"), System.Drawing.Point)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = CType(resources.GetObject("Label6.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Label6.Size = CType(resources.GetObject("Label6.Size"), System.Drawing.Size)
        Me.Label6.TabIndex = CType(resources.GetObject("Label6.TabIndex"), Integer)
        Me.Label6.Text = resources.GetString("Label6.Text")
        Me.Label6.TextAlign = CType(resources.GetObject("Label6.TextAlign"), System.Drawing.ContentAlignment)
        Me.Label6.Visible = CType(resources.GetObject("Label6.Visible"), Boolean)
        '
        'NoContenuto
        '
        Me.NoContenuto.AccessibleDescription = CType(resources.GetObject("NoContenuto.AccessibleDescription"), String)
        Me.NoContenuto.AccessibleName = CType(resources.GetObject("NoContenuto.AccessibleName"), String)
        Me.NoContenuto.Anchor = CType(resources.GetObject("NoContenuto.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.NoContenuto.CheckState = CType(resources.GetObject("NoContenuto.CheckState"), System.Windows.Forms.CheckState)
        Me.NoContenuto.Dock = CType(resources.GetObject("NoContenuto.Dock"), System.Windows.Forms.DockStyle)
        Me.NoContenuto.Enabled = CType(resources.GetObject("NoContenuto.Enabled"), Boolean)
        Me.NoContenuto.ImeMode = CType(resources.GetObject("NoContenuto.ImeMode"), System.Windows.Forms.ImeMode)
        Me.NoContenuto.Location = CType(resources.GetObject("NoContenuto.Location"), System.Drawing.Point)
        Me.NoContenuto.Name = "NoContenuto"
        Me.NoContenuto.Properties.AllowFocused = CType(resources.GetObject("resource.AllowFocused12"), Boolean)
        Me.NoContenuto.Properties.AutoHeight = CType(resources.GetObject("resource.AutoHeight11"), Boolean)
        Me.NoContenuto.Properties.Border3D = CType(resources.GetObject("resource.Border3D4"), Boolean)
        Me.NoContenuto.Properties.BorderSides = CType(resources.GetObject("resource.BorderSides12"), DorleMex.XtraEditors.Controls.BorderSide)
        Me.NoContenuto.Properties.BorderStyle = CType(resources.GetObject("resource.BorderStyle12"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.NoContenuto.Properties.Caption = "Non valorizzare"
        Me.NoContenuto.Properties.CheckAlign = CType(resources.GetObject("resource.CheckAlign4"), DorleMex.XtraEditors.Controls.CheckAlignStyles)
        Me.NoContenuto.Properties.CheckStyle = CType(resources.GetObject("resource.CheckStyle4"), DorleMex.XtraEditors.Controls.CheckStyles)
        Me.NoContenuto.Properties.Enabled = CType(resources.GetObject("resource.Enabled12"), Boolean)
        Me.NoContenuto.Properties.FormatString = CType(resources.GetObject("resource.FormatString12"), String)
        Me.NoContenuto.Properties.FullFocusRect = CType(resources.GetObject("resource.FullFocusRect4"), Boolean)
        Me.NoContenuto.Properties.NullStyle = CType(resources.GetObject("resource.NullStyle4"), DorleMex.XtraEditors.Controls.StyleIndeterminate)
        Me.NoContenuto.Properties.RadioGroupIndex = CType(resources.GetObject("resource.RadioGroupIndex4"), Integer)
        Me.NoContenuto.Properties.ReadOnly = CType(resources.GetObject("resource.ReadOnly12"), Boolean)
        Me.NoContenuto.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", CType(1023, DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.Color.WhiteSmoke, System.Drawing.SystemColors.WindowText)
        Me.NoContenuto.Properties.ValueChecked = resources.GetString("resource.ValueChecked4")
        Me.NoContenuto.Properties.ValueGrayed = resources.GetObject("resource.ValueGrayed4")
        Me.NoContenuto.Properties.ValueUnchecked = resources.GetString("resource.ValueUnchecked4")
        Me.NoContenuto.Properties.XPThemeSupport = CType(resources.GetObject("resource.XPThemeSupport12"), DorleMex.Utils.XPThemeSupport)
        Me.NoContenuto.RightToLeft = CType(resources.GetObject("NoContenuto.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.NoContenuto.Size = CType(resources.GetObject("NoContenuto.Size"), System.Drawing.Size)
        Me.NoContenuto.TabIndex = CType(resources.GetObject("NoContenuto.TabIndex"), Integer)
        Me.NoContenuto.Visible = CType(resources.GetObject("NoContenuto.Visible"), Boolean)
        '
        'LSDescConto
        '
        Me.LSDescConto.AccessibleDescription = CType(resources.GetObject("LSDescConto.AccessibleDescription"), String)
        Me.LSDescConto.AccessibleName = CType(resources.GetObject("LSDescConto.AccessibleName"), String)
        Me.LSDescConto.Anchor = CType(resources.GetObject("LSDescConto.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.LSDescConto.AutoSize = CType(resources.GetObject("LSDescConto.AutoSize"), Boolean)
        Me.LSDescConto.BackColor = System.Drawing.Color.FromArgb(107, 180, 233)
        Me.LSDescConto.Dock = CType(resources.GetObject("LSDescConto.Dock"), System.Windows.Forms.DockStyle)
        Me.LSDescConto.Enabled = CType(resources.GetObject("LSDescConto.Enabled"), Boolean)
        Me.LSDescConto.Font = CType(resources.GetObject("LSDescConto.Font"), System.Drawing.Font)
        Me.LSDescConto.ForeColor = System.Drawing.Color.White
        Me.LSDescConto.Image = CType(resources.GetObject("LSDescConto.Image"), System.Drawing.Image)
        Me.LSDescConto.ImageAlign = CType(resources.GetObject("LSDescConto.ImageAlign"), System.Drawing.ContentAlignment)
        Me.LSDescConto.ImageIndex = CType(resources.GetObject("LSDescConto.ImageIndex"), Integer)
        Me.LSDescConto.ImeMode = CType(resources.GetObject("LSDescConto.ImeMode"), System.Windows.Forms.ImeMode)
        Me.LSDescConto.Location = CType(resources.GetObject("LSDescConto.Location"), System.Drawing.Point)
        Me.LSDescConto.Name = "LSDescConto"
        Me.LSDescConto.RightToLeft = CType(resources.GetObject("LSDescConto.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.LSDescConto.Size = CType(resources.GetObject("LSDescConto.Size"), System.Drawing.Size)
        Me.LSDescConto.TabIndex = CType(resources.GetObject("LSDescConto.TabIndex"), Integer)
        Me.LSDescConto.Text = resources.GetString("LSDescConto.Text")
        Me.LSDescConto.TextAlign = CType(resources.GetObject("LSDescConto.TextAlign"), System.Drawing.ContentAlignment)
        Me.LSDescConto.Visible = CType(resources.GetObject("LSDescConto.Visible"), Boolean)
        '
        'Label10
        '
        Me.Label10.AccessibleDescription = CType(resources.GetObject("Label10.AccessibleDescription"), String)
        Me.Label10.AccessibleName = CType(resources.GetObject("Label10.AccessibleName"), String)
        Me.Label10.Anchor = CType(resources.GetObject("Label10.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label10.AutoSize = CType(resources.GetObject("Label10.AutoSize"), Boolean)
        Me.Label10.BackColor = System.Drawing.Color.FromArgb(107, 180, 233)
        Me.Label10.Dock = CType(resources.GetObject("Label10.Dock"), System.Windows.Forms.DockStyle)
        Me.Label10.Enabled = CType(resources.GetObject("Label10.Enabled"), Boolean)
        Me.Label10.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label10.Font = CType(resources.GetObject("Label10.Font"), System.Drawing.Font)
        Me.Label10.ForeColor = System.Drawing.Color.White
        Me.Label10.Image = CType(resources.GetObject("Label10.Image"), System.Drawing.Image)
        Me.Label10.ImageAlign = CType(resources.GetObject("Label10.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Label10.ImageIndex = CType(resources.GetObject("Label10.ImageIndex"), Integer)
        Me.Label10.ImeMode = CType(resources.GetObject("Label10.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Label10.Location = CType(resources.GetObject("Label10.Location"), System.Drawing.Point)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = CType(resources.GetObject("Label10.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Label10.Size = CType(resources.GetObject("Label10.Size"), System.Drawing.Size)
        Me.Label10.TabIndex = CType(resources.GetObject("Label10.TabIndex"), Integer)
        Me.Label10.Text = resources.GetString("Label10.Text")
        Me.Label10.TextAlign = CType(resources.GetObject("Label10.TextAlign"), System.Drawing.ContentAlignment)
        Me.Label10.Visible = CType(resources.GetObject("Label10.Visible"), Boolean)
        '
        'Label9
        '
        Me.Label9.AccessibleDescription = CType(resources.GetObject("Label9.AccessibleDescription"), String)
        Me.Label9.AccessibleName = CType(resources.GetObject("Label9.AccessibleName"), String)
        Me.Label9.Anchor = CType(resources.GetObject("Label9.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label9.AutoSize = CType(resources.GetObject("Label9.AutoSize"), Boolean)
        Me.Label9.BackColor = System.Drawing.Color.FromArgb(107, 180, 233)
        Me.Label9.Dock = CType(resources.GetObject("Label9.Dock"), System.Windows.Forms.DockStyle)
        Me.Label9.Enabled = CType(resources.GetObject("Label9.Enabled"), Boolean)
        Me.Label9.Font = CType(resources.GetObject("Label9.Font"), System.Drawing.Font)
        Me.Label9.Image = CType(resources.GetObject("Label9.Image"), System.Drawing.Image)
        Me.Label9.ImageAlign = CType(resources.GetObject("Label9.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Label9.ImageIndex = CType(resources.GetObject("Label9.ImageIndex"), Integer)
        Me.Label9.ImeMode = CType(resources.GetObject("Label9.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Label9.Location = CType(resources.GetObject("Label9.Location"), System.Drawing.Point)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = CType(resources.GetObject("Label9.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Label9.Size = CType(resources.GetObject("Label9.Size"), System.Drawing.Size)
        Me.Label9.TabIndex = CType(resources.GetObject("Label9.TabIndex"), Integer)
        Me.Label9.Text = resources.GetString("Label9.Text")
        Me.Label9.TextAlign = CType(resources.GetObject("Label9.TextAlign"), System.Drawing.ContentAlignment)
        Me.Label9.Visible = CType(resources.GetObject("Label9.Visible"), Boolean)
        '
        'Label8
        '
        Me.Label8.AccessibleDescription = CType(resources.GetObject("Label8.AccessibleDescription"), String)
        Me.Label8.AccessibleName = CType(resources.GetObject("Label8.AccessibleName"), String)
        Me.Label8.Anchor = CType(resources.GetObject("Label8.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label8.AutoSize = CType(resources.GetObject("Label8.AutoSize"), Boolean)
        Me.Label8.BackColor = System.Drawing.Color.FromArgb(107, 180, 233)
        Me.Label8.Dock = CType(resources.GetObject("Label8.Dock"), System.Windows.Forms.DockStyle)
        Me.Label8.Enabled = CType(resources.GetObject("Label8.Enabled"), Boolean)
        Me.Label8.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label8.Font = CType(resources.GetObject("Label8.Font"), System.Drawing.Font)
        Me.Label8.ForeColor = System.Drawing.Color.White
        Me.Label8.Image = CType(resources.GetObject("Label8.Image"), System.Drawing.Image)
        Me.Label8.ImageAlign = CType(resources.GetObject("Label8.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Label8.ImageIndex = CType(resources.GetObject("Label8.ImageIndex"), Integer)
        Me.Label8.ImeMode = CType(resources.GetObject("Label8.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Label8.Location = CType(resources.GetObject("Label8.Location"), System.Drawing.Point)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = CType(resources.GetObject("Label8.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Label8.Size = CType(resources.GetObject("Label8.Size"), System.Drawing.Size)
        Me.Label8.TabIndex = CType(resources.GetObject("Label8.TabIndex"), Integer)
        Me.Label8.Text = resources.GetString("Label8.Text")
        Me.Label8.TextAlign = CType(resources.GetObject("Label8.TextAlign"), System.Drawing.ContentAlignment)
        Me.Label8.Visible = CType(resources.GetObject("Label8.Visible"), Boolean)
        '
        'StatusBarPanel1
        '
        Me.StatusBarPanel1.Alignment = CType(resources.GetObject("StatusBarPanel1.Alignment"), System.Windows.Forms.HorizontalAlignment)
        Me.StatusBarPanel1.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.StatusBarPanel1.Icon = CType(resources.GetObject("StatusBarPanel1.Icon"), System.Drawing.Icon)
        Me.StatusBarPanel1.MinWidth = CType(resources.GetObject("StatusBarPanel1.MinWidth"), Integer)
        Me.StatusBarPanel1.Text = resources.GetString("StatusBarPanel1.Text")
        Me.StatusBarPanel1.ToolTipText = resources.GetString("StatusBarPanel1.ToolTipText")
        Me.StatusBarPanel1.Width = CType(resources.GetObject("StatusBarPanel1.Width"), Integer)
        '
        'TemplateColonne
        '
        Me.AccessibleDescription = CType(resources.GetObject("$this.AccessibleDescription"), String)
        Me.AccessibleName = CType(resources.GetObject("$this.AccessibleName"), String)
        Me.Anchor = CType(resources.GetObject("$this.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.AutoScaleBaseSize = CType(resources.GetObject("$this.AutoScaleBaseSize"), System.Drawing.Size)
        Me.AutoScroll = CType(resources.GetObject("$this.AutoScroll"), Boolean)
        Me.AutoScrollMargin = CType(resources.GetObject("$this.AutoScrollMargin"), System.Drawing.Size)
        Me.AutoScrollMinSize = CType(resources.GetObject("$this.AutoScrollMinSize"), System.Drawing.Size)
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = CType(resources.GetObject("$this.ClientSize"), System.Drawing.Size)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.CmdToolBar, Me.ConfToolBar, Me.FormStatusBar, Me.Panel1})
        Me.Dock = CType(resources.GetObject("$this.Dock"), System.Windows.Forms.DockStyle)
        Me.Enabled = CType(resources.GetObject("$this.Enabled"), Boolean)
        Me.Font = CType(resources.GetObject("$this.Font"), System.Drawing.Font)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.ImeMode = CType(resources.GetObject("$this.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Location = CType(resources.GetObject("$this.Location"), System.Drawing.Point)
        Me.MaximumSize = CType(resources.GetObject("$this.MaximumSize"), System.Drawing.Size)
        Me.MinimumSize = CType(resources.GetObject("$this.MinimumSize"), System.Drawing.Size)
        Me.Name = "TemplateColonne"
        Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.StartPosition = CType(resources.GetObject("$this.StartPosition"), System.Windows.Forms.FormStartPosition)
        Me.Text = resources.GetString("$this.Text")
        Me.Visible = CType(resources.GetObject("$this.Visible"), Boolean)
        Me.Panel1.ResumeLayout(False)
        Me.DataEntryPanel.ResumeLayout(False)
        CType(Me.BordoLatoUp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BordoLatoDx, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BordoLatoDw, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BordoLatoSx, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Allineamento, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Stile, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Formula, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TipoContenuto, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Posizione, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Divisa, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Periodo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TipoBilancio, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NoContenuto, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
