Namespace AppBase
    Partial Class Periodi
        Inherits AppWindows.SinglePageForm

        'Form overrides dispose to clean up the component list.
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer

        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents Label4 As System.Windows.Forms.Label
        Friend WithEvents Label5 As System.Windows.Forms.Label
        Friend WithEvents Label6 As System.Windows.Forms.Label
        Friend WithEvents Label7 As System.Windows.Forms.Label
        Friend WithEvents Label2 As System.Windows.Forms.Label
        Friend WithEvents LookUpPeriodi As DorleMex.XtraEditors.LookUpEdit
        Friend WithEvents DataFine As DorleMex.XtraEditors.DateEdit
        Friend WithEvents Anno As DorleMex.XtraEditors.TextEdit
        Friend WithEvents Mese As DorleMex.XtraEditors.LookUpEdit
        Friend WithEvents ImageList2 As System.Windows.Forms.ImageList

        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.  
        'Do not modify it using the code editor.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container
            Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Periodi))
            Me.LookUpPeriodi = New DorleMex.XtraEditors.LookUpEdit
            Me.Label1 = New System.Windows.Forms.Label
            Me.Label4 = New System.Windows.Forms.Label
            Me.Label5 = New System.Windows.Forms.Label
            Me.Label6 = New System.Windows.Forms.Label
            Me.Label7 = New System.Windows.Forms.Label
            Me.DataFine = New DorleMex.XtraEditors.DateEdit
            Me.Anno = New DorleMex.XtraEditors.TextEdit
            Me.Label2 = New System.Windows.Forms.Label
            Me.Mese = New DorleMex.XtraEditors.LookUpEdit
            Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
            Me.Panel1.SuspendLayout()
            Me.DataEntryPanel.SuspendLayout()
            CType(Me.LookUpPeriodi, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.DataFine, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.Anno, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.Mese, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'FormStatusBar
            '
            Me.FormStatusBar.Location = New System.Drawing.Point(0, 238)
            Me.FormStatusBar.Size = New System.Drawing.Size(352, 24)
            '
            'ImageList1
            '
            Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
            '
            'ListGrid
            '
            Me.ListGrid.BackColor = System.Drawing.Color.WhiteSmoke
            Me.ListGrid.Size = New System.Drawing.Size(16, 191)
            Me.ListGrid.Visible = True
            '
            'Panel1
            '
            Me.Panel1.BackColor = System.Drawing.Color.WhiteSmoke
            Me.Panel1.Size = New System.Drawing.Size(336, 191)
            Me.Panel1.Visible = True
            '
            'CmdToolBar
            '
            Me.CmdToolBar.Location = New System.Drawing.Point(0, 34)
            Me.CmdToolBar.Size = New System.Drawing.Size(352, 34)
            Me.CmdToolBar.Visible = True
            '
            'ConfToolBar
            '
            Me.ConfToolBar.Size = New System.Drawing.Size(352, 34)
            '
            'DataEntryPanel
            '
            Me.DataEntryPanel.BackColor = System.Drawing.Color.WhiteSmoke
            Me.DataEntryPanel.Controls.AddRange(New System.Windows.Forms.Control() {Me.Mese, Me.Label2, Me.Label4, Me.Label5, Me.Label6, Me.Label7, Me.Anno, Me.DataFine, Me.LookUpPeriodi, Me.Label1})
            Me.DataEntryPanel.Size = New System.Drawing.Size(312, 191)
            Me.DataEntryPanel.Visible = True
            '
            'LookUpPeriodi
            '
            Me.LookUpPeriodi.Location = New System.Drawing.Point(104, 56)
            Me.LookUpPeriodi.Name = "LookUpPeriodi"
            Me.LookUpPeriodi.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
            Me.LookUpPeriodi.Properties.LookUpData.DisplayField = "Descrizione"
            Me.LookUpPeriodi.Properties.LookUpData.KeyField = "Descrizione"
            Me.LookUpPeriodi.Properties.LookUpData.ListFields.Add(New DorleMex.XtraEditors.Controls.LookUpColumnInfo("Descrizione", 84, "Descrizione"))
            Me.LookUpPeriodi.Properties.PopupWidth = 272
            Me.LookUpPeriodi.Properties.ShowDropDown = DorleMex.XtraEditors.Controls.ShowDropDown.Never
            Me.LookUpPeriodi.Size = New System.Drawing.Size(188, 21)
            Me.LookUpPeriodi.TabIndex = 161
            '
            'Label1
            '
            Me.Label1.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left)
            Me.Label1.BackColor = System.Drawing.Color.LightBlue
            Me.Label1.Location = New System.Drawing.Point(0, 32)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(96, 312)
            Me.Label1.TabIndex = 157
            '
            'Label4
            '
            Me.Label4.BackColor = System.Drawing.Color.LightBlue
            Me.Label4.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.Label4.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
            Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
            Me.Label4.ImeMode = System.Windows.Forms.ImeMode.NoControl
            Me.Label4.Location = New System.Drawing.Point(16, 152)
            Me.Label4.Name = "Label4"
            Me.Label4.Size = New System.Drawing.Size(72, 32)
            Me.Label4.TabIndex = 162
            Me.Label4.Text = "Data Fine Periodo"
            '
            'Label5
            '
            Me.Label5.BackColor = System.Drawing.Color.LightBlue
            Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.Label5.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
            Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
            Me.Label5.ImeMode = System.Windows.Forms.ImeMode.NoControl
            Me.Label5.Location = New System.Drawing.Point(16, 58)
            Me.Label5.Name = "Label5"
            Me.Label5.Size = New System.Drawing.Size(72, 16)
            Me.Label5.TabIndex = 165
            Me.Label5.Text = "Periodo"
            '
            'Label6
            '
            Me.Label6.BackColor = System.Drawing.Color.LightBlue
            Me.Label6.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.Label6.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
            Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
            Me.Label6.ImeMode = System.Windows.Forms.ImeMode.NoControl
            Me.Label6.Location = New System.Drawing.Point(16, 92)
            Me.Label6.Name = "Label6"
            Me.Label6.Size = New System.Drawing.Size(72, 16)
            Me.Label6.TabIndex = 166
            Me.Label6.Text = "Anno"
            '
            'Label7
            '
            Me.Label7.BackColor = System.Drawing.Color.LightBlue
            Me.Label7.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.Label7.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
            Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
            Me.Label7.ImeMode = System.Windows.Forms.ImeMode.NoControl
            Me.Label7.Location = New System.Drawing.Point(16, 126)
            Me.Label7.Name = "Label7"
            Me.Label7.Size = New System.Drawing.Size(72, 16)
            Me.Label7.TabIndex = 167
            Me.Label7.Text = "Mese"
            '
            'DataFine
            '
            Me.DataFine.DateTime = New Date(2004, 4, 29, 0, 0, 0, 0)
            Me.DataFine.Location = New System.Drawing.Point(104, 158)
            Me.DataFine.Name = "DataFine"
            Me.DataFine.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
            Me.DataFine.Size = New System.Drawing.Size(188, 21)
            Me.DataFine.TabIndex = 168
            '
            'Anno
            '
            Me.Anno.Location = New System.Drawing.Point(104, 90)
            Me.Anno.Name = "Anno"
            Me.Anno.Size = New System.Drawing.Size(88, 21)
            Me.Anno.TabIndex = 169
            '
            'Label2
            '
            Me.Label2.BackColor = System.Drawing.Color.DodgerBlue
            Me.Label2.Dock = System.Windows.Forms.DockStyle.Top
            Me.Label2.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold)
            Me.Label2.ForeColor = System.Drawing.SystemColors.ControlLightLight
            Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
            Me.Label2.Name = "Label2"
            Me.Label2.Size = New System.Drawing.Size(310, 32)
            Me.Label2.TabIndex = 171
            Me.Label2.Text = "Definizione periodo"
            '
            'Mese
            '
            Me.Mese.Location = New System.Drawing.Point(104, 124)
            Me.Mese.Name = "Mese"
            Me.Mese.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
            Me.Mese.Properties.LookUpData.DisplayField = "Descrizione"
            Me.Mese.Properties.LookUpData.KeyField = "Descrizione"
            Me.Mese.Properties.LookUpData.ListFields.Add(New DorleMex.XtraEditors.Controls.LookUpColumnInfo("Descrizione", 84, "Descrizione"))
            Me.Mese.Properties.PopupWidth = 272
            Me.Mese.Properties.ShowDropDown = DorleMex.XtraEditors.Controls.ShowDropDown.Never
            Me.Mese.Size = New System.Drawing.Size(188, 21)
            Me.Mese.TabIndex = 172
            '
            'ImageList2
            '
            Me.ImageList2.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
            Me.ImageList2.ImageSize = New System.Drawing.Size(25, 25)
            Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
            Me.ImageList2.TransparentColor = System.Drawing.Color.White
            '
            'Periodi
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
            Me.ClientSize = New System.Drawing.Size(352, 262)
            Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.CmdToolBar, Me.ConfToolBar, Me.Panel1, Me.FormStatusBar})
            Me.Name = "Periodi"
            Me.Text = "Periodi"
            Me.Panel1.ResumeLayout(False)
            Me.DataEntryPanel.ResumeLayout(False)
            CType(Me.LookUpPeriodi, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.DataFine, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.Anno, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.Mese, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)

        End Sub

    End Class
End Namespace
