Namespace AppBase
Partial Public Class TabelleCelleUnione

#Region " Codice generato da Progettazione Windows Form "

    'Form esegue l'override del metodo Dispose per ripulire l'elenco dei componenti.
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

    Friend WithEvents Intestazione As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents LDescrizione As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PosRiga As DorleMex.XtraEditors.TextEdit
    Friend WithEvents DescPosCol As DorleMex.XtraEditors.TextEdit
    Friend WithEvents Lunghezza As DorleMex.XtraEditors.TextEdit
    Friend WithEvents Larghezza As DorleMex.XtraEditors.TextEdit

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(TabelleCelleUnione))
        Me.Intestazione = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.PosRiga = New DorleMex.XtraEditors.TextEdit
        Me.DescPosCol = New DorleMex.XtraEditors.TextEdit
        Me.Lunghezza = New DorleMex.XtraEditors.TextEdit
        Me.Larghezza = New DorleMex.XtraEditors.TextEdit
        Me.LDescrizione = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.DataEntryPanel.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.PosRiga, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DescPosCol, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Lunghezza, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Larghezza, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Splitter1
        '
        Me.Splitter1.Size = CType(resources.GetObject("Splitter1.Size"), System.Drawing.Size)
        Me.Splitter1.Visible = CType(resources.GetObject("Splitter1.Visible"), Boolean)
        '
        'DataEntryPanel
        '
        Me.DataEntryPanel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.DataEntryPanel.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label2, Me.Label1, Me.LDescrizione, Me.Larghezza, Me.Lunghezza, Me.DescPosCol, Me.PosRiga, Me.Intestazione, Me.Label7})
        Me.DataEntryPanel.Size = CType(resources.GetObject("DataEntryPanel.Size"), System.Drawing.Size)
        Me.DataEntryPanel.Visible = CType(resources.GetObject("DataEntryPanel.Visible"), Boolean)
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
        'FormStatusBar
        '
        Me.FormStatusBar.Location = CType(resources.GetObject("FormStatusBar.Location"), System.Drawing.Point)
        '
        'ListGrid
        '
        Me.ListGrid.Size = CType(resources.GetObject("ListGrid.Size"), System.Drawing.Size)
        Me.ListGrid.Visible = CType(resources.GetObject("ListGrid.Visible"), Boolean)
        '
        'CmdToolBar
        '
        Me.CmdToolBar.Visible = CType(resources.GetObject("CmdToolBar.Visible"), Boolean)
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
        'PosRiga
        '
        Me.PosRiga.AccessibleDescription = CType(resources.GetObject("PosRiga.AccessibleDescription"), String)
        Me.PosRiga.AccessibleName = CType(resources.GetObject("PosRiga.AccessibleName"), String)
        Me.PosRiga.Anchor = CType(resources.GetObject("PosRiga.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.PosRiga.Dock = CType(resources.GetObject("PosRiga.Dock"), System.Windows.Forms.DockStyle)
        Me.PosRiga.Enabled = CType(resources.GetObject("PosRiga.Enabled"), Boolean)
        Me.PosRiga.ImeMode = CType(resources.GetObject("PosRiga.ImeMode"), System.Windows.Forms.ImeMode)
        Me.PosRiga.Location = CType(resources.GetObject("PosRiga.Location"), System.Drawing.Point)
        Me.PosRiga.Name = "PosRiga"
        Me.PosRiga.Properties.AllowFocused = CType(resources.GetObject("resource.AllowFocused"), Boolean)
        Me.PosRiga.Properties.AutoHeight = CType(resources.GetObject("resource.AutoHeight"), Boolean)
        Me.PosRiga.Properties.BorderSides = CType(resources.GetObject("resource.BorderSides"), DorleMex.XtraEditors.Controls.BorderSide)
        Me.PosRiga.Properties.BorderStyle = CType(resources.GetObject("resource.BorderStyle"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.PosRiga.Properties.CharacterCasing = CType(resources.GetObject("resource.CharacterCasing"), System.Windows.Forms.CharacterCasing)
        Me.PosRiga.Properties.Enabled = CType(resources.GetObject("resource.Enabled"), Boolean)
        Me.PosRiga.Properties.FormatString = CType(resources.GetObject("resource.FormatString"), String)
        Me.PosRiga.Properties.HideSelection = CType(resources.GetObject("resource.HideSelection"), Boolean)
        Me.PosRiga.Properties.MaskData.BeepOnError = CType(resources.GetObject("resource.BeepOnError"), Boolean)
        Me.PosRiga.Properties.MaskData.Blank = resources.GetString("resource.Blank")
        Me.PosRiga.Properties.MaskData.EditMask = resources.GetString("resource.EditMask")
        Me.PosRiga.Properties.MaskData.IgnoreMaskBlank = CType(resources.GetObject("resource.IgnoreMaskBlank"), Boolean)
        Me.PosRiga.Properties.MaskData.MaskType = CType(resources.GetObject("resource.MaskType"), DorleMex.XtraEditors.Controls.MaskType)
        Me.PosRiga.Properties.MaskData.SaveLiteral = CType(resources.GetObject("resource.SaveLiteral"), Boolean)
        Me.PosRiga.Properties.MaxLength = CType(resources.GetObject("resource.MaxLength"), Integer)
        Me.PosRiga.Properties.ReadOnly = CType(resources.GetObject("resource.ReadOnly"), Boolean)
        Me.PosRiga.Properties.TextEditStyle = CType(resources.GetObject("resource.TextEditStyle"), DorleMex.XtraEditors.Controls.TextEditStyles)
        Me.PosRiga.Properties.XPThemeSupport = CType(resources.GetObject("resource.XPThemeSupport"), DorleMex.Utils.XPThemeSupport)
        Me.PosRiga.RightToLeft = CType(resources.GetObject("PosRiga.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.PosRiga.Size = CType(resources.GetObject("PosRiga.Size"), System.Drawing.Size)
        Me.PosRiga.TabIndex = CType(resources.GetObject("PosRiga.TabIndex"), Integer)
        Me.PosRiga.TabStop = CType(resources.GetObject("PosRiga.TabStop"), Boolean)
        Me.PosRiga.Text = resources.GetString("PosRiga.Text")
        Me.PosRiga.Visible = CType(resources.GetObject("PosRiga.Visible"), Boolean)
        '
        'DescPosCol
        '
        Me.DescPosCol.AccessibleDescription = CType(resources.GetObject("DescPosCol.AccessibleDescription"), String)
        Me.DescPosCol.AccessibleName = CType(resources.GetObject("DescPosCol.AccessibleName"), String)
        Me.DescPosCol.Anchor = CType(resources.GetObject("DescPosCol.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.DescPosCol.Dock = CType(resources.GetObject("DescPosCol.Dock"), System.Windows.Forms.DockStyle)
        Me.DescPosCol.Enabled = CType(resources.GetObject("DescPosCol.Enabled"), Boolean)
        Me.DescPosCol.ImeMode = CType(resources.GetObject("DescPosCol.ImeMode"), System.Windows.Forms.ImeMode)
        Me.DescPosCol.Location = CType(resources.GetObject("DescPosCol.Location"), System.Drawing.Point)
        Me.DescPosCol.Name = "DescPosCol"
        Me.DescPosCol.Properties.AllowFocused = CType(resources.GetObject("resource.AllowFocused1"), Boolean)
        Me.DescPosCol.Properties.AutoHeight = CType(resources.GetObject("resource.AutoHeight1"), Boolean)
        Me.DescPosCol.Properties.BorderSides = CType(resources.GetObject("resource.BorderSides1"), DorleMex.XtraEditors.Controls.BorderSide)
        Me.DescPosCol.Properties.BorderStyle = CType(resources.GetObject("resource.BorderStyle1"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.DescPosCol.Properties.CharacterCasing = CType(resources.GetObject("resource.CharacterCasing1"), System.Windows.Forms.CharacterCasing)
        Me.DescPosCol.Properties.Enabled = CType(resources.GetObject("resource.Enabled1"), Boolean)
        Me.DescPosCol.Properties.FormatString = CType(resources.GetObject("resource.FormatString1"), String)
        Me.DescPosCol.Properties.HideSelection = CType(resources.GetObject("resource.HideSelection1"), Boolean)
        Me.DescPosCol.Properties.MaskData.BeepOnError = CType(resources.GetObject("resource.BeepOnError1"), Boolean)
        Me.DescPosCol.Properties.MaskData.Blank = resources.GetString("resource.Blank1")
        Me.DescPosCol.Properties.MaskData.EditMask = resources.GetString("resource.EditMask1")
        Me.DescPosCol.Properties.MaskData.IgnoreMaskBlank = CType(resources.GetObject("resource.IgnoreMaskBlank1"), Boolean)
        Me.DescPosCol.Properties.MaskData.MaskType = CType(resources.GetObject("resource.MaskType1"), DorleMex.XtraEditors.Controls.MaskType)
        Me.DescPosCol.Properties.MaskData.SaveLiteral = CType(resources.GetObject("resource.SaveLiteral1"), Boolean)
        Me.DescPosCol.Properties.MaxLength = CType(resources.GetObject("resource.MaxLength1"), Integer)
        Me.DescPosCol.Properties.ReadOnly = CType(resources.GetObject("resource.ReadOnly1"), Boolean)
        Me.DescPosCol.Properties.TextEditStyle = CType(resources.GetObject("resource.TextEditStyle1"), DorleMex.XtraEditors.Controls.TextEditStyles)
        Me.DescPosCol.Properties.XPThemeSupport = CType(resources.GetObject("resource.XPThemeSupport1"), DorleMex.Utils.XPThemeSupport)
        Me.DescPosCol.RightToLeft = CType(resources.GetObject("DescPosCol.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.DescPosCol.Size = CType(resources.GetObject("DescPosCol.Size"), System.Drawing.Size)
        Me.DescPosCol.TabIndex = CType(resources.GetObject("DescPosCol.TabIndex"), Integer)
        Me.DescPosCol.TabStop = CType(resources.GetObject("DescPosCol.TabStop"), Boolean)
        Me.DescPosCol.Text = resources.GetString("DescPosCol.Text")
        Me.DescPosCol.Visible = CType(resources.GetObject("DescPosCol.Visible"), Boolean)
        '
        'Lunghezza
        '
        Me.Lunghezza.AccessibleDescription = CType(resources.GetObject("Lunghezza.AccessibleDescription"), String)
        Me.Lunghezza.AccessibleName = CType(resources.GetObject("Lunghezza.AccessibleName"), String)
        Me.Lunghezza.Anchor = CType(resources.GetObject("Lunghezza.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Lunghezza.Dock = CType(resources.GetObject("Lunghezza.Dock"), System.Windows.Forms.DockStyle)
        Me.Lunghezza.Enabled = CType(resources.GetObject("Lunghezza.Enabled"), Boolean)
        Me.Lunghezza.ImeMode = CType(resources.GetObject("Lunghezza.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Lunghezza.Location = CType(resources.GetObject("Lunghezza.Location"), System.Drawing.Point)
        Me.Lunghezza.Name = "Lunghezza"
        Me.Lunghezza.Properties.AllowFocused = CType(resources.GetObject("resource.AllowFocused2"), Boolean)
        Me.Lunghezza.Properties.AutoHeight = CType(resources.GetObject("resource.AutoHeight2"), Boolean)
        Me.Lunghezza.Properties.BorderSides = CType(resources.GetObject("resource.BorderSides2"), DorleMex.XtraEditors.Controls.BorderSide)
        Me.Lunghezza.Properties.BorderStyle = CType(resources.GetObject("resource.BorderStyle2"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.Lunghezza.Properties.CharacterCasing = CType(resources.GetObject("resource.CharacterCasing2"), System.Windows.Forms.CharacterCasing)
        Me.Lunghezza.Properties.Enabled = CType(resources.GetObject("resource.Enabled2"), Boolean)
        Me.Lunghezza.Properties.FormatString = CType(resources.GetObject("resource.FormatString2"), String)
        Me.Lunghezza.Properties.HideSelection = CType(resources.GetObject("resource.HideSelection2"), Boolean)
        Me.Lunghezza.Properties.MaskData.BeepOnError = CType(resources.GetObject("resource.BeepOnError2"), Boolean)
        Me.Lunghezza.Properties.MaskData.Blank = resources.GetString("resource.Blank2")
        Me.Lunghezza.Properties.MaskData.EditMask = resources.GetString("resource.EditMask2")
        Me.Lunghezza.Properties.MaskData.IgnoreMaskBlank = CType(resources.GetObject("resource.IgnoreMaskBlank2"), Boolean)
        Me.Lunghezza.Properties.MaskData.MaskType = CType(resources.GetObject("resource.MaskType2"), DorleMex.XtraEditors.Controls.MaskType)
        Me.Lunghezza.Properties.MaskData.SaveLiteral = CType(resources.GetObject("resource.SaveLiteral2"), Boolean)
        Me.Lunghezza.Properties.MaxLength = CType(resources.GetObject("resource.MaxLength2"), Integer)
        Me.Lunghezza.Properties.ReadOnly = CType(resources.GetObject("resource.ReadOnly2"), Boolean)
        Me.Lunghezza.Properties.TextEditStyle = CType(resources.GetObject("resource.TextEditStyle2"), DorleMex.XtraEditors.Controls.TextEditStyles)
        Me.Lunghezza.Properties.XPThemeSupport = CType(resources.GetObject("resource.XPThemeSupport2"), DorleMex.Utils.XPThemeSupport)
        Me.Lunghezza.RightToLeft = CType(resources.GetObject("Lunghezza.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Lunghezza.Size = CType(resources.GetObject("Lunghezza.Size"), System.Drawing.Size)
        Me.Lunghezza.TabIndex = CType(resources.GetObject("Lunghezza.TabIndex"), Integer)
        Me.Lunghezza.TabStop = CType(resources.GetObject("Lunghezza.TabStop"), Boolean)
        Me.Lunghezza.Text = resources.GetString("Lunghezza.Text")
        Me.Lunghezza.Visible = CType(resources.GetObject("Lunghezza.Visible"), Boolean)
        '
        'Larghezza
        '
        Me.Larghezza.AccessibleDescription = CType(resources.GetObject("Larghezza.AccessibleDescription"), String)
        Me.Larghezza.AccessibleName = CType(resources.GetObject("Larghezza.AccessibleName"), String)
        Me.Larghezza.Anchor = CType(resources.GetObject("Larghezza.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Larghezza.Dock = CType(resources.GetObject("Larghezza.Dock"), System.Windows.Forms.DockStyle)
        Me.Larghezza.Enabled = CType(resources.GetObject("Larghezza.Enabled"), Boolean)
        Me.Larghezza.ImeMode = CType(resources.GetObject("Larghezza.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Larghezza.Location = CType(resources.GetObject("Larghezza.Location"), System.Drawing.Point)
        Me.Larghezza.Name = "Larghezza"
        Me.Larghezza.Properties.AllowFocused = CType(resources.GetObject("resource.AllowFocused3"), Boolean)
        Me.Larghezza.Properties.AutoHeight = CType(resources.GetObject("resource.AutoHeight3"), Boolean)
        Me.Larghezza.Properties.BorderSides = CType(resources.GetObject("resource.BorderSides3"), DorleMex.XtraEditors.Controls.BorderSide)
        Me.Larghezza.Properties.BorderStyle = CType(resources.GetObject("resource.BorderStyle3"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.Larghezza.Properties.CharacterCasing = CType(resources.GetObject("resource.CharacterCasing3"), System.Windows.Forms.CharacterCasing)
        Me.Larghezza.Properties.Enabled = CType(resources.GetObject("resource.Enabled3"), Boolean)
        Me.Larghezza.Properties.FormatString = CType(resources.GetObject("resource.FormatString3"), String)
        Me.Larghezza.Properties.HideSelection = CType(resources.GetObject("resource.HideSelection3"), Boolean)
        Me.Larghezza.Properties.MaskData.BeepOnError = CType(resources.GetObject("resource.BeepOnError3"), Boolean)
        Me.Larghezza.Properties.MaskData.Blank = resources.GetString("resource.Blank3")
        Me.Larghezza.Properties.MaskData.EditMask = resources.GetString("resource.EditMask3")
        Me.Larghezza.Properties.MaskData.IgnoreMaskBlank = CType(resources.GetObject("resource.IgnoreMaskBlank3"), Boolean)
        Me.Larghezza.Properties.MaskData.MaskType = CType(resources.GetObject("resource.MaskType3"), DorleMex.XtraEditors.Controls.MaskType)
        Me.Larghezza.Properties.MaskData.SaveLiteral = CType(resources.GetObject("resource.SaveLiteral3"), Boolean)
        Me.Larghezza.Properties.MaxLength = CType(resources.GetObject("resource.MaxLength3"), Integer)
        Me.Larghezza.Properties.ReadOnly = CType(resources.GetObject("resource.ReadOnly3"), Boolean)
        Me.Larghezza.Properties.TextEditStyle = CType(resources.GetObject("resource.TextEditStyle3"), DorleMex.XtraEditors.Controls.TextEditStyles)
        Me.Larghezza.Properties.XPThemeSupport = CType(resources.GetObject("resource.XPThemeSupport3"), DorleMex.Utils.XPThemeSupport)
        Me.Larghezza.RightToLeft = CType(resources.GetObject("Larghezza.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Larghezza.Size = CType(resources.GetObject("Larghezza.Size"), System.Drawing.Size)
        Me.Larghezza.TabIndex = CType(resources.GetObject("Larghezza.TabIndex"), Integer)
        Me.Larghezza.TabStop = CType(resources.GetObject("Larghezza.TabStop"), Boolean)
        Me.Larghezza.Text = resources.GetString("Larghezza.Text")
        Me.Larghezza.Visible = CType(resources.GetObject("Larghezza.Visible"), Boolean)
        '
        'LDescrizione
        '
        Me.LDescrizione.AccessibleDescription = CType(resources.GetObject("LDescrizione.AccessibleDescription"), String)
        Me.LDescrizione.AccessibleName = CType(resources.GetObject("LDescrizione.AccessibleName"), String)
        Me.LDescrizione.Anchor = CType(resources.GetObject("LDescrizione.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.LDescrizione.AutoSize = CType(resources.GetObject("LDescrizione.AutoSize"), Boolean)
        Me.LDescrizione.BackColor = System.Drawing.Color.LightBlue
        Me.LDescrizione.Dock = CType(resources.GetObject("LDescrizione.Dock"), System.Windows.Forms.DockStyle)
        Me.LDescrizione.Enabled = CType(resources.GetObject("LDescrizione.Enabled"), Boolean)
        Me.LDescrizione.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LDescrizione.Font = CType(resources.GetObject("LDescrizione.Font"), System.Drawing.Font)
        Me.LDescrizione.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LDescrizione.Image = CType(resources.GetObject("LDescrizione.Image"), System.Drawing.Image)
        Me.LDescrizione.ImageAlign = CType(resources.GetObject("LDescrizione.ImageAlign"), System.Drawing.ContentAlignment)
        Me.LDescrizione.ImageIndex = CType(resources.GetObject("LDescrizione.ImageIndex"), Integer)
        Me.LDescrizione.ImeMode = CType(resources.GetObject("LDescrizione.ImeMode"), System.Windows.Forms.ImeMode)
        Me.LDescrizione.Location = CType(resources.GetObject("LDescrizione.Location"), System.Drawing.Point)
        Me.LDescrizione.Name = "LDescrizione"
        Me.LDescrizione.RightToLeft = CType(resources.GetObject("LDescrizione.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.LDescrizione.Size = CType(resources.GetObject("LDescrizione.Size"), System.Drawing.Size)
        Me.LDescrizione.TabIndex = CType(resources.GetObject("LDescrizione.TabIndex"), Integer)
        Me.LDescrizione.Text = resources.GetString("LDescrizione.Text")
        Me.LDescrizione.TextAlign = CType(resources.GetObject("LDescrizione.TextAlign"), System.Drawing.ContentAlignment)
        Me.LDescrizione.Visible = CType(resources.GetObject("LDescrizione.Visible"), Boolean)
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
        'TabelleCelleUnione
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
        Me.Name = "TabelleCelleUnione"
        Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.StartPosition = CType(resources.GetObject("$this.StartPosition"), System.Windows.Forms.FormStartPosition)
        Me.Text = resources.GetString("$this.Text")
        Me.Visible = CType(resources.GetObject("$this.Visible"), Boolean)
        Me.DataEntryPanel.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        CType(Me.PosRiga, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DescPosCol, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Lunghezza, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Larghezza, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
End Namespace
