Namespace AppBase
Partial Class Stili
  Inherits AppWindows.SinglePageForm

  'UserControl esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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

#Region " Codice generato da Progettazione Windows Form "
  'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
  'Può essere modificata in Progettazione Windows Form.  
  'Non modificarla nella finestra di codice.
  Friend WithEvents Intestazione As System.Windows.Forms.Label
  Friend WithEvents Label7 As System.Windows.Forms.Label
  Friend WithEvents FontDialog1 As System.Windows.Forms.FontDialog
  Friend WithEvents LNome As System.Windows.Forms.Label
  Friend WithEvents Nome As DorleMex.XtraEditors.TextEdit
  Friend WithEvents LFont As System.Windows.Forms.Label
  Friend WithEvents NomeFont As DorleMex.XtraEditors.ButtonEdit
  Friend WithEvents LBackColor As System.Windows.Forms.Label
  Friend WithEvents CEBackColor As DorleMex.XtraEditors.ColorEdit
  Friend WithEvents CEForeColor As DorleMex.XtraEditors.ColorEdit
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Stili))
    Me.Intestazione = New System.Windows.Forms.Label
    Me.Label7 = New System.Windows.Forms.Label
    Me.FontDialog1 = New System.Windows.Forms.FontDialog
    Me.LNome = New System.Windows.Forms.Label
    Me.Nome = New DorleMex.XtraEditors.TextEdit
    Me.LFont = New System.Windows.Forms.Label
    Me.NomeFont = New DorleMex.XtraEditors.ButtonEdit
    Me.LBackColor = New System.Windows.Forms.Label
    Me.CEBackColor = New DorleMex.XtraEditors.ColorEdit
    Me.CEForeColor = New DorleMex.XtraEditors.ColorEdit
    Me.DataEntryPanel.SuspendLayout()
    Me.Panel1.SuspendLayout()
    CType(Me.Nome, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.NomeFont, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.CEBackColor, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.CEForeColor, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'DataEntryPanel
    '
    Me.DataEntryPanel.BackColor = System.Drawing.Color.WhiteSmoke
    Me.DataEntryPanel.Controls.AddRange(New System.Windows.Forms.Control() {Me.CEBackColor, Me.LBackColor, Me.NomeFont, Me.LFont, Me.LNome, Me.Nome, Me.Label7, Me.Intestazione, Me.CEForeColor})
    Me.DataEntryPanel.Size = CType(resources.GetObject("DataEntryPanel.Size"), System.Drawing.Size)
    Me.DataEntryPanel.Visible = CType(resources.GetObject("DataEntryPanel.Visible"), Boolean)
    '
    'CmdToolBar
    '
    Me.CmdToolBar.Location = CType(resources.GetObject("CmdToolBar.Location"), System.Drawing.Point)
    Me.CmdToolBar.Size = CType(resources.GetObject("CmdToolBar.Size"), System.Drawing.Size)
    Me.CmdToolBar.Visible = CType(resources.GetObject("CmdToolBar.Visible"), Boolean)
    '
    'ConfToolBar
    '
    Me.ConfToolBar.Size = CType(resources.GetObject("ConfToolBar.Size"), System.Drawing.Size)
    '
    'Panel1
    '
    Me.Panel1.Size = CType(resources.GetObject("Panel1.Size"), System.Drawing.Size)
    Me.Panel1.Visible = CType(resources.GetObject("Panel1.Visible"), Boolean)
    '
    'ImageList1
    '
    Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
    '
    'ListGrid
    '
    Me.ListGrid.Size = CType(resources.GetObject("ListGrid.Size"), System.Drawing.Size)
    Me.ListGrid.Visible = CType(resources.GetObject("ListGrid.Visible"), Boolean)
    '
    'Splitter1
    '
    Me.Splitter1.Size = CType(resources.GetObject("Splitter1.Size"), System.Drawing.Size)
    Me.Splitter1.Visible = CType(resources.GetObject("Splitter1.Visible"), Boolean)
    '
    'FormStatusBar
    '
    Me.FormStatusBar.Location = CType(resources.GetObject("FormStatusBar.Location"), System.Drawing.Point)
    Me.FormStatusBar.Size = CType(resources.GetObject("FormStatusBar.Size"), System.Drawing.Size)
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
    'LNome
    '
    Me.LNome.AccessibleDescription = CType(resources.GetObject("LNome.AccessibleDescription"), String)
    Me.LNome.AccessibleName = CType(resources.GetObject("LNome.AccessibleName"), String)
    Me.LNome.Anchor = CType(resources.GetObject("LNome.Anchor"), System.Windows.Forms.AnchorStyles)
    Me.LNome.AutoSize = CType(resources.GetObject("LNome.AutoSize"), Boolean)
    Me.LNome.BackColor = System.Drawing.Color.LightBlue
    Me.LNome.Dock = CType(resources.GetObject("LNome.Dock"), System.Windows.Forms.DockStyle)
    Me.LNome.Enabled = CType(resources.GetObject("LNome.Enabled"), Boolean)
    Me.LNome.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.LNome.Font = CType(resources.GetObject("LNome.Font"), System.Drawing.Font)
    Me.LNome.ForeColor = System.Drawing.SystemColors.ControlText
    Me.LNome.Image = CType(resources.GetObject("LNome.Image"), System.Drawing.Image)
    Me.LNome.ImageAlign = CType(resources.GetObject("LNome.ImageAlign"), System.Drawing.ContentAlignment)
    Me.LNome.ImageIndex = CType(resources.GetObject("LNome.ImageIndex"), Integer)
    Me.LNome.ImeMode = CType(resources.GetObject("LNome.ImeMode"), System.Windows.Forms.ImeMode)
    Me.LNome.Location = CType(resources.GetObject("LNome.Location"), System.Drawing.Point)
    Me.LNome.Name = "LNome"
    Me.LNome.RightToLeft = CType(resources.GetObject("LNome.RightToLeft"), System.Windows.Forms.RightToLeft)
    Me.LNome.Size = CType(resources.GetObject("LNome.Size"), System.Drawing.Size)
    Me.LNome.TabIndex = CType(resources.GetObject("LNome.TabIndex"), Integer)
    Me.LNome.Text = resources.GetString("LNome.Text")
    Me.LNome.TextAlign = CType(resources.GetObject("LNome.TextAlign"), System.Drawing.ContentAlignment)
    Me.LNome.Visible = CType(resources.GetObject("LNome.Visible"), Boolean)
    '
    'Nome
    '
    Me.Nome.AccessibleDescription = CType(resources.GetObject("Nome.AccessibleDescription"), String)
    Me.Nome.AccessibleName = CType(resources.GetObject("Nome.AccessibleName"), String)
    Me.Nome.Anchor = CType(resources.GetObject("Nome.Anchor"), System.Windows.Forms.AnchorStyles)
    Me.Nome.Dock = CType(resources.GetObject("Nome.Dock"), System.Windows.Forms.DockStyle)
    Me.Nome.Enabled = CType(resources.GetObject("Nome.Enabled"), Boolean)
    Me.Nome.ImeMode = CType(resources.GetObject("Nome.ImeMode"), System.Windows.Forms.ImeMode)
    Me.Nome.Location = CType(resources.GetObject("Nome.Location"), System.Drawing.Point)
    Me.Nome.Name = "Nome"
    Me.Nome.Properties.AllowFocused = CType(resources.GetObject("resource.AllowFocused"), Boolean)
    Me.Nome.Properties.AutoHeight = CType(resources.GetObject("resource.AutoHeight"), Boolean)
    Me.Nome.Properties.BorderSides = CType(resources.GetObject("resource.BorderSides"), DorleMex.XtraEditors.Controls.BorderSide)
    Me.Nome.Properties.BorderStyle = CType(resources.GetObject("resource.BorderStyle"), DorleMex.XtraEditors.Controls.BorderStyles)
    Me.Nome.Properties.CharacterCasing = CType(resources.GetObject("resource.CharacterCasing"), System.Windows.Forms.CharacterCasing)
    Me.Nome.Properties.Enabled = CType(resources.GetObject("resource.Enabled"), Boolean)
    Me.Nome.Properties.FormatString = CType(resources.GetObject("resource.FormatString"), String)
    Me.Nome.Properties.HideSelection = CType(resources.GetObject("resource.HideSelection"), Boolean)
    Me.Nome.Properties.MaskData.BeepOnError = CType(resources.GetObject("resource.BeepOnError"), Boolean)
    Me.Nome.Properties.MaskData.Blank = resources.GetString("resource.Blank")
    Me.Nome.Properties.MaskData.EditMask = resources.GetString("resource.EditMask")
    Me.Nome.Properties.MaskData.IgnoreMaskBlank = CType(resources.GetObject("resource.IgnoreMaskBlank"), Boolean)
    Me.Nome.Properties.MaskData.MaskType = CType(resources.GetObject("resource.MaskType"), DorleMex.XtraEditors.Controls.MaskType)
    Me.Nome.Properties.MaskData.SaveLiteral = CType(resources.GetObject("resource.SaveLiteral"), Boolean)
    Me.Nome.Properties.MaxLength = CType(resources.GetObject("resource.MaxLength"), Integer)
    Me.Nome.Properties.ReadOnly = CType(resources.GetObject("resource.ReadOnly"), Boolean)
    Me.Nome.Properties.TextEditStyle = CType(resources.GetObject("resource.TextEditStyle"), DorleMex.XtraEditors.Controls.TextEditStyles)
    Me.Nome.Properties.XPThemeSupport = CType(resources.GetObject("resource.XPThemeSupport"), DorleMex.Utils.XPThemeSupport)
    Me.Nome.RightToLeft = CType(resources.GetObject("Nome.RightToLeft"), System.Windows.Forms.RightToLeft)
    Me.Nome.Size = CType(resources.GetObject("Nome.Size"), System.Drawing.Size)
    Me.Nome.TabIndex = CType(resources.GetObject("Nome.TabIndex"), Integer)
    Me.Nome.TabStop = CType(resources.GetObject("Nome.TabStop"), Boolean)
    Me.Nome.Text = resources.GetString("Nome.Text")
    Me.Nome.Visible = CType(resources.GetObject("Nome.Visible"), Boolean)
    '
    'LFont
    '
    Me.LFont.AccessibleDescription = CType(resources.GetObject("LFont.AccessibleDescription"), String)
    Me.LFont.AccessibleName = CType(resources.GetObject("LFont.AccessibleName"), String)
    Me.LFont.Anchor = CType(resources.GetObject("LFont.Anchor"), System.Windows.Forms.AnchorStyles)
    Me.LFont.AutoSize = CType(resources.GetObject("LFont.AutoSize"), Boolean)
    Me.LFont.BackColor = System.Drawing.Color.LightBlue
    Me.LFont.Dock = CType(resources.GetObject("LFont.Dock"), System.Windows.Forms.DockStyle)
    Me.LFont.Enabled = CType(resources.GetObject("LFont.Enabled"), Boolean)
    Me.LFont.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.LFont.Font = CType(resources.GetObject("LFont.Font"), System.Drawing.Font)
    Me.LFont.ForeColor = System.Drawing.SystemColors.ControlText
    Me.LFont.Image = CType(resources.GetObject("LFont.Image"), System.Drawing.Image)
    Me.LFont.ImageAlign = CType(resources.GetObject("LFont.ImageAlign"), System.Drawing.ContentAlignment)
    Me.LFont.ImageIndex = CType(resources.GetObject("LFont.ImageIndex"), Integer)
    Me.LFont.ImeMode = CType(resources.GetObject("LFont.ImeMode"), System.Windows.Forms.ImeMode)
    Me.LFont.Location = CType(resources.GetObject("LFont.Location"), System.Drawing.Point)
    Me.LFont.Name = "LFont"
    Me.LFont.RightToLeft = CType(resources.GetObject("LFont.RightToLeft"), System.Windows.Forms.RightToLeft)
    Me.LFont.Size = CType(resources.GetObject("LFont.Size"), System.Drawing.Size)
    Me.LFont.TabIndex = CType(resources.GetObject("LFont.TabIndex"), Integer)
    Me.LFont.Text = resources.GetString("LFont.Text")
    Me.LFont.TextAlign = CType(resources.GetObject("LFont.TextAlign"), System.Drawing.ContentAlignment)
    Me.LFont.Visible = CType(resources.GetObject("LFont.Visible"), Boolean)
    '
    'NomeFont
    '
    Me.NomeFont.AccessibleDescription = CType(resources.GetObject("NomeFont.AccessibleDescription"), String)
    Me.NomeFont.AccessibleName = CType(resources.GetObject("NomeFont.AccessibleName"), String)
    Me.NomeFont.Anchor = CType(resources.GetObject("NomeFont.Anchor"), System.Windows.Forms.AnchorStyles)
    Me.NomeFont.Dock = CType(resources.GetObject("NomeFont.Dock"), System.Windows.Forms.DockStyle)
    Me.NomeFont.Enabled = CType(resources.GetObject("NomeFont.Enabled"), Boolean)
    Me.NomeFont.ImeMode = CType(resources.GetObject("NomeFont.ImeMode"), System.Windows.Forms.ImeMode)
    Me.NomeFont.Location = CType(resources.GetObject("NomeFont.Location"), System.Drawing.Point)
    Me.NomeFont.Name = "NomeFont"
    Me.NomeFont.Properties.AllowFocused = CType(resources.GetObject("resource.AllowFocused1"), Boolean)
    Me.NomeFont.Properties.AutoHeight = CType(resources.GetObject("resource.AutoHeight1"), Boolean)
    Me.NomeFont.Properties.BorderSides = CType(resources.GetObject("resource.BorderSides1"), DorleMex.XtraEditors.Controls.BorderSide)
    Me.NomeFont.Properties.BorderStyle = CType(resources.GetObject("resource.BorderStyle1"), DorleMex.XtraEditors.Controls.BorderStyles)
    Me.NomeFont.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton)
    Me.NomeFont.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Glyph))
    Me.NomeFont.Properties.ButtonsBorderStyle = CType(resources.GetObject("resource.ButtonsBorderStyle"), DorleMex.XtraEditors.Controls.BorderStyles)
    Me.NomeFont.Properties.CharacterCasing = CType(resources.GetObject("resource.CharacterCasing1"), System.Windows.Forms.CharacterCasing)
    Me.NomeFont.Properties.Enabled = CType(resources.GetObject("resource.Enabled1"), Boolean)
    Me.NomeFont.Properties.FormatString = CType(resources.GetObject("resource.FormatString1"), String)
    Me.NomeFont.Properties.HideSelection = CType(resources.GetObject("resource.HideSelection1"), Boolean)
    Me.NomeFont.Properties.MaskData.BeepOnError = CType(resources.GetObject("resource.BeepOnError1"), Boolean)
    Me.NomeFont.Properties.MaskData.Blank = resources.GetString("resource.Blank1")
    Me.NomeFont.Properties.MaskData.EditMask = resources.GetString("resource.EditMask1")
    Me.NomeFont.Properties.MaskData.IgnoreMaskBlank = CType(resources.GetObject("resource.IgnoreMaskBlank1"), Boolean)
    Me.NomeFont.Properties.MaskData.MaskType = CType(resources.GetObject("resource.MaskType1"), DorleMex.XtraEditors.Controls.MaskType)
    Me.NomeFont.Properties.MaskData.SaveLiteral = CType(resources.GetObject("resource.SaveLiteral1"), Boolean)
    Me.NomeFont.Properties.MaxLength = CType(resources.GetObject("resource.MaxLength1"), Integer)
    Me.NomeFont.Properties.ReadOnly = CType(resources.GetObject("resource.ReadOnly1"), Boolean)
    Me.NomeFont.Properties.TextEditStyle = CType(resources.GetObject("resource.TextEditStyle1"), DorleMex.XtraEditors.Controls.TextEditStyles)
    Me.NomeFont.Properties.XPThemeSupport = CType(resources.GetObject("resource.XPThemeSupport1"), DorleMex.Utils.XPThemeSupport)
    Me.NomeFont.RightToLeft = CType(resources.GetObject("NomeFont.RightToLeft"), System.Windows.Forms.RightToLeft)
    Me.NomeFont.Size = CType(resources.GetObject("NomeFont.Size"), System.Drawing.Size)
    Me.NomeFont.TabIndex = CType(resources.GetObject("NomeFont.TabIndex"), Integer)
    Me.NomeFont.TabStop = CType(resources.GetObject("NomeFont.TabStop"), Boolean)
    Me.NomeFont.Text = resources.GetString("NomeFont.Text")
    Me.NomeFont.Visible = CType(resources.GetObject("NomeFont.Visible"), Boolean)
    '
    'LBackColor
    '
    Me.LBackColor.AccessibleDescription = CType(resources.GetObject("LBackColor.AccessibleDescription"), String)
    Me.LBackColor.AccessibleName = CType(resources.GetObject("LBackColor.AccessibleName"), String)
    Me.LBackColor.Anchor = CType(resources.GetObject("LBackColor.Anchor"), System.Windows.Forms.AnchorStyles)
    Me.LBackColor.AutoSize = CType(resources.GetObject("LBackColor.AutoSize"), Boolean)
    Me.LBackColor.BackColor = System.Drawing.Color.LightBlue
    Me.LBackColor.Dock = CType(resources.GetObject("LBackColor.Dock"), System.Windows.Forms.DockStyle)
    Me.LBackColor.Enabled = CType(resources.GetObject("LBackColor.Enabled"), Boolean)
    Me.LBackColor.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.LBackColor.Font = CType(resources.GetObject("LBackColor.Font"), System.Drawing.Font)
    Me.LBackColor.ForeColor = System.Drawing.SystemColors.ControlText
    Me.LBackColor.Image = CType(resources.GetObject("LBackColor.Image"), System.Drawing.Image)
    Me.LBackColor.ImageAlign = CType(resources.GetObject("LBackColor.ImageAlign"), System.Drawing.ContentAlignment)
    Me.LBackColor.ImageIndex = CType(resources.GetObject("LBackColor.ImageIndex"), Integer)
    Me.LBackColor.ImeMode = CType(resources.GetObject("LBackColor.ImeMode"), System.Windows.Forms.ImeMode)
    Me.LBackColor.Location = CType(resources.GetObject("LBackColor.Location"), System.Drawing.Point)
    Me.LBackColor.Name = "LBackColor"
    Me.LBackColor.RightToLeft = CType(resources.GetObject("LBackColor.RightToLeft"), System.Windows.Forms.RightToLeft)
    Me.LBackColor.Size = CType(resources.GetObject("LBackColor.Size"), System.Drawing.Size)
    Me.LBackColor.TabIndex = CType(resources.GetObject("LBackColor.TabIndex"), Integer)
    Me.LBackColor.Text = resources.GetString("LBackColor.Text")
    Me.LBackColor.TextAlign = CType(resources.GetObject("LBackColor.TextAlign"), System.Drawing.ContentAlignment)
    Me.LBackColor.Visible = CType(resources.GetObject("LBackColor.Visible"), Boolean)
    '
    'CEBackColor
    '
    Me.CEBackColor.AccessibleDescription = CType(resources.GetObject("CEBackColor.AccessibleDescription"), String)
    Me.CEBackColor.AccessibleName = CType(resources.GetObject("CEBackColor.AccessibleName"), String)
    Me.CEBackColor.Anchor = CType(resources.GetObject("CEBackColor.Anchor"), System.Windows.Forms.AnchorStyles)
    Me.CEBackColor.Color = System.Drawing.Color.Black
    Me.CEBackColor.Dock = CType(resources.GetObject("CEBackColor.Dock"), System.Windows.Forms.DockStyle)
    Me.CEBackColor.Enabled = CType(resources.GetObject("CEBackColor.Enabled"), Boolean)
    Me.CEBackColor.ImeMode = CType(resources.GetObject("CEBackColor.ImeMode"), System.Windows.Forms.ImeMode)
    Me.CEBackColor.Location = CType(resources.GetObject("CEBackColor.Location"), System.Drawing.Point)
    Me.CEBackColor.Name = "CEBackColor"
    Me.CEBackColor.Properties.ActionButtonIndex = CType(resources.GetObject("resource.ActionButtonIndex"), Integer)
    Me.CEBackColor.Properties.AllowFocused = CType(resources.GetObject("resource.AllowFocused2"), Boolean)
    Me.CEBackColor.Properties.AutoHeight = CType(resources.GetObject("resource.AutoHeight2"), Boolean)
    Me.CEBackColor.Properties.BorderSides = CType(resources.GetObject("resource.BorderSides2"), DorleMex.XtraEditors.Controls.BorderSide)
    Me.CEBackColor.Properties.BorderStyle = CType(resources.GetObject("resource.BorderStyle2"), DorleMex.XtraEditors.Controls.BorderStyles)
    Me.CEBackColor.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Glyph))
    Me.CEBackColor.Properties.ButtonsBorderStyle = CType(resources.GetObject("resource.ButtonsBorderStyle1"), DorleMex.XtraEditors.Controls.BorderStyles)
    Me.CEBackColor.Properties.CellViewStyle = CType(resources.GetObject("resource.CellViewStyle"), DorleMex.XtraEditors.Controls.CellViewStyle)
    Me.CEBackColor.Properties.CharacterCasing = CType(resources.GetObject("resource.CharacterCasing2"), System.Windows.Forms.CharacterCasing)
    Me.CEBackColor.Properties.CloseUpKey = CType(resources.GetObject("resource.CloseUpKey"), System.Windows.Forms.Keys)
    Me.CEBackColor.Properties.Enabled = CType(resources.GetObject("resource.Enabled2"), Boolean)
    Me.CEBackColor.Properties.FormatString = CType(resources.GetObject("resource.FormatString2"), String)
    Me.CEBackColor.Properties.HideSelection = CType(resources.GetObject("resource.HideSelection2"), Boolean)
    Me.CEBackColor.Properties.IsIntValue = CType(resources.GetObject("resource.IsIntValue"), Boolean)
    Me.CEBackColor.Properties.MaxLength = CType(resources.GetObject("resource.MaxLength2"), Integer)
    Me.CEBackColor.Properties.PopupBorderStyle = CType(resources.GetObject("resource.PopupBorderStyle"), DorleMex.XtraEditors.Controls.PopupBorderStyles)
    Me.CEBackColor.Properties.PopupControlsBorderStyle = CType(resources.GetObject("resource.PopupControlsBorderStyle"), DorleMex.XtraEditors.Controls.BorderStyles)
    Me.CEBackColor.Properties.ReadOnly = CType(resources.GetObject("resource.ReadOnly2"), Boolean)
    Me.CEBackColor.Properties.ShowColorBox = CType(resources.GetObject("resource.ShowColorBox"), Boolean)
    Me.CEBackColor.Properties.ShowDropDown = CType(resources.GetObject("resource.ShowDropDown"), DorleMex.XtraEditors.Controls.ShowDropDown)
    Me.CEBackColor.Properties.ShowPopupShadow = CType(resources.GetObject("resource.ShowPopupShadow"), Boolean)
    Me.CEBackColor.Properties.SyncButtonsBorderStyleWithPopupControls = CType(resources.GetObject("resource.SyncButtonsBorderStyleWithPopupControls"), Boolean)
    Me.CEBackColor.Properties.TextEditStyle = CType(resources.GetObject("resource.TextEditStyle2"), DorleMex.XtraEditors.Controls.TextEditStyles)
    Me.CEBackColor.Properties.XPThemeSupport = CType(resources.GetObject("resource.XPThemeSupport2"), DorleMex.Utils.XPThemeSupport)
    Me.CEBackColor.RightToLeft = CType(resources.GetObject("CEBackColor.RightToLeft"), System.Windows.Forms.RightToLeft)
    Me.CEBackColor.Size = CType(resources.GetObject("CEBackColor.Size"), System.Drawing.Size)
    Me.CEBackColor.TabIndex = CType(resources.GetObject("CEBackColor.TabIndex"), Integer)
    Me.CEBackColor.TabStop = CType(resources.GetObject("CEBackColor.TabStop"), Boolean)
    Me.CEBackColor.Visible = CType(resources.GetObject("CEBackColor.Visible"), Boolean)
    '
    'CEForeColor
    '
    Me.CEForeColor.AccessibleDescription = CType(resources.GetObject("CEForeColor.AccessibleDescription"), String)
    Me.CEForeColor.AccessibleName = CType(resources.GetObject("CEForeColor.AccessibleName"), String)
    Me.CEForeColor.Anchor = CType(resources.GetObject("CEForeColor.Anchor"), System.Windows.Forms.AnchorStyles)
    Me.CEForeColor.Color = System.Drawing.Color.Black
    Me.CEForeColor.Dock = CType(resources.GetObject("CEForeColor.Dock"), System.Windows.Forms.DockStyle)
    Me.CEForeColor.Enabled = CType(resources.GetObject("CEForeColor.Enabled"), Boolean)
    Me.CEForeColor.ImeMode = CType(resources.GetObject("CEForeColor.ImeMode"), System.Windows.Forms.ImeMode)
    Me.CEForeColor.Location = CType(resources.GetObject("CEForeColor.Location"), System.Drawing.Point)
    Me.CEForeColor.Name = "CEForeColor"
    Me.CEForeColor.Properties.ActionButtonIndex = CType(resources.GetObject("resource.ActionButtonIndex1"), Integer)
    Me.CEForeColor.Properties.AllowFocused = CType(resources.GetObject("resource.AllowFocused3"), Boolean)
    Me.CEForeColor.Properties.AutoHeight = CType(resources.GetObject("resource.AutoHeight3"), Boolean)
    Me.CEForeColor.Properties.BorderSides = CType(resources.GetObject("resource.BorderSides3"), DorleMex.XtraEditors.Controls.BorderSide)
    Me.CEForeColor.Properties.BorderStyle = CType(resources.GetObject("resource.BorderStyle3"), DorleMex.XtraEditors.Controls.BorderStyles)
    Me.CEForeColor.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Glyph))
    Me.CEForeColor.Properties.ButtonsBorderStyle = CType(resources.GetObject("resource.ButtonsBorderStyle2"), DorleMex.XtraEditors.Controls.BorderStyles)
    Me.CEForeColor.Properties.CellViewStyle = CType(resources.GetObject("resource.CellViewStyle1"), DorleMex.XtraEditors.Controls.CellViewStyle)
    Me.CEForeColor.Properties.CharacterCasing = CType(resources.GetObject("resource.CharacterCasing3"), System.Windows.Forms.CharacterCasing)
    Me.CEForeColor.Properties.CloseUpKey = CType(resources.GetObject("resource.CloseUpKey1"), System.Windows.Forms.Keys)
    Me.CEForeColor.Properties.Enabled = CType(resources.GetObject("resource.Enabled3"), Boolean)
    Me.CEForeColor.Properties.FormatString = CType(resources.GetObject("resource.FormatString3"), String)
    Me.CEForeColor.Properties.HideSelection = CType(resources.GetObject("resource.HideSelection3"), Boolean)
    Me.CEForeColor.Properties.IsIntValue = CType(resources.GetObject("resource.IsIntValue1"), Boolean)
    Me.CEForeColor.Properties.MaxLength = CType(resources.GetObject("resource.MaxLength3"), Integer)
    Me.CEForeColor.Properties.PopupBorderStyle = CType(resources.GetObject("resource.PopupBorderStyle1"), DorleMex.XtraEditors.Controls.PopupBorderStyles)
    Me.CEForeColor.Properties.PopupControlsBorderStyle = CType(resources.GetObject("resource.PopupControlsBorderStyle1"), DorleMex.XtraEditors.Controls.BorderStyles)
    Me.CEForeColor.Properties.ReadOnly = CType(resources.GetObject("resource.ReadOnly3"), Boolean)
    Me.CEForeColor.Properties.ShowColorBox = CType(resources.GetObject("resource.ShowColorBox1"), Boolean)
    Me.CEForeColor.Properties.ShowDropDown = CType(resources.GetObject("resource.ShowDropDown1"), DorleMex.XtraEditors.Controls.ShowDropDown)
    Me.CEForeColor.Properties.ShowPopupShadow = CType(resources.GetObject("resource.ShowPopupShadow1"), Boolean)
    Me.CEForeColor.Properties.SyncButtonsBorderStyleWithPopupControls = CType(resources.GetObject("resource.SyncButtonsBorderStyleWithPopupControls1"), Boolean)
    Me.CEForeColor.Properties.TextEditStyle = CType(resources.GetObject("resource.TextEditStyle3"), DorleMex.XtraEditors.Controls.TextEditStyles)
    Me.CEForeColor.Properties.XPThemeSupport = CType(resources.GetObject("resource.XPThemeSupport3"), DorleMex.Utils.XPThemeSupport)
    Me.CEForeColor.RightToLeft = CType(resources.GetObject("CEForeColor.RightToLeft"), System.Windows.Forms.RightToLeft)
    Me.CEForeColor.Size = CType(resources.GetObject("CEForeColor.Size"), System.Drawing.Size)
    Me.CEForeColor.TabIndex = CType(resources.GetObject("CEForeColor.TabIndex"), Integer)
    Me.CEForeColor.TabStop = CType(resources.GetObject("CEForeColor.TabStop"), Boolean)
    Me.CEForeColor.Visible = CType(resources.GetObject("CEForeColor.Visible"), Boolean)
    '
    'Stili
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
    Me.Name = "Stili"
    Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
    Me.StartPosition = CType(resources.GetObject("$this.StartPosition"), System.Windows.Forms.FormStartPosition)
    Me.Text = resources.GetString("$this.Text")
    Me.Visible = CType(resources.GetObject("$this.Visible"), Boolean)
    Me.DataEntryPanel.ResumeLayout(False)
    Me.Panel1.ResumeLayout(False)
    CType(Me.Nome, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.NomeFont, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.CEBackColor, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.CEForeColor, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)

  End Sub

#End Region

End Class
End Namespace
