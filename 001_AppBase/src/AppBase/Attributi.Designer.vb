Namespace AppBase
Partial Class Attributi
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

    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents CodInterno As DorleMex.XtraEditors.TextEdit
    Friend WithEvents Descrizione As DorleMex.XtraEditors.TextEdit
    Friend WithEvents Tipo As DorleMex.XtraEditors.LookUpEdit

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Attributi))
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.CodInterno = New DorleMex.XtraEditors.TextEdit
        Me.Descrizione = New DorleMex.XtraEditors.TextEdit
        Me.Tipo = New DorleMex.XtraEditors.LookUpEdit
        Me.Panel1.SuspendLayout()
        Me.DataEntryPanel.SuspendLayout()
        CType(Me.CodInterno, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Descrizione, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Tipo, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.DataEntryPanel.Controls.Add(Me.Tipo)
        Me.DataEntryPanel.Controls.Add(Me.Descrizione)
        Me.DataEntryPanel.Controls.Add(Me.CodInterno)
        Me.DataEntryPanel.Controls.Add(Me.Label2)
        Me.DataEntryPanel.Controls.Add(Me.Label5)
        Me.DataEntryPanel.Controls.Add(Me.Label3)
        Me.DataEntryPanel.Controls.Add(Me.Label1)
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
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Anagrafica attributi"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.LightBlue
        Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label5.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label5.Location = New System.Drawing.Point(8, 121)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(84, 24)
        Me.Label5.TabIndex = 15
        Me.Label5.Text = "Tipo"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.LightBlue
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label3.Location = New System.Drawing.Point(8, 86)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(84, 24)
        Me.Label3.TabIndex = 14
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
        Me.Label1.Size = New System.Drawing.Size(84, 24)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "ID attributo"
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
        Me.Label7.Location = New System.Drawing.Point(0, 16)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(102, 325)
        Me.Label7.TabIndex = 16
        '
        'CodInterno
        '
        Me.CodInterno.Location = New System.Drawing.Point(118, 52)
        Me.CodInterno.Name = "CodInterno"
        Me.CodInterno.Size = New System.Drawing.Size(160, 21)
        Me.CodInterno.TabIndex = 19
        '
        'Descrizione
        '
        Me.Descrizione.Location = New System.Drawing.Point(118, 86)
        Me.Descrizione.Name = "Descrizione"
        Me.Descrizione.Size = New System.Drawing.Size(320, 21)
        Me.Descrizione.TabIndex = 20
        '
        'Tipo
        '
        Me.Tipo.Location = New System.Drawing.Point(118, 121)
        Me.Tipo.Name = "Tipo"
        Me.Tipo.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.Tipo.Properties.PopupWidth = 344
        Me.Tipo.Size = New System.Drawing.Size(160, 25)
        Me.Tipo.TabIndex = 21
        '
        'Attributi
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(784, 414)
        Me.Name = "Attributi"
        Me.Text = "Attributi"
        Me.Panel1.ResumeLayout(False)
        Me.DataEntryPanel.ResumeLayout(False)
        CType(Me.CodInterno, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Descrizione, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Tipo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
