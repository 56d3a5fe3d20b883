Namespace AppBase
Partial Class AttributiValori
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

    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Descrizione As DorleMex.XtraEditors.TextEdit
    Friend WithEvents Codice As DorleMex.XtraEditors.TextEdit

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AttributiValori))
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Descrizione = New DorleMex.XtraEditors.TextEdit()
        Me.Codice = New DorleMex.XtraEditors.TextEdit()
        Me.Panel1.SuspendLayout()
        Me.DataEntryPanel.SuspendLayout()
        CType(Me.Descrizione, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Codice, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FormStatusBar
        '
        Me.FormStatusBar.Location = New System.Drawing.Point(0, 390)
        Me.FormStatusBar.Size = New System.Drawing.Size(784, 24)
        '
        'ConfToolBar
        '
        Me.ConfToolBar.Size = New System.Drawing.Size(784, 37)
        '
        'Panel1
        '
        Me.Panel1.Size = New System.Drawing.Size(768, 343)
        '
        'CmdToolBar
        '
        Me.CmdToolBar.Size = New System.Drawing.Size(784, 37)
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        Me.ImageList1.Images.SetKeyName(4, "")
        '
        'ListGrid
        '
        Me.ListGrid.Size = New System.Drawing.Size(16, 343)
        '
        'DataEntryPanel
        '
        Me.DataEntryPanel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.DataEntryPanel.Controls.Add(Me.Descrizione)
        Me.DataEntryPanel.Controls.Add(Me.Codice)
        Me.DataEntryPanel.Controls.Add(Me.Label3)
        Me.DataEntryPanel.Controls.Add(Me.Label1)
        Me.DataEntryPanel.Controls.Add(Me.Label2)
        Me.DataEntryPanel.Controls.Add(Me.Label7)
        Me.DataEntryPanel.Size = New System.Drawing.Size(744, 343)
        '
        'Splitter1
        '
        Me.Splitter1.Size = New System.Drawing.Size(8, 343)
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
        Me.Label2.Size = New System.Drawing.Size(742, 32)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Valori attributo: "
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.LightBlue
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label3.Location = New System.Drawing.Point(8, 86)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(80, 24)
        Me.Label3.TabIndex = 18
        Me.Label3.Text = "Descrizione"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.LightBlue
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(8, 52)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 24)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "Codice"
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
        Me.Label7.Location = New System.Drawing.Point(0, 8)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(104, 325)
        Me.Label7.TabIndex = 20
        '
        'Descrizione
        '
        Me.Descrizione.Location = New System.Drawing.Point(119, 86)
        Me.Descrizione.Name = "Descrizione"
        Me.Descrizione.Size = New System.Drawing.Size(320, 21)
        Me.Descrizione.TabIndex = 22
        '
        'Codice
        '
        Me.Codice.Location = New System.Drawing.Point(119, 52)
        Me.Codice.Name = "Codice"
        Me.Codice.Size = New System.Drawing.Size(160, 21)
        Me.Codice.TabIndex = 21
        '
        'AttributiValori
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(784, 414)
        Me.Name = "AttributiValori"
        Me.Text = "Valori Attributo:"
        Me.Panel1.ResumeLayout(False)
        Me.DataEntryPanel.ResumeLayout(False)
        CType(Me.Descrizione, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Codice, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
