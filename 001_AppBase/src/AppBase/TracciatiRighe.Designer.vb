Namespace AppBase
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TracciatiRighe
    Inherits AppWindows.SinglePageForm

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

    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Intestazione As System.Windows.Forms.Label
    Friend WithEvents LNomeCampoSorgente As System.Windows.Forms.Label
    Friend WithEvents CampoDaA As System.Windows.Forms.Label
    Friend WithEvents NomeCampoSorgente As DorleMex.XtraEditors.TextEdit
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CampoExtDa As DorleMex.XtraEditors.TextEdit
    Friend WithEvents CampoExtA As DorleMex.XtraEditors.TextEdit
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents ImpPreview As AppComponents.TextFileViewer
    Friend WithEvents ImpPrevCM As System.Windows.Forms.ContextMenu
    Friend WithEvents InsLimite As System.Windows.Forms.MenuItem
    Friend WithEvents DelLimite As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents Associa As System.Windows.Forms.MenuItem
    Friend WithEvents LDescrizione As System.Windows.Forms.Label
    Friend WithEvents Descrizione As DorleMex.XtraEditors.TextEdit
    Friend WithEvents ValoreDefault As DorleMex.XtraEditors.LookUpEdit
    Friend WithEvents LTipo As System.Windows.Forms.Label
    Friend WithEvents TipoCampoInt As DorleMex.XtraEditors.LookUpEdit
    Friend WithEvents DescrizioneCombo As DorleMex.XtraEditors.LookUpEdit

    'Richiesto da Progettazione Windows Form
    'Non modificare la procedura utilizzando l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(TracciatiRighe))
        Me.Label7 = New System.Windows.Forms.Label
        Me.Intestazione = New System.Windows.Forms.Label
        Me.LNomeCampoSorgente = New System.Windows.Forms.Label
        Me.CampoDaA = New System.Windows.Forms.Label
        Me.NomeCampoSorgente = New DorleMex.XtraEditors.TextEdit
        Me.CampoExtDa = New DorleMex.XtraEditors.TextEdit
        Me.CampoExtA = New DorleMex.XtraEditors.TextEdit
        Me.Label1 = New System.Windows.Forms.Label
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.ImpPreview = New AppComponents.TextFileViewer
        Me.ImpPrevCM = New System.Windows.Forms.ContextMenu
        Me.InsLimite = New System.Windows.Forms.MenuItem
        Me.DelLimite = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.Associa = New System.Windows.Forms.MenuItem
        Me.LDescrizione = New System.Windows.Forms.Label
        Me.Descrizione = New DorleMex.XtraEditors.TextEdit
        Me.ValoreDefault = New DorleMex.XtraEditors.LookUpEdit
        Me.TipoCampoInt = New DorleMex.XtraEditors.LookUpEdit
        Me.LTipo = New System.Windows.Forms.Label
        Me.DescrizioneCombo = New DorleMex.XtraEditors.LookUpEdit
        Me.DataEntryPanel.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.NomeCampoSorgente, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CampoExtDa, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CampoExtA, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Descrizione, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ValoreDefault, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TipoCampoInt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DescrizioneCombo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataEntryPanel
        '
        Me.DataEntryPanel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.DataEntryPanel.Controls.AddRange(New System.Windows.Forms.Control() {Me.Intestazione, Me.LTipo, Me.TipoCampoInt, Me.ValoreDefault, Me.Descrizione, Me.LDescrizione, Me.ImpPreview, Me.Label1, Me.CampoExtA, Me.CampoExtDa, Me.NomeCampoSorgente, Me.CampoDaA, Me.LNomeCampoSorgente, Me.Label7, Me.DescrizioneCombo})
        Me.DataEntryPanel.Size = CType(resources.GetObject("DataEntryPanel.Size"), System.Drawing.Size)
        Me.DataEntryPanel.Visible = CType(resources.GetObject("DataEntryPanel.Visible"), Boolean)
        '
        'CmdToolBar
        '
        Me.CmdToolBar.Location = CType(resources.GetObject("CmdToolBar.Location"), System.Drawing.Point)
        Me.CmdToolBar.Visible = CType(resources.GetObject("CmdToolBar.Visible"), Boolean)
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
        'LNomeCampoSorgente
        '
        Me.LNomeCampoSorgente.AccessibleDescription = CType(resources.GetObject("LNomeCampoSorgente.AccessibleDescription"), String)
        Me.LNomeCampoSorgente.AccessibleName = CType(resources.GetObject("LNomeCampoSorgente.AccessibleName"), String)
        Me.LNomeCampoSorgente.Anchor = CType(resources.GetObject("LNomeCampoSorgente.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.LNomeCampoSorgente.AutoSize = CType(resources.GetObject("LNomeCampoSorgente.AutoSize"), Boolean)
        Me.LNomeCampoSorgente.BackColor = System.Drawing.Color.LightBlue
        Me.LNomeCampoSorgente.Dock = CType(resources.GetObject("LNomeCampoSorgente.Dock"), System.Windows.Forms.DockStyle)
        Me.LNomeCampoSorgente.Enabled = CType(resources.GetObject("LNomeCampoSorgente.Enabled"), Boolean)
        Me.LNomeCampoSorgente.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LNomeCampoSorgente.Font = CType(resources.GetObject("LNomeCampoSorgente.Font"), System.Drawing.Font)
        Me.LNomeCampoSorgente.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LNomeCampoSorgente.Image = CType(resources.GetObject("LNomeCampoSorgente.Image"), System.Drawing.Image)
        Me.LNomeCampoSorgente.ImageAlign = CType(resources.GetObject("LNomeCampoSorgente.ImageAlign"), System.Drawing.ContentAlignment)
        Me.LNomeCampoSorgente.ImageIndex = CType(resources.GetObject("LNomeCampoSorgente.ImageIndex"), Integer)
        Me.LNomeCampoSorgente.ImeMode = CType(resources.GetObject("LNomeCampoSorgente.ImeMode"), System.Windows.Forms.ImeMode)
        Me.LNomeCampoSorgente.Location = CType(resources.GetObject("LNomeCampoSorgente.Location"), System.Drawing.Point)
        Me.LNomeCampoSorgente.Name = "LNomeCampoSorgente"
        Me.LNomeCampoSorgente.RightToLeft = CType(resources.GetObject("LNomeCampoSorgente.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.LNomeCampoSorgente.Size = CType(resources.GetObject("LNomeCampoSorgente.Size"), System.Drawing.Size)
        Me.LNomeCampoSorgente.TabIndex = CType(resources.GetObject("LNomeCampoSorgente.TabIndex"), Integer)
        Me.LNomeCampoSorgente.Text = resources.GetString("LNomeCampoSorgente.Text")
        Me.LNomeCampoSorgente.TextAlign = CType(resources.GetObject("LNomeCampoSorgente.TextAlign"), System.Drawing.ContentAlignment)
        Me.LNomeCampoSorgente.Visible = CType(resources.GetObject("LNomeCampoSorgente.Visible"), Boolean)
        '
        'CampoDaA
        '
        Me.CampoDaA.AccessibleDescription = CType(resources.GetObject("CampoDaA.AccessibleDescription"), String)
        Me.CampoDaA.AccessibleName = CType(resources.GetObject("CampoDaA.AccessibleName"), String)
        Me.CampoDaA.Anchor = CType(resources.GetObject("CampoDaA.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.CampoDaA.AutoSize = CType(resources.GetObject("CampoDaA.AutoSize"), Boolean)
        Me.CampoDaA.BackColor = System.Drawing.Color.LightBlue
        Me.CampoDaA.Dock = CType(resources.GetObject("CampoDaA.Dock"), System.Windows.Forms.DockStyle)
        Me.CampoDaA.Enabled = CType(resources.GetObject("CampoDaA.Enabled"), Boolean)
        Me.CampoDaA.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CampoDaA.Font = CType(resources.GetObject("CampoDaA.Font"), System.Drawing.Font)
        Me.CampoDaA.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CampoDaA.Image = CType(resources.GetObject("CampoDaA.Image"), System.Drawing.Image)
        Me.CampoDaA.ImageAlign = CType(resources.GetObject("CampoDaA.ImageAlign"), System.Drawing.ContentAlignment)
        Me.CampoDaA.ImageIndex = CType(resources.GetObject("CampoDaA.ImageIndex"), Integer)
        Me.CampoDaA.ImeMode = CType(resources.GetObject("CampoDaA.ImeMode"), System.Windows.Forms.ImeMode)
        Me.CampoDaA.Location = CType(resources.GetObject("CampoDaA.Location"), System.Drawing.Point)
        Me.CampoDaA.Name = "CampoDaA"
        Me.CampoDaA.RightToLeft = CType(resources.GetObject("CampoDaA.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.CampoDaA.Size = CType(resources.GetObject("CampoDaA.Size"), System.Drawing.Size)
        Me.CampoDaA.TabIndex = CType(resources.GetObject("CampoDaA.TabIndex"), Integer)
        Me.CampoDaA.Text = resources.GetString("CampoDaA.Text")
        Me.CampoDaA.TextAlign = CType(resources.GetObject("CampoDaA.TextAlign"), System.Drawing.ContentAlignment)
        Me.CampoDaA.Visible = CType(resources.GetObject("CampoDaA.Visible"), Boolean)
        '
        'NomeCampoSorgente
        '
        Me.NomeCampoSorgente.AccessibleDescription = CType(resources.GetObject("NomeCampoSorgente.AccessibleDescription"), String)
        Me.NomeCampoSorgente.AccessibleName = CType(resources.GetObject("NomeCampoSorgente.AccessibleName"), String)
        Me.NomeCampoSorgente.Anchor = CType(resources.GetObject("NomeCampoSorgente.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.NomeCampoSorgente.Dock = CType(resources.GetObject("NomeCampoSorgente.Dock"), System.Windows.Forms.DockStyle)
        Me.NomeCampoSorgente.Enabled = CType(resources.GetObject("NomeCampoSorgente.Enabled"), Boolean)
        Me.NomeCampoSorgente.ImeMode = CType(resources.GetObject("NomeCampoSorgente.ImeMode"), System.Windows.Forms.ImeMode)
        Me.NomeCampoSorgente.Location = CType(resources.GetObject("NomeCampoSorgente.Location"), System.Drawing.Point)
        Me.NomeCampoSorgente.Name = "NomeCampoSorgente"
        Me.NomeCampoSorgente.Properties.AllowFocused = CType(resources.GetObject("resource.AllowFocused"), Boolean)
        Me.NomeCampoSorgente.Properties.AutoHeight = CType(resources.GetObject("resource.AutoHeight"), Boolean)
        Me.NomeCampoSorgente.Properties.BorderSides = CType(resources.GetObject("resource.BorderSides"), DorleMex.XtraEditors.Controls.BorderSide)
        Me.NomeCampoSorgente.Properties.BorderStyle = CType(resources.GetObject("resource.BorderStyle"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.NomeCampoSorgente.Properties.CharacterCasing = CType(resources.GetObject("resource.CharacterCasing"), System.Windows.Forms.CharacterCasing)
        Me.NomeCampoSorgente.Properties.Enabled = CType(resources.GetObject("resource.Enabled"), Boolean)
        Me.NomeCampoSorgente.Properties.FormatString = CType(resources.GetObject("resource.FormatString"), String)
        Me.NomeCampoSorgente.Properties.HideSelection = CType(resources.GetObject("resource.HideSelection"), Boolean)
        Me.NomeCampoSorgente.Properties.MaskData.BeepOnError = CType(resources.GetObject("resource.BeepOnError"), Boolean)
        Me.NomeCampoSorgente.Properties.MaskData.Blank = resources.GetString("resource.Blank")
        Me.NomeCampoSorgente.Properties.MaskData.EditMask = resources.GetString("resource.EditMask")
        Me.NomeCampoSorgente.Properties.MaskData.IgnoreMaskBlank = CType(resources.GetObject("resource.IgnoreMaskBlank"), Boolean)
        Me.NomeCampoSorgente.Properties.MaskData.MaskType = CType(resources.GetObject("resource.MaskType"), DorleMex.XtraEditors.Controls.MaskType)
        Me.NomeCampoSorgente.Properties.MaskData.SaveLiteral = CType(resources.GetObject("resource.SaveLiteral"), Boolean)
        Me.NomeCampoSorgente.Properties.MaxLength = CType(resources.GetObject("resource.MaxLength"), Integer)
        Me.NomeCampoSorgente.Properties.ReadOnly = CType(resources.GetObject("resource.ReadOnly"), Boolean)
        Me.NomeCampoSorgente.Properties.TextEditStyle = CType(resources.GetObject("resource.TextEditStyle"), DorleMex.XtraEditors.Controls.TextEditStyles)
        Me.NomeCampoSorgente.Properties.XPThemeSupport = CType(resources.GetObject("resource.XPThemeSupport"), DorleMex.Utils.XPThemeSupport)
        Me.NomeCampoSorgente.RightToLeft = CType(resources.GetObject("NomeCampoSorgente.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.NomeCampoSorgente.Size = CType(resources.GetObject("NomeCampoSorgente.Size"), System.Drawing.Size)
        Me.NomeCampoSorgente.TabIndex = CType(resources.GetObject("NomeCampoSorgente.TabIndex"), Integer)
        Me.NomeCampoSorgente.TabStop = CType(resources.GetObject("NomeCampoSorgente.TabStop"), Boolean)
        Me.NomeCampoSorgente.Text = resources.GetString("NomeCampoSorgente.Text")
        Me.NomeCampoSorgente.Visible = CType(resources.GetObject("NomeCampoSorgente.Visible"), Boolean)
        '
        'CampoExtDa
        '
        Me.CampoExtDa.AccessibleDescription = CType(resources.GetObject("CampoExtDa.AccessibleDescription"), String)
        Me.CampoExtDa.AccessibleName = CType(resources.GetObject("CampoExtDa.AccessibleName"), String)
        Me.CampoExtDa.Anchor = CType(resources.GetObject("CampoExtDa.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.CampoExtDa.Dock = CType(resources.GetObject("CampoExtDa.Dock"), System.Windows.Forms.DockStyle)
        Me.CampoExtDa.Enabled = CType(resources.GetObject("CampoExtDa.Enabled"), Boolean)
        Me.CampoExtDa.ImeMode = CType(resources.GetObject("CampoExtDa.ImeMode"), System.Windows.Forms.ImeMode)
        Me.CampoExtDa.Location = CType(resources.GetObject("CampoExtDa.Location"), System.Drawing.Point)
        Me.CampoExtDa.Name = "CampoExtDa"
        Me.CampoExtDa.Properties.AllowFocused = CType(resources.GetObject("resource.AllowFocused1"), Boolean)
        Me.CampoExtDa.Properties.AutoHeight = CType(resources.GetObject("resource.AutoHeight1"), Boolean)
        Me.CampoExtDa.Properties.BorderSides = CType(resources.GetObject("resource.BorderSides1"), DorleMex.XtraEditors.Controls.BorderSide)
        Me.CampoExtDa.Properties.BorderStyle = CType(resources.GetObject("resource.BorderStyle1"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.CampoExtDa.Properties.CharacterCasing = CType(resources.GetObject("resource.CharacterCasing1"), System.Windows.Forms.CharacterCasing)
        Me.CampoExtDa.Properties.Enabled = CType(resources.GetObject("resource.Enabled1"), Boolean)
        Me.CampoExtDa.Properties.FormatString = CType(resources.GetObject("resource.FormatString1"), String)
        Me.CampoExtDa.Properties.HideSelection = CType(resources.GetObject("resource.HideSelection1"), Boolean)
        Me.CampoExtDa.Properties.MaskData.BeepOnError = CType(resources.GetObject("resource.BeepOnError1"), Boolean)
        Me.CampoExtDa.Properties.MaskData.Blank = resources.GetString("resource.Blank1")
        Me.CampoExtDa.Properties.MaskData.EditMask = resources.GetString("resource.EditMask1")
        Me.CampoExtDa.Properties.MaskData.IgnoreMaskBlank = CType(resources.GetObject("resource.IgnoreMaskBlank1"), Boolean)
        Me.CampoExtDa.Properties.MaskData.MaskType = CType(resources.GetObject("resource.MaskType1"), DorleMex.XtraEditors.Controls.MaskType)
        Me.CampoExtDa.Properties.MaskData.SaveLiteral = CType(resources.GetObject("resource.SaveLiteral1"), Boolean)
        Me.CampoExtDa.Properties.MaxLength = CType(resources.GetObject("resource.MaxLength1"), Integer)
        Me.CampoExtDa.Properties.ReadOnly = CType(resources.GetObject("resource.ReadOnly1"), Boolean)
        Me.CampoExtDa.Properties.TextEditStyle = CType(resources.GetObject("resource.TextEditStyle1"), DorleMex.XtraEditors.Controls.TextEditStyles)
        Me.CampoExtDa.Properties.XPThemeSupport = CType(resources.GetObject("resource.XPThemeSupport1"), DorleMex.Utils.XPThemeSupport)
        Me.CampoExtDa.RightToLeft = CType(resources.GetObject("CampoExtDa.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.CampoExtDa.Size = CType(resources.GetObject("CampoExtDa.Size"), System.Drawing.Size)
        Me.CampoExtDa.TabIndex = CType(resources.GetObject("CampoExtDa.TabIndex"), Integer)
        Me.CampoExtDa.TabStop = CType(resources.GetObject("CampoExtDa.TabStop"), Boolean)
        Me.CampoExtDa.Text = resources.GetString("CampoExtDa.Text")
        Me.CampoExtDa.Visible = CType(resources.GetObject("CampoExtDa.Visible"), Boolean)
        '
        'CampoExtA
        '
        Me.CampoExtA.AccessibleDescription = CType(resources.GetObject("CampoExtA.AccessibleDescription"), String)
        Me.CampoExtA.AccessibleName = CType(resources.GetObject("CampoExtA.AccessibleName"), String)
        Me.CampoExtA.Anchor = CType(resources.GetObject("CampoExtA.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.CampoExtA.Dock = CType(resources.GetObject("CampoExtA.Dock"), System.Windows.Forms.DockStyle)
        Me.CampoExtA.Enabled = CType(resources.GetObject("CampoExtA.Enabled"), Boolean)
        Me.CampoExtA.ImeMode = CType(resources.GetObject("CampoExtA.ImeMode"), System.Windows.Forms.ImeMode)
        Me.CampoExtA.Location = CType(resources.GetObject("CampoExtA.Location"), System.Drawing.Point)
        Me.CampoExtA.Name = "CampoExtA"
        Me.CampoExtA.Properties.AllowFocused = CType(resources.GetObject("resource.AllowFocused2"), Boolean)
        Me.CampoExtA.Properties.AutoHeight = CType(resources.GetObject("resource.AutoHeight2"), Boolean)
        Me.CampoExtA.Properties.BorderSides = CType(resources.GetObject("resource.BorderSides2"), DorleMex.XtraEditors.Controls.BorderSide)
        Me.CampoExtA.Properties.BorderStyle = CType(resources.GetObject("resource.BorderStyle2"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.CampoExtA.Properties.CharacterCasing = CType(resources.GetObject("resource.CharacterCasing2"), System.Windows.Forms.CharacterCasing)
        Me.CampoExtA.Properties.Enabled = CType(resources.GetObject("resource.Enabled2"), Boolean)
        Me.CampoExtA.Properties.FormatString = CType(resources.GetObject("resource.FormatString2"), String)
        Me.CampoExtA.Properties.HideSelection = CType(resources.GetObject("resource.HideSelection2"), Boolean)
        Me.CampoExtA.Properties.MaskData.BeepOnError = CType(resources.GetObject("resource.BeepOnError2"), Boolean)
        Me.CampoExtA.Properties.MaskData.Blank = resources.GetString("resource.Blank2")
        Me.CampoExtA.Properties.MaskData.EditMask = resources.GetString("resource.EditMask2")
        Me.CampoExtA.Properties.MaskData.IgnoreMaskBlank = CType(resources.GetObject("resource.IgnoreMaskBlank2"), Boolean)
        Me.CampoExtA.Properties.MaskData.MaskType = CType(resources.GetObject("resource.MaskType2"), DorleMex.XtraEditors.Controls.MaskType)
        Me.CampoExtA.Properties.MaskData.SaveLiteral = CType(resources.GetObject("resource.SaveLiteral2"), Boolean)
        Me.CampoExtA.Properties.MaxLength = CType(resources.GetObject("resource.MaxLength2"), Integer)
        Me.CampoExtA.Properties.ReadOnly = CType(resources.GetObject("resource.ReadOnly2"), Boolean)
        Me.CampoExtA.Properties.TextEditStyle = CType(resources.GetObject("resource.TextEditStyle2"), DorleMex.XtraEditors.Controls.TextEditStyles)
        Me.CampoExtA.Properties.XPThemeSupport = CType(resources.GetObject("resource.XPThemeSupport2"), DorleMex.Utils.XPThemeSupport)
        Me.CampoExtA.RightToLeft = CType(resources.GetObject("CampoExtA.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.CampoExtA.Size = CType(resources.GetObject("CampoExtA.Size"), System.Drawing.Size)
        Me.CampoExtA.TabIndex = CType(resources.GetObject("CampoExtA.TabIndex"), Integer)
        Me.CampoExtA.TabStop = CType(resources.GetObject("CampoExtA.TabStop"), Boolean)
        Me.CampoExtA.Text = resources.GetString("CampoExtA.Text")
        Me.CampoExtA.Visible = CType(resources.GetObject("CampoExtA.Visible"), Boolean)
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
        'ImageList2
        '
        Me.ImageList2.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImageList2.ImageSize = CType(resources.GetObject("ImageList2.ImageSize"), System.Drawing.Size)
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Magenta
        '
        'ImpPreview
        '
        Me.ImpPreview.AccessibleDescription = CType(resources.GetObject("ImpPreview.AccessibleDescription"), String)
        Me.ImpPreview.AccessibleName = CType(resources.GetObject("ImpPreview.AccessibleName"), String)
        Me.ImpPreview.Anchor = CType(resources.GetObject("ImpPreview.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ImpPreview.AutoScroll = CType(resources.GetObject("ImpPreview.AutoScroll"), Boolean)
        Me.ImpPreview.AutoScrollMargin = CType(resources.GetObject("ImpPreview.AutoScrollMargin"), System.Drawing.Size)
        Me.ImpPreview.AutoScrollMinSize = CType(resources.GetObject("ImpPreview.AutoScrollMinSize"), System.Drawing.Size)
        Me.ImpPreview.BackgroundImage = CType(resources.GetObject("ImpPreview.BackgroundImage"), System.Drawing.Image)
        Me.ImpPreview.BorderColor = System.Drawing.Color.Silver
        Me.ImpPreview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ImpPreview.ContextMenu = Me.ImpPrevCM
        Me.ImpPreview.CursorPosition = 0
        Me.ImpPreview.Dock = CType(resources.GetObject("ImpPreview.Dock"), System.Windows.Forms.DockStyle)
        Me.ImpPreview.DockPadding.All = 2
        Me.ImpPreview.Enabled = CType(resources.GetObject("ImpPreview.Enabled"), Boolean)
        Me.ImpPreview.FileName = Nothing
        Me.ImpPreview.Font = CType(resources.GetObject("ImpPreview.Font"), System.Drawing.Font)
        Me.ImpPreview.ImeMode = CType(resources.GetObject("ImpPreview.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ImpPreview.Location = CType(resources.GetObject("ImpPreview.Location"), System.Drawing.Point)
        Me.ImpPreview.Name = "ImpPreview"
        Me.ImpPreview.RightToLeft = CType(resources.GetObject("ImpPreview.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ImpPreview.ShowCursor = False
        Me.ImpPreview.ShowSingleTabChar = True
        Me.ImpPreview.Size = CType(resources.GetObject("ImpPreview.Size"), System.Drawing.Size)
        Me.ImpPreview.TabIndex = CType(resources.GetObject("ImpPreview.TabIndex"), Integer)
        Me.ImpPreview.Visible = CType(resources.GetObject("ImpPreview.Visible"), Boolean)
        '
        'ImpPrevCM
        '
        Me.ImpPrevCM.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.InsLimite, Me.DelLimite, Me.MenuItem1, Me.Associa})
        Me.ImpPrevCM.RightToLeft = CType(resources.GetObject("ImpPrevCM.RightToLeft"), System.Windows.Forms.RightToLeft)
        '
        'InsLimite
        '
        Me.InsLimite.Enabled = CType(resources.GetObject("InsLimite.Enabled"), Boolean)
        Me.InsLimite.Index = 0
        Me.InsLimite.Shortcut = CType(resources.GetObject("InsLimite.Shortcut"), System.Windows.Forms.Shortcut)
        Me.InsLimite.ShowShortcut = CType(resources.GetObject("InsLimite.ShowShortcut"), Boolean)
        Me.InsLimite.Text = resources.GetString("InsLimite.Text")
        Me.InsLimite.Visible = CType(resources.GetObject("InsLimite.Visible"), Boolean)
        '
        'DelLimite
        '
        Me.DelLimite.Enabled = CType(resources.GetObject("DelLimite.Enabled"), Boolean)
        Me.DelLimite.Index = 1
        Me.DelLimite.Shortcut = CType(resources.GetObject("DelLimite.Shortcut"), System.Windows.Forms.Shortcut)
        Me.DelLimite.ShowShortcut = CType(resources.GetObject("DelLimite.ShowShortcut"), Boolean)
        Me.DelLimite.Text = resources.GetString("DelLimite.Text")
        Me.DelLimite.Visible = CType(resources.GetObject("DelLimite.Visible"), Boolean)
        '
        'MenuItem1
        '
        Me.MenuItem1.Enabled = CType(resources.GetObject("MenuItem1.Enabled"), Boolean)
        Me.MenuItem1.Index = 2
        Me.MenuItem1.Shortcut = CType(resources.GetObject("MenuItem1.Shortcut"), System.Windows.Forms.Shortcut)
        Me.MenuItem1.ShowShortcut = CType(resources.GetObject("MenuItem1.ShowShortcut"), Boolean)
        Me.MenuItem1.Text = resources.GetString("MenuItem1.Text")
        Me.MenuItem1.Visible = CType(resources.GetObject("MenuItem1.Visible"), Boolean)
        '
        'Associa
        '
        Me.Associa.Enabled = CType(resources.GetObject("Associa.Enabled"), Boolean)
        Me.Associa.Index = 3
        Me.Associa.Shortcut = CType(resources.GetObject("Associa.Shortcut"), System.Windows.Forms.Shortcut)
        Me.Associa.ShowShortcut = CType(resources.GetObject("Associa.ShowShortcut"), Boolean)
        Me.Associa.Text = resources.GetString("Associa.Text")
        Me.Associa.Visible = CType(resources.GetObject("Associa.Visible"), Boolean)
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
        'Descrizione
        '
        Me.Descrizione.AccessibleDescription = CType(resources.GetObject("Descrizione.AccessibleDescription"), String)
        Me.Descrizione.AccessibleName = CType(resources.GetObject("Descrizione.AccessibleName"), String)
        Me.Descrizione.Anchor = CType(resources.GetObject("Descrizione.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Descrizione.Dock = CType(resources.GetObject("Descrizione.Dock"), System.Windows.Forms.DockStyle)
        Me.Descrizione.Enabled = CType(resources.GetObject("Descrizione.Enabled"), Boolean)
        Me.Descrizione.ImeMode = CType(resources.GetObject("Descrizione.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Descrizione.Location = CType(resources.GetObject("Descrizione.Location"), System.Drawing.Point)
        Me.Descrizione.Name = "Descrizione"
        Me.Descrizione.Properties.AllowFocused = CType(resources.GetObject("resource.AllowFocused3"), Boolean)
        Me.Descrizione.Properties.AutoHeight = CType(resources.GetObject("resource.AutoHeight3"), Boolean)
        Me.Descrizione.Properties.BorderSides = CType(resources.GetObject("resource.BorderSides3"), DorleMex.XtraEditors.Controls.BorderSide)
        Me.Descrizione.Properties.BorderStyle = CType(resources.GetObject("resource.BorderStyle3"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.Descrizione.Properties.CharacterCasing = CType(resources.GetObject("resource.CharacterCasing3"), System.Windows.Forms.CharacterCasing)
        Me.Descrizione.Properties.Enabled = CType(resources.GetObject("resource.Enabled3"), Boolean)
        Me.Descrizione.Properties.FormatString = CType(resources.GetObject("resource.FormatString3"), String)
        Me.Descrizione.Properties.HideSelection = CType(resources.GetObject("resource.HideSelection3"), Boolean)
        Me.Descrizione.Properties.MaskData.BeepOnError = CType(resources.GetObject("resource.BeepOnError3"), Boolean)
        Me.Descrizione.Properties.MaskData.Blank = resources.GetString("resource.Blank3")
        Me.Descrizione.Properties.MaskData.EditMask = resources.GetString("resource.EditMask3")
        Me.Descrizione.Properties.MaskData.IgnoreMaskBlank = CType(resources.GetObject("resource.IgnoreMaskBlank3"), Boolean)
        Me.Descrizione.Properties.MaskData.MaskType = CType(resources.GetObject("resource.MaskType3"), DorleMex.XtraEditors.Controls.MaskType)
        Me.Descrizione.Properties.MaskData.SaveLiteral = CType(resources.GetObject("resource.SaveLiteral3"), Boolean)
        Me.Descrizione.Properties.MaxLength = CType(resources.GetObject("resource.MaxLength3"), Integer)
        Me.Descrizione.Properties.ReadOnly = CType(resources.GetObject("resource.ReadOnly3"), Boolean)
        Me.Descrizione.Properties.TextEditStyle = CType(resources.GetObject("resource.TextEditStyle3"), DorleMex.XtraEditors.Controls.TextEditStyles)
        Me.Descrizione.Properties.XPThemeSupport = CType(resources.GetObject("resource.XPThemeSupport3"), DorleMex.Utils.XPThemeSupport)
        Me.Descrizione.RightToLeft = CType(resources.GetObject("Descrizione.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Descrizione.Size = CType(resources.GetObject("Descrizione.Size"), System.Drawing.Size)
        Me.Descrizione.TabIndex = CType(resources.GetObject("Descrizione.TabIndex"), Integer)
        Me.Descrizione.TabStop = CType(resources.GetObject("Descrizione.TabStop"), Boolean)
        Me.Descrizione.Text = resources.GetString("Descrizione.Text")
        Me.Descrizione.Visible = CType(resources.GetObject("Descrizione.Visible"), Boolean)
        '
        'ValoreDefault
        '
        Me.ValoreDefault.AccessibleDescription = CType(resources.GetObject("ValoreDefault.AccessibleDescription"), String)
        Me.ValoreDefault.AccessibleName = CType(resources.GetObject("ValoreDefault.AccessibleName"), String)
        Me.ValoreDefault.Anchor = CType(resources.GetObject("ValoreDefault.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ValoreDefault.Dock = CType(resources.GetObject("ValoreDefault.Dock"), System.Windows.Forms.DockStyle)
        Me.ValoreDefault.Enabled = CType(resources.GetObject("ValoreDefault.Enabled"), Boolean)
        Me.ValoreDefault.ImeMode = CType(resources.GetObject("ValoreDefault.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ValoreDefault.Location = CType(resources.GetObject("ValoreDefault.Location"), System.Drawing.Point)
        Me.ValoreDefault.Name = "ValoreDefault"
        Me.ValoreDefault.Properties.ActionButtonIndex = CType(resources.GetObject("resource.ActionButtonIndex"), Integer)
        Me.ValoreDefault.Properties.AllowFocused = CType(resources.GetObject("resource.AllowFocused4"), Boolean)
        Me.ValoreDefault.Properties.AutoComplete = CType(resources.GetObject("resource.AutoComplete"), Boolean)
        Me.ValoreDefault.Properties.AutoHeight = CType(resources.GetObject("resource.AutoHeight4"), Boolean)
        Me.ValoreDefault.Properties.AutoSearchColumnIndex = CType(resources.GetObject("resource.AutoSearchColumnIndex"), Integer)
        Me.ValoreDefault.Properties.BorderSides = CType(resources.GetObject("resource.BorderSides4"), DorleMex.XtraEditors.Controls.BorderSide)
        Me.ValoreDefault.Properties.BorderStyle = CType(resources.GetObject("resource.BorderStyle4"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.ValoreDefault.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.ValoreDefault.Properties.ButtonsBorderStyle = CType(resources.GetObject("resource.ButtonsBorderStyle"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.ValoreDefault.Properties.CaseSensitiveSearch = CType(resources.GetObject("resource.CaseSensitiveSearch"), Boolean)
        Me.ValoreDefault.Properties.CharacterCasing = CType(resources.GetObject("resource.CharacterCasing4"), System.Windows.Forms.CharacterCasing)
        Me.ValoreDefault.Properties.CloseUpKey = CType(resources.GetObject("resource.CloseUpKey"), System.Windows.Forms.Keys)
        Me.ValoreDefault.Properties.DropDownRows = CType(resources.GetObject("resource.DropDownRows"), Integer)
        Me.ValoreDefault.Properties.Enabled = CType(resources.GetObject("resource.Enabled4"), Boolean)
        Me.ValoreDefault.Properties.FormatString = CType(resources.GetObject("resource.FormatString4"), String)
        Me.ValoreDefault.Properties.HideSelection = CType(resources.GetObject("resource.HideSelection4"), Boolean)
        Me.ValoreDefault.Properties.HotTrackRows = CType(resources.GetObject("resource.HotTrackRows"), Boolean)
        Me.ValoreDefault.Properties.ImmediatePopup = CType(resources.GetObject("resource.ImmediatePopup"), Boolean)
        Me.ValoreDefault.Properties.MaskData.BeepOnError = CType(resources.GetObject("resource.BeepOnError4"), Boolean)
        Me.ValoreDefault.Properties.MaskData.Blank = resources.GetString("resource.Blank4")
        Me.ValoreDefault.Properties.MaskData.EditMask = resources.GetString("resource.EditMask4")
        Me.ValoreDefault.Properties.MaskData.IgnoreMaskBlank = CType(resources.GetObject("resource.IgnoreMaskBlank4"), Boolean)
        Me.ValoreDefault.Properties.MaskData.MaskType = CType(resources.GetObject("resource.MaskType4"), DorleMex.XtraEditors.Controls.MaskType)
        Me.ValoreDefault.Properties.MaskData.SaveLiteral = CType(resources.GetObject("resource.SaveLiteral4"), Boolean)
        Me.ValoreDefault.Properties.MaxLength = CType(resources.GetObject("resource.MaxLength4"), Integer)
        Me.ValoreDefault.Properties.NullString = resources.GetString("resource.NullString")
        Me.ValoreDefault.Properties.PopupBorderStyle = CType(resources.GetObject("resource.PopupBorderStyle"), DorleMex.XtraEditors.Controls.PopupBorderStyles)
        Me.ValoreDefault.Properties.PopupControlsBorderStyle = CType(resources.GetObject("resource.PopupControlsBorderStyle"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.ValoreDefault.Properties.PopupWidth = CType(resources.GetObject("resource.PopupWidth"), Integer)
        Me.ValoreDefault.Properties.ReadOnly = CType(resources.GetObject("resource.ReadOnly4"), Boolean)
        Me.ValoreDefault.Properties.ShowDropDown = CType(resources.GetObject("resource.ShowDropDown"), DorleMex.XtraEditors.Controls.ShowDropDown)
        Me.ValoreDefault.Properties.ShowFooter = CType(resources.GetObject("resource.ShowFooter"), Boolean)
        Me.ValoreDefault.Properties.ShowHeader = CType(resources.GetObject("resource.ShowHeader"), Boolean)
        Me.ValoreDefault.Properties.ShowLines = CType(resources.GetObject("resource.ShowLines"), Boolean)
        Me.ValoreDefault.Properties.ShowPopupShadow = CType(resources.GetObject("resource.ShowPopupShadow"), Boolean)
        Me.ValoreDefault.Properties.Sizeable = CType(resources.GetObject("resource.Sizeable"), Boolean)
        Me.ValoreDefault.Properties.SyncButtonsBorderStyleWithPopupControls = CType(resources.GetObject("resource.SyncButtonsBorderStyleWithPopupControls"), Boolean)
        Me.ValoreDefault.Properties.TextEditStyle = CType(resources.GetObject("resource.TextEditStyle4"), DorleMex.XtraEditors.Controls.TextEditStyles)
        Me.ValoreDefault.Properties.ThrowExceptionOnInvalidLookUpEditValueType = CType(resources.GetObject("resource.ThrowExceptionOnInvalidLookUpEditValueType"), Boolean)
        Me.ValoreDefault.Properties.XPThemeSupport = CType(resources.GetObject("resource.XPThemeSupport4"), DorleMex.Utils.XPThemeSupport)
        Me.ValoreDefault.RightToLeft = CType(resources.GetObject("ValoreDefault.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ValoreDefault.Size = CType(resources.GetObject("ValoreDefault.Size"), System.Drawing.Size)
        Me.ValoreDefault.TabIndex = CType(resources.GetObject("ValoreDefault.TabIndex"), Integer)
        Me.ValoreDefault.TabStop = CType(resources.GetObject("ValoreDefault.TabStop"), Boolean)
        Me.ValoreDefault.Visible = CType(resources.GetObject("ValoreDefault.Visible"), Boolean)
        '
        'TipoCampoInt
        '
        Me.TipoCampoInt.AccessibleDescription = CType(resources.GetObject("TipoCampoInt.AccessibleDescription"), String)
        Me.TipoCampoInt.AccessibleName = CType(resources.GetObject("TipoCampoInt.AccessibleName"), String)
        Me.TipoCampoInt.Anchor = CType(resources.GetObject("TipoCampoInt.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.TipoCampoInt.Dock = CType(resources.GetObject("TipoCampoInt.Dock"), System.Windows.Forms.DockStyle)
        Me.TipoCampoInt.Enabled = CType(resources.GetObject("TipoCampoInt.Enabled"), Boolean)
        Me.TipoCampoInt.ImeMode = CType(resources.GetObject("TipoCampoInt.ImeMode"), System.Windows.Forms.ImeMode)
        Me.TipoCampoInt.Location = CType(resources.GetObject("TipoCampoInt.Location"), System.Drawing.Point)
        Me.TipoCampoInt.Name = "TipoCampoInt"
        Me.TipoCampoInt.Properties.ActionButtonIndex = CType(resources.GetObject("resource.ActionButtonIndex1"), Integer)
        Me.TipoCampoInt.Properties.AllowFocused = CType(resources.GetObject("resource.AllowFocused5"), Boolean)
        Me.TipoCampoInt.Properties.AutoComplete = CType(resources.GetObject("resource.AutoComplete1"), Boolean)
        Me.TipoCampoInt.Properties.AutoHeight = CType(resources.GetObject("resource.AutoHeight5"), Boolean)
        Me.TipoCampoInt.Properties.AutoSearchColumnIndex = CType(resources.GetObject("resource.AutoSearchColumnIndex1"), Integer)
        Me.TipoCampoInt.Properties.BorderSides = CType(resources.GetObject("resource.BorderSides5"), DorleMex.XtraEditors.Controls.BorderSide)
        Me.TipoCampoInt.Properties.BorderStyle = CType(resources.GetObject("resource.BorderStyle5"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.TipoCampoInt.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.TipoCampoInt.Properties.ButtonsBorderStyle = CType(resources.GetObject("resource.ButtonsBorderStyle1"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.TipoCampoInt.Properties.CaseSensitiveSearch = CType(resources.GetObject("resource.CaseSensitiveSearch1"), Boolean)
        Me.TipoCampoInt.Properties.CharacterCasing = CType(resources.GetObject("resource.CharacterCasing5"), System.Windows.Forms.CharacterCasing)
        Me.TipoCampoInt.Properties.CloseUpKey = CType(resources.GetObject("resource.CloseUpKey1"), System.Windows.Forms.Keys)
        Me.TipoCampoInt.Properties.DropDownRows = CType(resources.GetObject("resource.DropDownRows1"), Integer)
        Me.TipoCampoInt.Properties.Enabled = CType(resources.GetObject("resource.Enabled5"), Boolean)
        Me.TipoCampoInt.Properties.FormatString = CType(resources.GetObject("resource.FormatString5"), String)
        Me.TipoCampoInt.Properties.HideSelection = CType(resources.GetObject("resource.HideSelection5"), Boolean)
        Me.TipoCampoInt.Properties.HotTrackRows = CType(resources.GetObject("resource.HotTrackRows1"), Boolean)
        Me.TipoCampoInt.Properties.ImmediatePopup = CType(resources.GetObject("resource.ImmediatePopup1"), Boolean)
        Me.TipoCampoInt.Properties.MaskData.BeepOnError = CType(resources.GetObject("resource.BeepOnError5"), Boolean)
        Me.TipoCampoInt.Properties.MaskData.Blank = resources.GetString("resource.Blank5")
        Me.TipoCampoInt.Properties.MaskData.EditMask = resources.GetString("resource.EditMask5")
        Me.TipoCampoInt.Properties.MaskData.IgnoreMaskBlank = CType(resources.GetObject("resource.IgnoreMaskBlank5"), Boolean)
        Me.TipoCampoInt.Properties.MaskData.MaskType = CType(resources.GetObject("resource.MaskType5"), DorleMex.XtraEditors.Controls.MaskType)
        Me.TipoCampoInt.Properties.MaskData.SaveLiteral = CType(resources.GetObject("resource.SaveLiteral5"), Boolean)
        Me.TipoCampoInt.Properties.MaxLength = CType(resources.GetObject("resource.MaxLength5"), Integer)
        Me.TipoCampoInt.Properties.NullString = resources.GetString("resource.NullString1")
        Me.TipoCampoInt.Properties.PopupBorderStyle = CType(resources.GetObject("resource.PopupBorderStyle1"), DorleMex.XtraEditors.Controls.PopupBorderStyles)
        Me.TipoCampoInt.Properties.PopupControlsBorderStyle = CType(resources.GetObject("resource.PopupControlsBorderStyle1"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.TipoCampoInt.Properties.PopupWidth = CType(resources.GetObject("resource.PopupWidth1"), Integer)
        Me.TipoCampoInt.Properties.ReadOnly = CType(resources.GetObject("resource.ReadOnly5"), Boolean)
        Me.TipoCampoInt.Properties.ShowDropDown = CType(resources.GetObject("resource.ShowDropDown1"), DorleMex.XtraEditors.Controls.ShowDropDown)
        Me.TipoCampoInt.Properties.ShowFooter = CType(resources.GetObject("resource.ShowFooter1"), Boolean)
        Me.TipoCampoInt.Properties.ShowHeader = CType(resources.GetObject("resource.ShowHeader1"), Boolean)
        Me.TipoCampoInt.Properties.ShowLines = CType(resources.GetObject("resource.ShowLines1"), Boolean)
        Me.TipoCampoInt.Properties.ShowPopupShadow = CType(resources.GetObject("resource.ShowPopupShadow1"), Boolean)
        Me.TipoCampoInt.Properties.Sizeable = CType(resources.GetObject("resource.Sizeable1"), Boolean)
        Me.TipoCampoInt.Properties.SyncButtonsBorderStyleWithPopupControls = CType(resources.GetObject("resource.SyncButtonsBorderStyleWithPopupControls1"), Boolean)
        Me.TipoCampoInt.Properties.TextEditStyle = CType(resources.GetObject("resource.TextEditStyle5"), DorleMex.XtraEditors.Controls.TextEditStyles)
        Me.TipoCampoInt.Properties.ThrowExceptionOnInvalidLookUpEditValueType = CType(resources.GetObject("resource.ThrowExceptionOnInvalidLookUpEditValueType1"), Boolean)
        Me.TipoCampoInt.Properties.XPThemeSupport = CType(resources.GetObject("resource.XPThemeSupport5"), DorleMex.Utils.XPThemeSupport)
        Me.TipoCampoInt.RightToLeft = CType(resources.GetObject("TipoCampoInt.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.TipoCampoInt.Size = CType(resources.GetObject("TipoCampoInt.Size"), System.Drawing.Size)
        Me.TipoCampoInt.TabIndex = CType(resources.GetObject("TipoCampoInt.TabIndex"), Integer)
        Me.TipoCampoInt.TabStop = CType(resources.GetObject("TipoCampoInt.TabStop"), Boolean)
        Me.TipoCampoInt.Visible = CType(resources.GetObject("TipoCampoInt.Visible"), Boolean)
        '
        'LTipo
        '
        Me.LTipo.AccessibleDescription = CType(resources.GetObject("LTipo.AccessibleDescription"), String)
        Me.LTipo.AccessibleName = CType(resources.GetObject("LTipo.AccessibleName"), String)
        Me.LTipo.Anchor = CType(resources.GetObject("LTipo.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.LTipo.AutoSize = CType(resources.GetObject("LTipo.AutoSize"), Boolean)
        Me.LTipo.BackColor = System.Drawing.Color.LightBlue
        Me.LTipo.Dock = CType(resources.GetObject("LTipo.Dock"), System.Windows.Forms.DockStyle)
        Me.LTipo.Enabled = CType(resources.GetObject("LTipo.Enabled"), Boolean)
        Me.LTipo.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LTipo.Font = CType(resources.GetObject("LTipo.Font"), System.Drawing.Font)
        Me.LTipo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LTipo.Image = CType(resources.GetObject("LTipo.Image"), System.Drawing.Image)
        Me.LTipo.ImageAlign = CType(resources.GetObject("LTipo.ImageAlign"), System.Drawing.ContentAlignment)
        Me.LTipo.ImageIndex = CType(resources.GetObject("LTipo.ImageIndex"), Integer)
        Me.LTipo.ImeMode = CType(resources.GetObject("LTipo.ImeMode"), System.Windows.Forms.ImeMode)
        Me.LTipo.Location = CType(resources.GetObject("LTipo.Location"), System.Drawing.Point)
        Me.LTipo.Name = "LTipo"
        Me.LTipo.RightToLeft = CType(resources.GetObject("LTipo.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.LTipo.Size = CType(resources.GetObject("LTipo.Size"), System.Drawing.Size)
        Me.LTipo.TabIndex = CType(resources.GetObject("LTipo.TabIndex"), Integer)
        Me.LTipo.Text = resources.GetString("LTipo.Text")
        Me.LTipo.TextAlign = CType(resources.GetObject("LTipo.TextAlign"), System.Drawing.ContentAlignment)
        Me.LTipo.Visible = CType(resources.GetObject("LTipo.Visible"), Boolean)
        '
        'DescrizioneCombo
        '
        Me.DescrizioneCombo.AccessibleDescription = CType(resources.GetObject("DescrizioneCombo.AccessibleDescription"), String)
        Me.DescrizioneCombo.AccessibleName = CType(resources.GetObject("DescrizioneCombo.AccessibleName"), String)
        Me.DescrizioneCombo.Anchor = CType(resources.GetObject("DescrizioneCombo.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.DescrizioneCombo.Dock = CType(resources.GetObject("DescrizioneCombo.Dock"), System.Windows.Forms.DockStyle)
        Me.DescrizioneCombo.Enabled = CType(resources.GetObject("DescrizioneCombo.Enabled"), Boolean)
        Me.DescrizioneCombo.ImeMode = CType(resources.GetObject("DescrizioneCombo.ImeMode"), System.Windows.Forms.ImeMode)
        Me.DescrizioneCombo.Location = CType(resources.GetObject("DescrizioneCombo.Location"), System.Drawing.Point)
        Me.DescrizioneCombo.Name = "DescrizioneCombo"
        Me.DescrizioneCombo.Properties.ActionButtonIndex = CType(resources.GetObject("resource.ActionButtonIndex2"), Integer)
        Me.DescrizioneCombo.Properties.AllowFocused = CType(resources.GetObject("resource.AllowFocused6"), Boolean)
        Me.DescrizioneCombo.Properties.AutoComplete = CType(resources.GetObject("resource.AutoComplete2"), Boolean)
        Me.DescrizioneCombo.Properties.AutoHeight = CType(resources.GetObject("resource.AutoHeight6"), Boolean)
        Me.DescrizioneCombo.Properties.AutoSearchColumnIndex = CType(resources.GetObject("resource.AutoSearchColumnIndex2"), Integer)
        Me.DescrizioneCombo.Properties.BorderSides = CType(resources.GetObject("resource.BorderSides6"), DorleMex.XtraEditors.Controls.BorderSide)
        Me.DescrizioneCombo.Properties.BorderStyle = CType(resources.GetObject("resource.BorderStyle6"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.DescrizioneCombo.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.DescrizioneCombo.Properties.ButtonsBorderStyle = CType(resources.GetObject("resource.ButtonsBorderStyle2"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.DescrizioneCombo.Properties.CaseSensitiveSearch = CType(resources.GetObject("resource.CaseSensitiveSearch2"), Boolean)
        Me.DescrizioneCombo.Properties.CharacterCasing = CType(resources.GetObject("resource.CharacterCasing6"), System.Windows.Forms.CharacterCasing)
        Me.DescrizioneCombo.Properties.CloseUpKey = CType(resources.GetObject("resource.CloseUpKey2"), System.Windows.Forms.Keys)
        Me.DescrizioneCombo.Properties.DropDownRows = CType(resources.GetObject("resource.DropDownRows2"), Integer)
        Me.DescrizioneCombo.Properties.Enabled = CType(resources.GetObject("resource.Enabled6"), Boolean)
        Me.DescrizioneCombo.Properties.FormatString = CType(resources.GetObject("resource.FormatString6"), String)
        Me.DescrizioneCombo.Properties.HideSelection = CType(resources.GetObject("resource.HideSelection6"), Boolean)
        Me.DescrizioneCombo.Properties.HotTrackRows = CType(resources.GetObject("resource.HotTrackRows2"), Boolean)
        Me.DescrizioneCombo.Properties.ImmediatePopup = CType(resources.GetObject("resource.ImmediatePopup2"), Boolean)
        Me.DescrizioneCombo.Properties.MaskData.BeepOnError = CType(resources.GetObject("resource.BeepOnError6"), Boolean)
        Me.DescrizioneCombo.Properties.MaskData.Blank = resources.GetString("resource.Blank6")
        Me.DescrizioneCombo.Properties.MaskData.EditMask = resources.GetString("resource.EditMask6")
        Me.DescrizioneCombo.Properties.MaskData.IgnoreMaskBlank = CType(resources.GetObject("resource.IgnoreMaskBlank6"), Boolean)
        Me.DescrizioneCombo.Properties.MaskData.MaskType = CType(resources.GetObject("resource.MaskType6"), DorleMex.XtraEditors.Controls.MaskType)
        Me.DescrizioneCombo.Properties.MaskData.SaveLiteral = CType(resources.GetObject("resource.SaveLiteral6"), Boolean)
        Me.DescrizioneCombo.Properties.MaxLength = CType(resources.GetObject("resource.MaxLength6"), Integer)
        Me.DescrizioneCombo.Properties.NullString = resources.GetString("resource.NullString2")
        Me.DescrizioneCombo.Properties.PopupBorderStyle = CType(resources.GetObject("resource.PopupBorderStyle2"), DorleMex.XtraEditors.Controls.PopupBorderStyles)
        Me.DescrizioneCombo.Properties.PopupControlsBorderStyle = CType(resources.GetObject("resource.PopupControlsBorderStyle2"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.DescrizioneCombo.Properties.PopupWidth = CType(resources.GetObject("resource.PopupWidth2"), Integer)
        Me.DescrizioneCombo.Properties.ReadOnly = CType(resources.GetObject("resource.ReadOnly6"), Boolean)
        Me.DescrizioneCombo.Properties.ShowDropDown = CType(resources.GetObject("resource.ShowDropDown2"), DorleMex.XtraEditors.Controls.ShowDropDown)
        Me.DescrizioneCombo.Properties.ShowFooter = CType(resources.GetObject("resource.ShowFooter2"), Boolean)
        Me.DescrizioneCombo.Properties.ShowHeader = CType(resources.GetObject("resource.ShowHeader2"), Boolean)
        Me.DescrizioneCombo.Properties.ShowLines = CType(resources.GetObject("resource.ShowLines2"), Boolean)
        Me.DescrizioneCombo.Properties.ShowPopupShadow = CType(resources.GetObject("resource.ShowPopupShadow2"), Boolean)
        Me.DescrizioneCombo.Properties.Sizeable = CType(resources.GetObject("resource.Sizeable2"), Boolean)
        Me.DescrizioneCombo.Properties.SyncButtonsBorderStyleWithPopupControls = CType(resources.GetObject("resource.SyncButtonsBorderStyleWithPopupControls2"), Boolean)
        Me.DescrizioneCombo.Properties.TextEditStyle = CType(resources.GetObject("resource.TextEditStyle6"), DorleMex.XtraEditors.Controls.TextEditStyles)
        Me.DescrizioneCombo.Properties.ThrowExceptionOnInvalidLookUpEditValueType = CType(resources.GetObject("resource.ThrowExceptionOnInvalidLookUpEditValueType2"), Boolean)
        Me.DescrizioneCombo.Properties.XPThemeSupport = CType(resources.GetObject("resource.XPThemeSupport6"), DorleMex.Utils.XPThemeSupport)
        Me.DescrizioneCombo.RightToLeft = CType(resources.GetObject("DescrizioneCombo.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.DescrizioneCombo.Size = CType(resources.GetObject("DescrizioneCombo.Size"), System.Drawing.Size)
        Me.DescrizioneCombo.TabIndex = CType(resources.GetObject("DescrizioneCombo.TabIndex"), Integer)
        Me.DescrizioneCombo.TabStop = CType(resources.GetObject("DescrizioneCombo.TabStop"), Boolean)
        Me.DescrizioneCombo.Visible = CType(resources.GetObject("DescrizioneCombo.Visible"), Boolean)
        '
        'TracciatiRighe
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
        Me.Name = "TracciatiRighe"
        Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.StartPosition = CType(resources.GetObject("$this.StartPosition"), System.Windows.Forms.FormStartPosition)
        Me.Text = resources.GetString("$this.Text")
        Me.Visible = CType(resources.GetObject("$this.Visible"), Boolean)
        Me.DataEntryPanel.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        CType(Me.NomeCampoSorgente, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CampoExtDa, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CampoExtA, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Descrizione, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ValoreDefault, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TipoCampoInt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DescrizioneCombo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
