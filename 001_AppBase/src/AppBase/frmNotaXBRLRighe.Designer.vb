Namespace AppBase
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNotaXBRLRighe
    Inherits AppWindows.SinglePageForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNotaXBRLRighe))
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtDescrizione = New DorleMex.XtraEditors.TextEdit
        Me.txtTassonomiaID = New DorleMex.XtraEditors.TextEdit
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtTipo = New DorleMex.XtraEditors.TextEdit
        Me.Label4 = New System.Windows.Forms.Label
        Me.meContenuto = New DorleMex.XtraEditors.MemoEdit
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.MenuItem7 = New System.Windows.Forms.MenuItem
        Me.MenuItem8 = New System.Windows.Forms.MenuItem
        Me.MenuItem9 = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.lblTesto = New System.Windows.Forms.Label
        Me.txtLinkTab = New DorleMex.XtraEditors.TextEdit
        Me.lblLinkTab = New System.Windows.Forms.Label
        Me.chkValoriManuali = New DorleMex.XtraEditors.CheckEdit
        Me.webContenuto = New System.Windows.Forms.WebBrowser
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.CheckEdit1 = New DorleMex.XtraEditors.CheckEdit
        Me.ContextMenu2 = New System.Windows.Forms.ContextMenu
        Me.MenuItem10 = New System.Windows.Forms.MenuItem
        Me.ContextMenu3 = New System.Windows.Forms.ContextMenu
        Me.MenuItem12 = New System.Windows.Forms.MenuItem
        Me.MenuItem13 = New System.Windows.Forms.MenuItem
        Me.MenuItem11 = New System.Windows.Forms.MenuItem
        Me.Panel1.SuspendLayout()
        Me.DataEntryPanel.SuspendLayout()
        CType(Me.txtDescrizione, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtTassonomiaID, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtTipo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.meContenuto, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtLinkTab, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkValoriManuali, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        CType(Me.CheckEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FormStatusBar
        '
        Me.FormStatusBar.Location = New System.Drawing.Point(0, 543)
        Me.FormStatusBar.Size = New System.Drawing.Size(892, 24)
        '
        'ConfToolBar
        '
        Me.ConfToolBar.Size = New System.Drawing.Size(892, 37)
        '
        'Panel1
        '
        Me.Panel1.Size = New System.Drawing.Size(876, 496)
        '
        'CmdToolBar
        '
        Me.CmdToolBar.Size = New System.Drawing.Size(892, 37)
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        Me.ImageList1.Images.SetKeyName(4, "")
        Me.ImageList1.Images.SetKeyName(5, "Elenco.bmp")
        Me.ImageList1.Images.SetKeyName(6, "Dettaglio.bmp")
        Me.ImageList1.Images.SetKeyName(7, "HTML.bmp")
        '
        'ListGrid
        '
        Me.ListGrid.Size = New System.Drawing.Size(16, 496)
        '
        'DataEntryPanel
        '
        Me.DataEntryPanel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.DataEntryPanel.Controls.Add(Me.CheckEdit1)
        Me.DataEntryPanel.Controls.Add(Me.Panel2)
        Me.DataEntryPanel.Controls.Add(Me.meContenuto)
        Me.DataEntryPanel.Controls.Add(Me.chkValoriManuali)
        Me.DataEntryPanel.Controls.Add(Me.lblLinkTab)
        Me.DataEntryPanel.Controls.Add(Me.txtLinkTab)
        Me.DataEntryPanel.Controls.Add(Me.lblTesto)
        Me.DataEntryPanel.Controls.Add(Me.txtTipo)
        Me.DataEntryPanel.Controls.Add(Me.Label4)
        Me.DataEntryPanel.Controls.Add(Me.Label2)
        Me.DataEntryPanel.Controls.Add(Me.txtDescrizione)
        Me.DataEntryPanel.Controls.Add(Me.txtTassonomiaID)
        Me.DataEntryPanel.Controls.Add(Me.Label3)
        Me.DataEntryPanel.Controls.Add(Me.Label1)
        Me.DataEntryPanel.Controls.Add(Me.Label7)
        Me.DataEntryPanel.Size = New System.Drawing.Size(852, 496)
        '
        'Splitter1
        '
        Me.Splitter1.Size = New System.Drawing.Size(8, 496)
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.DodgerBlue
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold)
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(850, 32)
        Me.Label2.TabIndex = 35
        Me.Label2.Text = "Tassonomia Nota XBRL"
        '
        'txtDescrizione
        '
        Me.txtDescrizione.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDescrizione.Location = New System.Drawing.Point(121, 84)
        Me.txtDescrizione.Name = "txtDescrizione"
        Me.txtDescrizione.Size = New System.Drawing.Size(714, 21)
        Me.txtDescrizione.TabIndex = 34
        Me.txtDescrizione.Text = "TextEdit1"
        '
        'txtTassonomiaID
        '
        Me.txtTassonomiaID.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTassonomiaID.Location = New System.Drawing.Point(121, 46)
        Me.txtTassonomiaID.Name = "txtTassonomiaID"
        Me.txtTassonomiaID.Size = New System.Drawing.Size(714, 21)
        Me.txtTassonomiaID.TabIndex = 33
        Me.txtTassonomiaID.Text = "TextEdit1"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.LightBlue
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label3.Location = New System.Drawing.Point(12, 84)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(83, 21)
        Me.Label3.TabIndex = 31
        Me.Label3.Text = "Descrizione"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.LightBlue
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(12, 46)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(83, 21)
        Me.Label1.TabIndex = 30
        Me.Label1.Text = "Tassonomia"
        '
        'Label7
        '
        Me.Label7.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label7.BackColor = System.Drawing.Color.LightBlue
        Me.Label7.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label7.Location = New System.Drawing.Point(0, 13)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(105, 501)
        Me.Label7.TabIndex = 32
        '
        'txtTipo
        '
        Me.txtTipo.Location = New System.Drawing.Point(121, 122)
        Me.txtTipo.Name = "txtTipo"
        Me.txtTipo.Size = New System.Drawing.Size(140, 21)
        Me.txtTipo.TabIndex = 37
        Me.txtTipo.Text = "TextEdit1"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.LightBlue
        Me.Label4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label4.Location = New System.Drawing.Point(12, 122)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(83, 21)
        Me.Label4.TabIndex = 36
        Me.Label4.Text = "Tipo"
        '
        'meContenuto
        '
        Me.meContenuto.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.meContenuto.Location = New System.Drawing.Point(121, 185)
        Me.meContenuto.Name = "meContenuto"
        Me.meContenuto.Properties.ContextMenu = Me.ContextMenu1
        Me.meContenuto.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 10.0!), "", DorleMex.Utils.StyleOptions.StyleEnabled Or DorleMex.Utils.StyleOptions.UseBackColor Or DorleMex.Utils.StyleOptions.UseDrawEndEllipsis Or DorleMex.Utils.StyleOptions.UseDrawFocusRect Or DorleMex.Utils.StyleOptions.UseFont Or DorleMex.Utils.StyleOptions.UseForeColor Or DorleMex.Utils.StyleOptions.UseHorzAlignment Or DorleMex.Utils.StyleOptions.UseImage Or DorleMex.Utils.StyleOptions.UseWordWrap Or DorleMex.Utils.StyleOptions.UseVertAlignment, True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.SystemColors.Window, System.Drawing.SystemColors.WindowText)
        Me.meContenuto.Size = New System.Drawing.Size(714, 275)
        Me.meContenuto.TabIndex = 38
        '
        'ContextMenu1
        '
        Me.ContextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem5, Me.MenuItem2, Me.MenuItem3, Me.MenuItem4, Me.MenuItem7, Me.MenuItem8, Me.MenuItem9, Me.MenuItem6})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.Text = "Annulla"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 1
        Me.MenuItem5.Text = "-"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 2
        Me.MenuItem2.Text = "Taglia"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 3
        Me.MenuItem3.Text = "Copia"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 4
        Me.MenuItem4.Text = "Incolla"
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 5
        Me.MenuItem7.Text = "-"
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 6
        Me.MenuItem8.Text = "Seleziona tutto"
        '
        'MenuItem9
        '
        Me.MenuItem9.Index = 7
        Me.MenuItem9.Text = "-"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 8
        Me.MenuItem6.Text = "Tabella HTML"
        '
        'lblTesto
        '
        Me.lblTesto.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblTesto.Location = New System.Drawing.Point(121, 156)
        Me.lblTesto.Name = "lblTesto"
        Me.lblTesto.Size = New System.Drawing.Size(140, 23)
        Me.lblTesto.TabIndex = 39
        Me.lblTesto.Text = "Commento:"
        '
        'txtLinkTab
        '
        Me.txtLinkTab.Location = New System.Drawing.Point(121, 158)
        Me.txtLinkTab.Name = "txtLinkTab"
        Me.txtLinkTab.Size = New System.Drawing.Size(140, 21)
        Me.txtLinkTab.TabIndex = 40
        Me.txtLinkTab.Text = "TextEdit1"
        Me.txtLinkTab.Visible = False
        '
        'lblLinkTab
        '
        Me.lblLinkTab.BackColor = System.Drawing.Color.LightBlue
        Me.lblLinkTab.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblLinkTab.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblLinkTab.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblLinkTab.Location = New System.Drawing.Point(12, 158)
        Me.lblLinkTab.Name = "lblLinkTab"
        Me.lblLinkTab.Size = New System.Drawing.Size(83, 21)
        Me.lblLinkTab.TabIndex = 41
        Me.lblLinkTab.Text = "Link Tabella"
        Me.lblLinkTab.Visible = False
        '
        'chkValoriManuali
        '
        Me.chkValoriManuali.CheckState = System.Windows.Forms.CheckState.Unchecked
        Me.chkValoriManuali.Location = New System.Drawing.Point(284, 124)
        Me.chkValoriManuali.Name = "chkValoriManuali"
        Me.chkValoriManuali.Properties.BorderSides = DorleMex.XtraEditors.Controls.BorderSide.None
        Me.chkValoriManuali.Properties.BorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.NoBorder
        Me.chkValoriManuali.Properties.Caption = " Usa valori manuali"
        Me.chkValoriManuali.Properties.CheckStyle = DorleMex.XtraEditors.Controls.CheckStyles.Standard
        Me.chkValoriManuali.Properties.FullFocusRect = False
        Me.chkValoriManuali.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", DorleMex.Utils.StyleOptions.StyleEnabled Or DorleMex.Utils.StyleOptions.UseBackColor Or DorleMex.Utils.StyleOptions.UseDrawEndEllipsis Or DorleMex.Utils.StyleOptions.UseDrawFocusRect Or DorleMex.Utils.StyleOptions.UseFont Or DorleMex.Utils.StyleOptions.UseForeColor Or DorleMex.Utils.StyleOptions.UseHorzAlignment Or DorleMex.Utils.StyleOptions.UseImage Or DorleMex.Utils.StyleOptions.UseWordWrap Or DorleMex.Utils.StyleOptions.UseVertAlignment, True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.Color.WhiteSmoke, System.Drawing.SystemColors.WindowText)
        Me.chkValoriManuali.Properties.ValueChecked = CType("T", Object)
        Me.chkValoriManuali.Properties.ValueUnchecked = CType("F", Object)
        Me.chkValoriManuali.Size = New System.Drawing.Size(140, 18)
        Me.chkValoriManuali.TabIndex = 201
        '
        'webContenuto
        '
        Me.webContenuto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.webContenuto.Location = New System.Drawing.Point(0, 0)
        Me.webContenuto.MinimumSize = New System.Drawing.Size(20, 20)
        Me.webContenuto.Name = "webContenuto"
        Me.webContenuto.Size = New System.Drawing.Size(712, 273)
        Me.webContenuto.TabIndex = 0
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.webContenuto)
        Me.Panel2.Location = New System.Drawing.Point(121, 185)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(714, 275)
        Me.Panel2.TabIndex = 202
        Me.Panel2.Visible = False
        '
        'CheckEdit1
        '
        Me.CheckEdit1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckEdit1.CheckState = System.Windows.Forms.CheckState.Unchecked
        Me.CheckEdit1.Location = New System.Drawing.Point(121, 466)
        Me.CheckEdit1.Name = "CheckEdit1"
        Me.CheckEdit1.Properties.BorderSides = DorleMex.XtraEditors.Controls.BorderSide.None
        Me.CheckEdit1.Properties.BorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.NoBorder
        Me.CheckEdit1.Properties.Caption = " Visualizza HTML"
        Me.CheckEdit1.Properties.CheckStyle = DorleMex.XtraEditors.Controls.CheckStyles.Standard
        Me.CheckEdit1.Properties.FullFocusRect = False
        Me.CheckEdit1.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", DorleMex.Utils.StyleOptions.StyleEnabled Or DorleMex.Utils.StyleOptions.UseBackColor Or DorleMex.Utils.StyleOptions.UseDrawEndEllipsis Or DorleMex.Utils.StyleOptions.UseDrawFocusRect Or DorleMex.Utils.StyleOptions.UseFont Or DorleMex.Utils.StyleOptions.UseForeColor Or DorleMex.Utils.StyleOptions.UseHorzAlignment Or DorleMex.Utils.StyleOptions.UseImage Or DorleMex.Utils.StyleOptions.UseWordWrap Or DorleMex.Utils.StyleOptions.UseVertAlignment, True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.Color.WhiteSmoke, System.Drawing.SystemColors.WindowText)
        Me.CheckEdit1.Properties.ValueChecked = CType("T", Object)
        Me.CheckEdit1.Properties.ValueUnchecked = CType("F", Object)
        Me.CheckEdit1.Size = New System.Drawing.Size(140, 18)
        Me.CheckEdit1.TabIndex = 203
        '
        'ContextMenu2
        '
        Me.ContextMenu2.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem10})
        '
        'MenuItem10
        '
        Me.MenuItem10.Checked = True
        Me.MenuItem10.Index = 0
        Me.MenuItem10.Text = "Formato predefinito"
        '
        'ContextMenu3
        '
        Me.ContextMenu3.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem12, Me.MenuItem13, Me.MenuItem11})
        '
        'MenuItem12
        '
        Me.MenuItem12.Index = 0
        Me.MenuItem12.Text = "Copia Valori Manuali"
        '
        'MenuItem13
        '
        Me.MenuItem13.Index = 1
        Me.MenuItem13.Text = "-"
        '
        'MenuItem11
        '
        Me.MenuItem11.Index = 2
        Me.MenuItem11.Text = "Valorizza con raccolta testi"
        '
        'frmNotaXBRLRighe
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(892, 567)
        Me.Name = "frmNotaXBRLRighe"
        Me.Text = "Tassonomie Nota XBRL"
        Me.Panel1.ResumeLayout(False)
        Me.DataEntryPanel.ResumeLayout(False)
        CType(Me.txtDescrizione, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtTassonomiaID, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtTipo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.meContenuto, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtLinkTab, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkValoriManuali, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        CType(Me.CheckEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtDescrizione As DorleMex.XtraEditors.TextEdit
    Friend WithEvents txtTassonomiaID As DorleMex.XtraEditors.TextEdit
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtTipo As DorleMex.XtraEditors.TextEdit
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents meContenuto As DorleMex.XtraEditors.MemoEdit
    Friend WithEvents lblTesto As System.Windows.Forms.Label
    Friend WithEvents txtLinkTab As DorleMex.XtraEditors.TextEdit
    Friend WithEvents lblLinkTab As System.Windows.Forms.Label
    Public WithEvents chkValoriManuali As DorleMex.XtraEditors.CheckEdit
    Friend WithEvents webContenuto As System.Windows.Forms.WebBrowser
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Public WithEvents CheckEdit1 As DorleMex.XtraEditors.CheckEdit
    Protected WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Public WithEvents ContextMenu2 As System.Windows.Forms.ContextMenu
    Public WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Public WithEvents ContextMenu3 As System.Windows.Forms.ContextMenu
    Public WithEvents MenuItem11 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem13 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem12 As System.Windows.Forms.MenuItem
End Class
End Namespace
