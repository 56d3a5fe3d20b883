Namespace AppBase
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ParametriExpRett3Periodi
    Inherits System.Windows.Forms.Form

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

    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents OutFile As DorleMex.XtraEditors.ButtonEdit
    Friend WithEvents btnEsporta As System.Windows.Forms.Button
    Friend WithEvents btnAnnulla As System.Windows.Forms.Button
    Friend WithEvents EsportaCE As DorleMex.XtraEditors.CheckEdit
    Friend WithEvents EsportaSP As DorleMex.XtraEditors.CheckEdit
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents ButtonEdit1 As DorleMex.XtraEditors.ButtonEdit
    Friend WithEvents ButtonEdit2 As DorleMex.XtraEditors.ButtonEdit
    Friend WithEvents ButtonEdit3 As DorleMex.XtraEditors.ButtonEdit
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents ButtonEdit4 As DorleMex.XtraEditors.ButtonEdit
    Friend WithEvents ButtonEdit5 As DorleMex.XtraEditors.ButtonEdit
    Friend WithEvents ButtonEdit6 As DorleMex.XtraEditors.ButtonEdit
    Public WithEvents Label12 As System.Windows.Forms.Label
    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.OutFile = New DorleMex.XtraEditors.ButtonEdit()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.btnEsporta = New System.Windows.Forms.Button()
        Me.btnAnnulla = New System.Windows.Forms.Button()
        Me.EsportaCE = New DorleMex.XtraEditors.CheckEdit()
        Me.EsportaSP = New DorleMex.XtraEditors.CheckEdit()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.ButtonEdit1 = New DorleMex.XtraEditors.ButtonEdit()
        Me.ButtonEdit2 = New DorleMex.XtraEditors.ButtonEdit()
        Me.ButtonEdit3 = New DorleMex.XtraEditors.ButtonEdit()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.ButtonEdit4 = New DorleMex.XtraEditors.ButtonEdit()
        Me.ButtonEdit5 = New DorleMex.XtraEditors.ButtonEdit()
        Me.ButtonEdit6 = New DorleMex.XtraEditors.ButtonEdit()
        CType(Me.OutFile, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EsportaCE, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EsportaSP, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ButtonEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ButtonEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ButtonEdit3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ButtonEdit4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ButtonEdit5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ButtonEdit6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.DodgerBlue
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold)
        Me.Label3.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label3.Location = New System.Drawing.Point(0, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(448, 32)
        Me.Label3.TabIndex = 149
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.BackColor = System.Drawing.Color.LightBlue
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(96, 585)
        Me.Label1.TabIndex = 150
        '
        'Label9
        '
        Me.Label9.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label9.BackColor = System.Drawing.Color.FromArgb(CType(CType(107, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(233, Byte), Integer))
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.White
        Me.Label9.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label9.Location = New System.Drawing.Point(8, 144)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(293, 24)
        Me.Label9.TabIndex = 151
        Me.Label9.Text = "Stato patrimoniale"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(107, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(233, Byte), Integer))
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(0, 144)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(621, 24)
        Me.Label2.TabIndex = 152
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.DodgerBlue
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold)
        Me.Label4.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label4.Location = New System.Drawing.Point(8, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(232, 32)
        Me.Label4.TabIndex = 153
        Me.Label4.Text = "Parametri esportazione"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.LightBlue
        Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label5.Location = New System.Drawing.Point(12, 207)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(80, 22)
        Me.Label5.TabIndex = 157
        Me.Label5.Text = "Periodo 2"
        '
        'Label6
        '
        Me.Label6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.BackColor = System.Drawing.Color.FromArgb(CType(CType(107, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(233, Byte), Integer))
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.White
        Me.Label6.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label6.Location = New System.Drawing.Point(8, 267)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(293, 24)
        Me.Label6.TabIndex = 160
        Me.Label6.Text = "Cobnto economico"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label7
        '
        Me.Label7.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label7.BackColor = System.Drawing.Color.FromArgb(CType(CType(107, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(233, Byte), Integer))
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.White
        Me.Label7.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label7.Location = New System.Drawing.Point(0, 267)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(621, 24)
        Me.Label7.TabIndex = 161
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.LightBlue
        Me.Label8.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label8.Location = New System.Drawing.Point(12, 331)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(80, 22)
        Me.Label8.TabIndex = 164
        Me.Label8.Text = "Periodo 2"
        '
        'OutFile
        '
        Me.OutFile.Location = New System.Drawing.Point(112, 48)
        Me.OutFile.Name = "OutFile"
        Me.OutFile.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton())
        Me.OutFile.Size = New System.Drawing.Size(320, 22)
        Me.OutFile.TabIndex = 175
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.LightBlue
        Me.Label11.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label11.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label11.Location = New System.Drawing.Point(12, 48)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(80, 24)
        Me.Label11.TabIndex = 176
        Me.Label11.Text = "Esporta in"
        '
        'btnEsporta
        '
        Me.btnEsporta.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.btnEsporta.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnEsporta.Location = New System.Drawing.Point(336, 400)
        Me.btnEsporta.Name = "btnEsporta"
        Me.btnEsporta.Size = New System.Drawing.Size(96, 24)
        Me.btnEsporta.TabIndex = 177
        Me.btnEsporta.Text = "Esporta"
        Me.btnEsporta.UseVisualStyleBackColor = False
        '
        'btnAnnulla
        '
        Me.btnAnnulla.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.btnAnnulla.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAnnulla.Location = New System.Drawing.Point(232, 400)
        Me.btnAnnulla.Name = "btnAnnulla"
        Me.btnAnnulla.Size = New System.Drawing.Size(96, 24)
        Me.btnAnnulla.TabIndex = 178
        Me.btnAnnulla.Text = "Annulla"
        Me.btnAnnulla.UseVisualStyleBackColor = False
        '
        'EsportaCE
        '
        Me.EsportaCE.CheckState = System.Windows.Forms.CheckState.Checked
        Me.EsportaCE.Location = New System.Drawing.Point(112, 112)
        Me.EsportaCE.Name = "EsportaCE"
        Me.EsportaCE.Properties.BorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.NoBorder
        Me.EsportaCE.Properties.Caption = "  Conto Economico"
        Me.EsportaCE.Properties.CheckStyle = DorleMex.XtraEditors.Controls.CheckStyles.Standard
        Me.EsportaCE.Properties.FullFocusRect = False
        Me.EsportaCE.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", CType(1023, DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.Color.WhiteSmoke, System.Drawing.SystemColors.WindowText)
        Me.EsportaCE.Size = New System.Drawing.Size(224, 18)
        Me.EsportaCE.TabIndex = 179
        '
        'EsportaSP
        '
        Me.EsportaSP.CheckState = System.Windows.Forms.CheckState.Checked
        Me.EsportaSP.Location = New System.Drawing.Point(112, 80)
        Me.EsportaSP.Name = "EsportaSP"
        Me.EsportaSP.Properties.BorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.NoBorder
        Me.EsportaSP.Properties.Caption = "  Stato Patrimoniale"
        Me.EsportaSP.Properties.CheckStyle = DorleMex.XtraEditors.Controls.CheckStyles.Standard
        Me.EsportaSP.Properties.FullFocusRect = False
        Me.EsportaSP.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", CType(1023, DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.Color.WhiteSmoke, System.Drawing.SystemColors.WindowText)
        Me.EsportaSP.Size = New System.Drawing.Size(224, 18)
        Me.EsportaSP.TabIndex = 180
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.LightBlue
        Me.Label12.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label12.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label12.Location = New System.Drawing.Point(12, 80)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(80, 24)
        Me.Label12.TabIndex = 181
        Me.Label12.Text = "Esporta"
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.LightBlue
        Me.Label13.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label13.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label13.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label13.Location = New System.Drawing.Point(12, 179)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(80, 22)
        Me.Label13.TabIndex = 182
        Me.Label13.Text = "Periodo 1"
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.LightBlue
        Me.Label10.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label10.Location = New System.Drawing.Point(12, 303)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(80, 22)
        Me.Label10.TabIndex = 185
        Me.Label10.Text = "Periodo 1"
        '
        'ButtonEdit1
        '
        Me.ButtonEdit1.Location = New System.Drawing.Point(112, 179)
        Me.ButtonEdit1.Name = "ButtonEdit1"
        Me.ButtonEdit1.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton())
        Me.ButtonEdit1.Size = New System.Drawing.Size(320, 22)
        Me.ButtonEdit1.TabIndex = 186
        '
        'ButtonEdit2
        '
        Me.ButtonEdit2.Location = New System.Drawing.Point(112, 207)
        Me.ButtonEdit2.Name = "ButtonEdit2"
        Me.ButtonEdit2.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton())
        Me.ButtonEdit2.Size = New System.Drawing.Size(320, 22)
        Me.ButtonEdit2.TabIndex = 187
        '
        'ButtonEdit3
        '
        Me.ButtonEdit3.Location = New System.Drawing.Point(112, 235)
        Me.ButtonEdit3.Name = "ButtonEdit3"
        Me.ButtonEdit3.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton())
        Me.ButtonEdit3.Size = New System.Drawing.Size(320, 22)
        Me.ButtonEdit3.TabIndex = 188
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.LightBlue
        Me.Label14.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label14.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label14.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label14.Location = New System.Drawing.Point(12, 235)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(80, 22)
        Me.Label14.TabIndex = 189
        Me.Label14.Text = "Periodo 3"
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.Color.LightBlue
        Me.Label15.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label15.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label15.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label15.Location = New System.Drawing.Point(12, 359)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(80, 22)
        Me.Label15.TabIndex = 190
        Me.Label15.Text = "Periodo 3"
        '
        'ButtonEdit4
        '
        Me.ButtonEdit4.Location = New System.Drawing.Point(112, 303)
        Me.ButtonEdit4.Name = "ButtonEdit4"
        Me.ButtonEdit4.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton())
        Me.ButtonEdit4.Size = New System.Drawing.Size(320, 22)
        Me.ButtonEdit4.TabIndex = 191
        '
        'ButtonEdit5
        '
        Me.ButtonEdit5.Location = New System.Drawing.Point(112, 331)
        Me.ButtonEdit5.Name = "ButtonEdit5"
        Me.ButtonEdit5.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton())
        Me.ButtonEdit5.Size = New System.Drawing.Size(320, 22)
        Me.ButtonEdit5.TabIndex = 192
        '
        'ButtonEdit6
        '
        Me.ButtonEdit6.Location = New System.Drawing.Point(112, 359)
        Me.ButtonEdit6.Name = "ButtonEdit6"
        Me.ButtonEdit6.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton())
        Me.ButtonEdit6.Size = New System.Drawing.Size(320, 22)
        Me.ButtonEdit6.TabIndex = 193
        '
        'ParametriExpRett3Periodi
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(447, 436)
        Me.Controls.Add(Me.ButtonEdit6)
        Me.Controls.Add(Me.ButtonEdit5)
        Me.Controls.Add(Me.ButtonEdit4)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.ButtonEdit3)
        Me.Controls.Add(Me.ButtonEdit2)
        Me.Controls.Add(Me.ButtonEdit1)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.EsportaSP)
        Me.Controls.Add(Me.EsportaCE)
        Me.Controls.Add(Me.btnAnnulla)
        Me.Controls.Add(Me.btnEsporta)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.OutFile)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "ParametriExpRett3Periodi"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " Esporta rettificato 3 periodi"
        CType(Me.OutFile, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EsportaCE, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EsportaSP, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ButtonEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ButtonEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ButtonEdit3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ButtonEdit4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ButtonEdit5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ButtonEdit6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
