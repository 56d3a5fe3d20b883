Namespace AppBase
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Configurazione
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Configurazione))
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.CheckEdit1 = New DorleMex.XtraEditors.CheckEdit
        Me.CheckEdit2 = New DorleMex.XtraEditors.CheckEdit
        Me.ComboBox1 = New DorleMex.XtraEditors.ComboBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.TextEdit4 = New DorleMex.XtraEditors.TextEdit
        Me.TextEdit3 = New DorleMex.XtraEditors.TextEdit
        Me.TextEdit2 = New DorleMex.XtraEditors.TextEdit
        Me.TextEdit1 = New DorleMex.XtraEditors.TextEdit
        Me.ComboBox2 = New DorleMex.XtraEditors.ComboBox
        Me.Button3 = New System.Windows.Forms.Button
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.TextEdit7 = New DorleMex.XtraEditors.TextEdit
        Me.Label10 = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.TextEdit6 = New DorleMex.XtraEditors.TextEdit
        Me.Label9 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.TextEdit5 = New DorleMex.XtraEditors.TextEdit
        Me.CheckEdit3 = New DorleMex.XtraEditors.CheckEdit
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button4 = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.TabControl1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.CheckEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage1.SuspendLayout()
        CType(Me.TextEdit4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextEdit3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.TextEdit7, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        CType(Me.TextEdit6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.TextEdit5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CheckEdit3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GroupBox1)
        Me.TabPage2.Controls.Add(Me.ComboBox1)
        Me.TabPage2.Controls.Add(Me.Label7)
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        Me.TabPage2.Name = "TabPage2"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.CheckEdit1)
        Me.GroupBox1.Controls.Add(Me.CheckEdit2)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'CheckEdit1
        '
        resources.ApplyResources(Me.CheckEdit1, "CheckEdit1")
        Me.CheckEdit1.Name = "CheckEdit1"
        Me.CheckEdit1.Properties.AllowFocused = CType(resources.GetObject("resource.AllowFocused"), Boolean)
        Me.CheckEdit1.Properties.BorderStyle = CType(resources.GetObject("resource.BorderStyle"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.CheckEdit1.Properties.Caption = "Maggiore o uguale a 0,5"
        Me.CheckEdit1.Properties.CheckStyle = CType(resources.GetObject("resource.CheckStyle"), DorleMex.XtraEditors.Controls.CheckStyles)
        Me.CheckEdit1.Properties.FullFocusRect = CType(resources.GetObject("resource.FullFocusRect"), Boolean)
        Me.CheckEdit1.Properties.RadioGroupIndex = CType(resources.GetObject("resource.RadioGroupIndex"), Integer)
        Me.CheckEdit1.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", CType((((((((((DorleMex.Utils.StyleOptions.StyleEnabled Or DorleMex.Utils.StyleOptions.UseBackColor) _
                    Or DorleMex.Utils.StyleOptions.UseDrawEndEllipsis) _
                    Or DorleMex.Utils.StyleOptions.UseDrawFocusRect) _
                    Or DorleMex.Utils.StyleOptions.UseFont) _
                    Or DorleMex.Utils.StyleOptions.UseForeColor) _
                    Or DorleMex.Utils.StyleOptions.UseHorzAlignment) _
                    Or DorleMex.Utils.StyleOptions.UseImage) _
                    Or DorleMex.Utils.StyleOptions.UseWordWrap) _
                    Or DorleMex.Utils.StyleOptions.UseVertAlignment), DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.SystemColors.Control, System.Drawing.SystemColors.WindowText)
        '
        'CheckEdit2
        '
        resources.ApplyResources(Me.CheckEdit2, "CheckEdit2")
        Me.CheckEdit2.Name = "CheckEdit2"
        Me.CheckEdit2.Properties.AllowFocused = CType(resources.GetObject("resource.AllowFocused1"), Boolean)
        Me.CheckEdit2.Properties.BorderStyle = CType(resources.GetObject("resource.BorderStyle1"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.CheckEdit2.Properties.Caption = "Maggiore di 0,5"
        Me.CheckEdit2.Properties.CheckStyle = CType(resources.GetObject("resource.CheckStyle1"), DorleMex.XtraEditors.Controls.CheckStyles)
        Me.CheckEdit2.Properties.FullFocusRect = CType(resources.GetObject("resource.FullFocusRect1"), Boolean)
        Me.CheckEdit2.Properties.RadioGroupIndex = CType(resources.GetObject("resource.RadioGroupIndex1"), Integer)
        Me.CheckEdit2.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", CType((((((((((DorleMex.Utils.StyleOptions.StyleEnabled Or DorleMex.Utils.StyleOptions.UseBackColor) _
                    Or DorleMex.Utils.StyleOptions.UseDrawEndEllipsis) _
                    Or DorleMex.Utils.StyleOptions.UseDrawFocusRect) _
                    Or DorleMex.Utils.StyleOptions.UseFont) _
                    Or DorleMex.Utils.StyleOptions.UseForeColor) _
                    Or DorleMex.Utils.StyleOptions.UseHorzAlignment) _
                    Or DorleMex.Utils.StyleOptions.UseImage) _
                    Or DorleMex.Utils.StyleOptions.UseWordWrap) _
                    Or DorleMex.Utils.StyleOptions.UseVertAlignment), DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.SystemColors.Control, System.Drawing.SystemColors.WindowText)
        '
        'ComboBox1
        '
        resources.ApplyResources(Me.ComboBox1, "ComboBox1")
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Properties.AutoComplete = CType(resources.GetObject("resource.AutoComplete"), Boolean)
        Me.ComboBox1.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.ComboBox1.Properties.DisabledBackColor = System.Drawing.SystemColors.Window
        Me.ComboBox1.Properties.Items.Add(New DorleMex.XtraEditors.Controls.ComboBoxItem("Italiano"))
        Me.ComboBox1.Properties.Items.Add(New DorleMex.XtraEditors.Controls.ComboBoxItem("Inglese"))
        Me.ComboBox1.Properties.ShowPopupShadow = CType(resources.GetObject("resource.ShowPopupShadow"), Boolean)
        Me.ComboBox1.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", CType((((((((((DorleMex.Utils.StyleOptions.StyleEnabled Or DorleMex.Utils.StyleOptions.UseBackColor) _
                    Or DorleMex.Utils.StyleOptions.UseDrawEndEllipsis) _
                    Or DorleMex.Utils.StyleOptions.UseDrawFocusRect) _
                    Or DorleMex.Utils.StyleOptions.UseFont) _
                    Or DorleMex.Utils.StyleOptions.UseForeColor) _
                    Or DorleMex.Utils.StyleOptions.UseHorzAlignment) _
                    Or DorleMex.Utils.StyleOptions.UseImage) _
                    Or DorleMex.Utils.StyleOptions.UseWordWrap) _
                    Or DorleMex.Utils.StyleOptions.UseVertAlignment), DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.SystemColors.Window, System.Drawing.SystemColors.WindowText)
        Me.ComboBox1.Properties.TextEditStyle = CType(resources.GetObject("resource.TextEditStyle"), DorleMex.XtraEditors.Controls.TextEditStyles)
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.Transparent
        Me.TabPage1.Controls.Add(Me.TextEdit4)
        Me.TabPage1.Controls.Add(Me.TextEdit3)
        Me.TabPage1.Controls.Add(Me.TextEdit2)
        Me.TabPage1.Controls.Add(Me.TextEdit1)
        Me.TabPage1.Controls.Add(Me.ComboBox2)
        Me.TabPage1.Controls.Add(Me.Button3)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.Label1)
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.Name = "TabPage1"
        '
        'TextEdit4
        '
        resources.ApplyResources(Me.TextEdit4, "TextEdit4")
        Me.TextEdit4.Name = "TextEdit4"
        '
        'TextEdit3
        '
        resources.ApplyResources(Me.TextEdit3, "TextEdit3")
        Me.TextEdit3.Name = "TextEdit3"
        Me.TextEdit3.Properties.PasswordChar = "*"c
        '
        'TextEdit2
        '
        resources.ApplyResources(Me.TextEdit2, "TextEdit2")
        Me.TextEdit2.Name = "TextEdit2"
        '
        'TextEdit1
        '
        resources.ApplyResources(Me.TextEdit1, "TextEdit1")
        Me.TextEdit1.Name = "TextEdit1"
        '
        'ComboBox2
        '
        resources.ApplyResources(Me.ComboBox2, "ComboBox2")
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.Properties.AutoComplete = CType(resources.GetObject("resource.AutoComplete1"), Boolean)
        Me.ComboBox2.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.ComboBox2.Properties.Items.Add(New DorleMex.XtraEditors.Controls.ComboBoxItem("MSDE"))
        Me.ComboBox2.Properties.Items.Add(New DorleMex.XtraEditors.Controls.ComboBoxItem("Microsoft SQL Server"))
        Me.ComboBox2.Properties.Items.Add(New DorleMex.XtraEditors.Controls.ComboBoxItem("Microsoft OLE DB Provider for Oracle"))
        Me.ComboBox2.Properties.Items.Add(New DorleMex.XtraEditors.Controls.ComboBoxItem("Microsoft OLE DB Provider for SQL Server"))
        Me.ComboBox2.Properties.ShowPopupShadow = CType(resources.GetObject("resource.ShowPopupShadow1"), Boolean)
        Me.ComboBox2.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", CType((((((((((DorleMex.Utils.StyleOptions.StyleEnabled Or DorleMex.Utils.StyleOptions.UseBackColor) _
                    Or DorleMex.Utils.StyleOptions.UseDrawEndEllipsis) _
                    Or DorleMex.Utils.StyleOptions.UseDrawFocusRect) _
                    Or DorleMex.Utils.StyleOptions.UseFont) _
                    Or DorleMex.Utils.StyleOptions.UseForeColor) _
                    Or DorleMex.Utils.StyleOptions.UseHorzAlignment) _
                    Or DorleMex.Utils.StyleOptions.UseImage) _
                    Or DorleMex.Utils.StyleOptions.UseWordWrap) _
                    Or DorleMex.Utils.StyleOptions.UseVertAlignment), DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.SystemColors.Window, System.Drawing.SystemColors.WindowText)
        Me.ComboBox2.Properties.TextEditStyle = CType(resources.GetObject("resource.TextEditStyle1"), DorleMex.XtraEditors.Controls.TextEditStyles)
        '
        'Button3
        '
        resources.ApplyResources(Me.Button3, "Button3")
        Me.Button3.Name = "Button3"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.GroupBox4)
        Me.TabPage3.Controls.Add(Me.GroupBox3)
        Me.TabPage3.Controls.Add(Me.GroupBox2)
        resources.ApplyResources(Me.TabPage3, "TabPage3")
        Me.TabPage3.Name = "TabPage3"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.TextEdit7)
        Me.GroupBox4.Controls.Add(Me.Label10)
        resources.ApplyResources(Me.GroupBox4, "GroupBox4")
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.TabStop = False
        '
        'TextEdit7
        '
        resources.ApplyResources(Me.TextEdit7, "TextEdit7")
        Me.TextEdit7.Name = "TextEdit7"
        Me.TextEdit7.Properties.DisabledBackColor = System.Drawing.SystemColors.Window
        Me.TextEdit7.Properties.Enabled = CType(resources.GetObject("resource.Enabled"), Boolean)
        Me.TextEdit7.Properties.ReadOnly = CType(resources.GetObject("resource.ReadOnly"), Boolean)
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.TextEdit6)
        Me.GroupBox3.Controls.Add(Me.Label9)
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'TextEdit6
        '
        resources.ApplyResources(Me.TextEdit6, "TextEdit6")
        Me.TextEdit6.Name = "TextEdit6"
        Me.TextEdit6.Properties.DisabledBackColor = System.Drawing.SystemColors.Window
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.TextEdit5)
        Me.GroupBox2.Controls.Add(Me.CheckEdit3)
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'TextEdit5
        '
        resources.ApplyResources(Me.TextEdit5, "TextEdit5")
        Me.TextEdit5.Name = "TextEdit5"
        Me.TextEdit5.Properties.DisabledBackColor = System.Drawing.SystemColors.Window
        '
        'CheckEdit3
        '
        resources.ApplyResources(Me.CheckEdit3, "CheckEdit3")
        Me.CheckEdit3.Name = "CheckEdit3"
        Me.CheckEdit3.Properties.AllowFocused = CType(resources.GetObject("resource.AllowFocused2"), Boolean)
        Me.CheckEdit3.Properties.BorderStyle = CType(resources.GetObject("resource.BorderStyle2"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.CheckEdit3.Properties.Caption = " Percorso documenti in locale"
        Me.CheckEdit3.Properties.CheckStyle = CType(resources.GetObject("resource.CheckStyle2"), DorleMex.XtraEditors.Controls.CheckStyles)
        Me.CheckEdit3.Properties.FullFocusRect = CType(resources.GetObject("resource.FullFocusRect2"), Boolean)
        Me.CheckEdit3.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", CType((((((((((DorleMex.Utils.StyleOptions.StyleEnabled Or DorleMex.Utils.StyleOptions.UseBackColor) _
                    Or DorleMex.Utils.StyleOptions.UseDrawEndEllipsis) _
                    Or DorleMex.Utils.StyleOptions.UseDrawFocusRect) _
                    Or DorleMex.Utils.StyleOptions.UseFont) _
                    Or DorleMex.Utils.StyleOptions.UseForeColor) _
                    Or DorleMex.Utils.StyleOptions.UseHorzAlignment) _
                    Or DorleMex.Utils.StyleOptions.UseImage) _
                    Or DorleMex.Utils.StyleOptions.UseWordWrap) _
                    Or DorleMex.Utils.StyleOptions.UseVertAlignment), DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.SystemColors.Control, System.Drawing.SystemColors.WindowText)
        '
        'Button1
        '
        resources.ApplyResources(Me.Button1, "Button1")
        Me.Button1.Name = "Button1"
        '
        'Button4
        '
        resources.ApplyResources(Me.Button4, "Button4")
        Me.Button4.Name = "Button4"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Button1)
        Me.Panel1.Controls.Add(Me.Button4)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.TabControl1)
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Name = "Panel2"
        '
        'Configurazione
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Configurazione"
        Me.ShowInTaskbar = False
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.CheckEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CheckEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage1.ResumeLayout(False)
        CType(Me.TextEdit4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextEdit3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        CType(Me.TextEdit7, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        CType(Me.TextEdit6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.TextEdit5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CheckEdit3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents ComboBox2 As DorleMex.XtraEditors.ComboBox
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents TextEdit1 As DorleMex.XtraEditors.TextEdit
    Friend WithEvents TextEdit2 As DorleMex.XtraEditors.TextEdit
    Friend WithEvents TextEdit3 As DorleMex.XtraEditors.TextEdit
    Friend WithEvents TextEdit4 As DorleMex.XtraEditors.TextEdit
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As DorleMex.XtraEditors.ComboBox
    Friend WithEvents CheckEdit1 As DorleMex.XtraEditors.CheckEdit
    Friend WithEvents CheckEdit2 As DorleMex.XtraEditors.CheckEdit
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TextEdit6 As DorleMex.XtraEditors.TextEdit
    Friend WithEvents CheckEdit3 As DorleMex.XtraEditors.CheckEdit
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TextEdit5 As DorleMex.XtraEditors.TextEdit
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents TextEdit7 As DorleMex.XtraEditors.TextEdit
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel

End Class
End Namespace
