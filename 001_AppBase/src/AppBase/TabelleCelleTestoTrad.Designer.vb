Imports DorleMex.XtraEditors.Controls
Namespace AppBase
Partial Class TabelleCelleTestoTrad

    ' Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents CodTraduzione As DorleMex.XtraEditors.LookUpEdit
    Friend WithEvents LCodTradDef As System.Windows.Forms.Label
    Friend WithEvents Descrizione As DorleMex.XtraEditors.MemoEdit
    Friend WithEvents LDescrizione As System.Windows.Forms.Label
    Friend WithEvents Intestazione As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(TabelleCelleTestoTrad))
        Me.CodTraduzione = New DorleMex.XtraEditors.LookUpEdit
        Me.LCodTradDef = New System.Windows.Forms.Label
        Me.Descrizione = New DorleMex.XtraEditors.MemoEdit
        Me.LDescrizione = New System.Windows.Forms.Label
        Me.Intestazione = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.DataEntryPanel.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.CodTraduzione, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Descrizione, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataEntryPanel
        '
        Me.DataEntryPanel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.DataEntryPanel.Controls.AddRange(New System.Windows.Forms.Control() {Me.CodTraduzione, Me.LCodTradDef, Me.Descrizione, Me.LDescrizione, Me.Intestazione, Me.Label7})
        Me.DataEntryPanel.Size = CType(resources.GetObject("DataEntryPanel.Size"), System.Drawing.Size)
        Me.DataEntryPanel.Visible = CType(resources.GetObject("DataEntryPanel.Visible"), Boolean)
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
        'Panel1
        '
        Me.Panel1.Size = CType(resources.GetObject("Panel1.Size"), System.Drawing.Size)
        Me.Panel1.Visible = CType(resources.GetObject("Panel1.Visible"), Boolean)
        '
        'Splitter1
        '
        Me.Splitter1.Size = CType(resources.GetObject("Splitter1.Size"), System.Drawing.Size)
        Me.Splitter1.Visible = CType(resources.GetObject("Splitter1.Visible"), Boolean)
        '
        'CodTraduzione
        '
        Me.CodTraduzione.AccessibleDescription = CType(resources.GetObject("CodTraduzione.AccessibleDescription"), String)
        Me.CodTraduzione.AccessibleName = CType(resources.GetObject("CodTraduzione.AccessibleName"), String)
        Me.CodTraduzione.Anchor = CType(resources.GetObject("CodTraduzione.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.CodTraduzione.Dock = CType(resources.GetObject("CodTraduzione.Dock"), System.Windows.Forms.DockStyle)
        Me.CodTraduzione.Enabled = CType(resources.GetObject("CodTraduzione.Enabled"), Boolean)
        Me.CodTraduzione.ImeMode = CType(resources.GetObject("CodTraduzione.ImeMode"), System.Windows.Forms.ImeMode)
        Me.CodTraduzione.Location = CType(resources.GetObject("CodTraduzione.Location"), System.Drawing.Point)
        Me.CodTraduzione.Name = "CodTraduzione"
        Me.CodTraduzione.Properties.ActionButtonIndex = CType(resources.GetObject("resource.ActionButtonIndex"), Integer)
        Me.CodTraduzione.Properties.AllowFocused = CType(resources.GetObject("resource.AllowFocused"), Boolean)
        Me.CodTraduzione.Properties.AutoComplete = CType(resources.GetObject("resource.AutoComplete"), Boolean)
        Me.CodTraduzione.Properties.AutoHeight = CType(resources.GetObject("resource.AutoHeight"), Boolean)
        Me.CodTraduzione.Properties.AutoSearchColumnIndex = CType(resources.GetObject("resource.AutoSearchColumnIndex"), Integer)
        Me.CodTraduzione.Properties.BorderSides = CType(resources.GetObject("resource.BorderSides"), DorleMex.XtraEditors.Controls.BorderSide)
        Me.CodTraduzione.Properties.BorderStyle = CType(resources.GetObject("resource.BorderStyle"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.CodTraduzione.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.CodTraduzione.Properties.ButtonsBorderStyle = CType(resources.GetObject("resource.ButtonsBorderStyle"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.CodTraduzione.Properties.CaseSensitiveSearch = CType(resources.GetObject("resource.CaseSensitiveSearch"), Boolean)
        Me.CodTraduzione.Properties.CharacterCasing = CType(resources.GetObject("resource.CharacterCasing"), System.Windows.Forms.CharacterCasing)
        Me.CodTraduzione.Properties.CloseUpKey = CType(resources.GetObject("resource.CloseUpKey"), System.Windows.Forms.Keys)
        Me.CodTraduzione.Properties.DropDownRows = CType(resources.GetObject("resource.DropDownRows"), Integer)
        Me.CodTraduzione.Properties.Enabled = CType(resources.GetObject("resource.Enabled"), Boolean)
        Me.CodTraduzione.Properties.FormatString = CType(resources.GetObject("resource.FormatString"), String)
        Me.CodTraduzione.Properties.HideSelection = CType(resources.GetObject("resource.HideSelection"), Boolean)
        Me.CodTraduzione.Properties.HotTrackRows = CType(resources.GetObject("resource.HotTrackRows"), Boolean)
        Me.CodTraduzione.Properties.ImmediatePopup = CType(resources.GetObject("resource.ImmediatePopup"), Boolean)
        Me.CodTraduzione.Properties.MaskData.BeepOnError = CType(resources.GetObject("resource.BeepOnError"), Boolean)
        Me.CodTraduzione.Properties.MaskData.Blank = resources.GetString("resource.Blank")
        Me.CodTraduzione.Properties.MaskData.EditMask = resources.GetString("resource.EditMask")
        Me.CodTraduzione.Properties.MaskData.IgnoreMaskBlank = CType(resources.GetObject("resource.IgnoreMaskBlank"), Boolean)
        Me.CodTraduzione.Properties.MaskData.MaskType = CType(resources.GetObject("resource.MaskType"), DorleMex.XtraEditors.Controls.MaskType)
        Me.CodTraduzione.Properties.MaskData.SaveLiteral = CType(resources.GetObject("resource.SaveLiteral"), Boolean)
        Me.CodTraduzione.Properties.MaxLength = CType(resources.GetObject("resource.MaxLength"), Integer)
        Me.CodTraduzione.Properties.NullString = resources.GetString("resource.NullString")
        Me.CodTraduzione.Properties.PopupBorderStyle = CType(resources.GetObject("resource.PopupBorderStyle"), DorleMex.XtraEditors.Controls.PopupBorderStyles)
        Me.CodTraduzione.Properties.PopupControlsBorderStyle = CType(resources.GetObject("resource.PopupControlsBorderStyle"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.CodTraduzione.Properties.PopupWidth = CType(resources.GetObject("resource.PopupWidth"), Integer)
        Me.CodTraduzione.Properties.ReadOnly = CType(resources.GetObject("resource.ReadOnly"), Boolean)
        Me.CodTraduzione.Properties.ShowDropDown = CType(resources.GetObject("resource.ShowDropDown"), DorleMex.XtraEditors.Controls.ShowDropDown)
        Me.CodTraduzione.Properties.ShowFooter = CType(resources.GetObject("resource.ShowFooter"), Boolean)
        Me.CodTraduzione.Properties.ShowHeader = CType(resources.GetObject("resource.ShowHeader"), Boolean)
        Me.CodTraduzione.Properties.ShowLines = CType(resources.GetObject("resource.ShowLines"), Boolean)
        Me.CodTraduzione.Properties.ShowPopupShadow = CType(resources.GetObject("resource.ShowPopupShadow"), Boolean)
        Me.CodTraduzione.Properties.Sizeable = CType(resources.GetObject("resource.Sizeable"), Boolean)
        Me.CodTraduzione.Properties.SyncButtonsBorderStyleWithPopupControls = CType(resources.GetObject("resource.SyncButtonsBorderStyleWithPopupControls"), Boolean)
        Me.CodTraduzione.Properties.TextEditStyle = CType(resources.GetObject("resource.TextEditStyle"), DorleMex.XtraEditors.Controls.TextEditStyles)
        Me.CodTraduzione.Properties.ThrowExceptionOnInvalidLookUpEditValueType = CType(resources.GetObject("resource.ThrowExceptionOnInvalidLookUpEditValueType"), Boolean)
        Me.CodTraduzione.Properties.XPThemeSupport = CType(resources.GetObject("resource.XPThemeSupport"), DorleMex.Utils.XPThemeSupport)
        Me.CodTraduzione.RightToLeft = CType(resources.GetObject("CodTraduzione.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.CodTraduzione.Size = CType(resources.GetObject("CodTraduzione.Size"), System.Drawing.Size)
        Me.CodTraduzione.TabIndex = CType(resources.GetObject("CodTraduzione.TabIndex"), Integer)
        Me.CodTraduzione.TabStop = CType(resources.GetObject("CodTraduzione.TabStop"), Boolean)
        Me.CodTraduzione.Visible = CType(resources.GetObject("CodTraduzione.Visible"), Boolean)
        '
        'LCodTradDef
        '
        Me.LCodTradDef.AccessibleDescription = CType(resources.GetObject("LCodTradDef.AccessibleDescription"), String)
        Me.LCodTradDef.AccessibleName = CType(resources.GetObject("LCodTradDef.AccessibleName"), String)
        Me.LCodTradDef.Anchor = CType(resources.GetObject("LCodTradDef.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.LCodTradDef.AutoSize = CType(resources.GetObject("LCodTradDef.AutoSize"), Boolean)
        Me.LCodTradDef.BackColor = System.Drawing.Color.LightBlue
        Me.LCodTradDef.Dock = CType(resources.GetObject("LCodTradDef.Dock"), System.Windows.Forms.DockStyle)
        Me.LCodTradDef.Enabled = CType(resources.GetObject("LCodTradDef.Enabled"), Boolean)
        Me.LCodTradDef.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LCodTradDef.Font = CType(resources.GetObject("LCodTradDef.Font"), System.Drawing.Font)
        Me.LCodTradDef.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LCodTradDef.Image = CType(resources.GetObject("LCodTradDef.Image"), System.Drawing.Image)
        Me.LCodTradDef.ImageAlign = CType(resources.GetObject("LCodTradDef.ImageAlign"), System.Drawing.ContentAlignment)
        Me.LCodTradDef.ImageIndex = CType(resources.GetObject("LCodTradDef.ImageIndex"), Integer)
        Me.LCodTradDef.ImeMode = CType(resources.GetObject("LCodTradDef.ImeMode"), System.Windows.Forms.ImeMode)
        Me.LCodTradDef.Location = CType(resources.GetObject("LCodTradDef.Location"), System.Drawing.Point)
        Me.LCodTradDef.Name = "LCodTradDef"
        Me.LCodTradDef.RightToLeft = CType(resources.GetObject("LCodTradDef.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.LCodTradDef.Size = CType(resources.GetObject("LCodTradDef.Size"), System.Drawing.Size)
        Me.LCodTradDef.TabIndex = CType(resources.GetObject("LCodTradDef.TabIndex"), Integer)
        Me.LCodTradDef.Text = resources.GetString("LCodTradDef.Text")
        Me.LCodTradDef.TextAlign = CType(resources.GetObject("LCodTradDef.TextAlign"), System.Drawing.ContentAlignment)
        Me.LCodTradDef.Visible = CType(resources.GetObject("LCodTradDef.Visible"), Boolean)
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
        Me.Descrizione.Properties.AcceptsReturn = CType(resources.GetObject("resource.AcceptsReturn"), Boolean)
        Me.Descrizione.Properties.AcceptsTab = CType(resources.GetObject("resource.AcceptsTab"), Boolean)
        Me.Descrizione.Properties.AllowFocused = CType(resources.GetObject("resource.AllowFocused1"), Boolean)
        Me.Descrizione.Properties.BorderSides = CType(resources.GetObject("resource.BorderSides1"), DorleMex.XtraEditors.Controls.BorderSide)
        Me.Descrizione.Properties.BorderStyle = CType(resources.GetObject("resource.BorderStyle1"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.Descrizione.Properties.CharacterCasing = CType(resources.GetObject("resource.CharacterCasing1"), System.Windows.Forms.CharacterCasing)
        Me.Descrizione.Properties.Enabled = CType(resources.GetObject("resource.Enabled1"), Boolean)
        Me.Descrizione.Properties.FormatString = CType(resources.GetObject("resource.FormatString1"), String)
        Me.Descrizione.Properties.HideSelection = CType(resources.GetObject("resource.HideSelection1"), Boolean)
        Me.Descrizione.Properties.LinesCount = CType(resources.GetObject("resource.LinesCount"), Integer)
        Me.Descrizione.Properties.MaxLength = CType(resources.GetObject("resource.MaxLength1"), Integer)
        Me.Descrizione.Properties.ReadOnly = CType(resources.GetObject("resource.ReadOnly1"), Boolean)
        Me.Descrizione.Properties.ScrollBars = CType(resources.GetObject("resource.ScrollBars"), System.Windows.Forms.ScrollBars)
        Me.Descrizione.Properties.TextEditStyle = CType(resources.GetObject("resource.TextEditStyle1"), DorleMex.XtraEditors.Controls.TextEditStyles)
        Me.Descrizione.Properties.WordWrap = CType(resources.GetObject("resource.WordWrap"), Boolean)
        Me.Descrizione.Properties.XPThemeSupport = CType(resources.GetObject("resource.XPThemeSupport1"), DorleMex.Utils.XPThemeSupport)
        Me.Descrizione.RightToLeft = CType(resources.GetObject("Descrizione.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Descrizione.Size = CType(resources.GetObject("Descrizione.Size"), System.Drawing.Size)
        Me.Descrizione.TabIndex = CType(resources.GetObject("Descrizione.TabIndex"), Integer)
        Me.Descrizione.TabStop = CType(resources.GetObject("Descrizione.TabStop"), Boolean)
        Me.Descrizione.Text = resources.GetString("Descrizione.Text")
        Me.Descrizione.Visible = CType(resources.GetObject("Descrizione.Visible"), Boolean)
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
        'TabelleCelleTestoTrad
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
        Me.Name = "TabelleCelleTestoTrad"
        Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.StartPosition = CType(resources.GetObject("$this.StartPosition"), System.Windows.Forms.FormStartPosition)
        Me.Text = resources.GetString("$this.Text")
        Me.Visible = CType(resources.GetObject("$this.Visible"), Boolean)
        Me.DataEntryPanel.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        CType(Me.CodTraduzione, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Descrizione, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
