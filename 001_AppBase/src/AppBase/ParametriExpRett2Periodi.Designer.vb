Namespace AppBase
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ParametriExpRett2Periodi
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
    Friend WithEvents AnnoSP2 As DorleMex.XtraEditors.LookUpEdit
    Friend WithEvents MeseSP2 As DorleMex.XtraEditors.LookUpEdit
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents MeseCE2 As DorleMex.XtraEditors.LookUpEdit
    Friend WithEvents AnnoCE2 As DorleMex.XtraEditors.LookUpEdit
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents OutFile As DorleMex.XtraEditors.ButtonEdit
    Friend WithEvents btnEsporta As System.Windows.Forms.Button
    Friend WithEvents btnAnnulla As System.Windows.Forms.Button
    Friend WithEvents EsportaCE As DorleMex.XtraEditors.CheckEdit
    Friend WithEvents EsportaSP As DorleMex.XtraEditors.CheckEdit
    Friend WithEvents MeseSP1 As DorleMex.XtraEditors.LookUpEdit
    Friend WithEvents AnnoSP1 As DorleMex.XtraEditors.LookUpEdit
    Public WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents MeseCE1 As DorleMex.XtraEditors.LookUpEdit
    Friend WithEvents AnnoCE1 As DorleMex.XtraEditors.LookUpEdit
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.AnnoSP2 = New DorleMex.XtraEditors.LookUpEdit
        Me.MeseSP2 = New DorleMex.XtraEditors.LookUpEdit
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.MeseCE2 = New DorleMex.XtraEditors.LookUpEdit
        Me.AnnoCE2 = New DorleMex.XtraEditors.LookUpEdit
        Me.Label8 = New System.Windows.Forms.Label
        Me.OutFile = New DorleMex.XtraEditors.ButtonEdit
        Me.Label11 = New System.Windows.Forms.Label
        Me.btnEsporta = New System.Windows.Forms.Button
        Me.btnAnnulla = New System.Windows.Forms.Button
        Me.EsportaCE = New DorleMex.XtraEditors.CheckEdit
        Me.EsportaSP = New DorleMex.XtraEditors.CheckEdit
        Me.Label12 = New System.Windows.Forms.Label
        Me.MeseSP1 = New DorleMex.XtraEditors.LookUpEdit
        Me.AnnoSP1 = New DorleMex.XtraEditors.LookUpEdit
        Me.Label13 = New System.Windows.Forms.Label
        Me.MeseCE1 = New DorleMex.XtraEditors.LookUpEdit
        Me.AnnoCE1 = New DorleMex.XtraEditors.LookUpEdit
        Me.Label10 = New System.Windows.Forms.Label
        CType(Me.AnnoSP2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MeseSP2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MeseCE2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AnnoCE2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OutFile, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EsportaCE, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EsportaSP, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MeseSP1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AnnoSP1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MeseCE1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AnnoCE1, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.Label1.Size = New System.Drawing.Size(96, 524)
        Me.Label1.TabIndex = 150
        '
        'Label9
        '
        Me.Label9.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label9.BackColor = System.Drawing.Color.FromArgb(107, 180, 233)
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.White
        Me.Label9.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label9.Location = New System.Drawing.Point(8, 144)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(288, 24)
        Me.Label9.TabIndex = 151
        Me.Label9.Text = "Stato patrimoniale"
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(107, 180, 233)
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(0, 144)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(616, 24)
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
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.LightBlue
        Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label5.Location = New System.Drawing.Point(8, 205)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(80, 24)
        Me.Label5.TabIndex = 157
        Me.Label5.Text = "Periodo 2"
        '
        'AnnoSP2
        '
        Me.AnnoSP2.Location = New System.Drawing.Point(112, 205)
        Me.AnnoSP2.Name = "AnnoSP2"
        Me.AnnoSP2.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.AnnoSP2.Properties.LookUpData.DisplayField = "Descrizione"
        Me.AnnoSP2.Properties.LookUpData.KeyField = "Descrizione"
        Me.AnnoSP2.Properties.LookUpData.ListFields.Add(New DorleMex.XtraEditors.Controls.LookUpColumnInfo("Descrizione", 84, "Descrizione"))
        Me.AnnoSP2.Properties.PopupWidth = 272
        Me.AnnoSP2.Properties.ShowDropDown = DorleMex.XtraEditors.Controls.ShowDropDown.Never
        Me.AnnoSP2.Size = New System.Drawing.Size(96, 21)
        Me.AnnoSP2.TabIndex = 158
        '
        'MeseSP2
        '
        Me.MeseSP2.Location = New System.Drawing.Point(216, 205)
        Me.MeseSP2.Name = "MeseSP2"
        Me.MeseSP2.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.MeseSP2.Properties.LookUpData.DisplayField = "Descrizione"
        Me.MeseSP2.Properties.LookUpData.KeyField = "Descrizione"
        Me.MeseSP2.Properties.LookUpData.ListFields.Add(New DorleMex.XtraEditors.Controls.LookUpColumnInfo("Descrizione", 84, "Descrizione"))
        Me.MeseSP2.Properties.PopupWidth = 272
        Me.MeseSP2.Properties.ShowDropDown = DorleMex.XtraEditors.Controls.ShowDropDown.Never
        Me.MeseSP2.Size = New System.Drawing.Size(168, 21)
        Me.MeseSP2.TabIndex = 159
        '
        'Label6
        '
        Me.Label6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.BackColor = System.Drawing.Color.FromArgb(107, 180, 233)
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.White
        Me.Label6.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label6.Location = New System.Drawing.Point(8, 238)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(288, 24)
        Me.Label6.TabIndex = 160
        Me.Label6.Text = "Cobnto economico"
        '
        'Label7
        '
        Me.Label7.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label7.BackColor = System.Drawing.Color.FromArgb(107, 180, 233)
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.White
        Me.Label7.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label7.Location = New System.Drawing.Point(0, 238)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(616, 24)
        Me.Label7.TabIndex = 161
        '
        'MeseCE2
        '
        Me.MeseCE2.Location = New System.Drawing.Point(216, 298)
        Me.MeseCE2.Name = "MeseCE2"
        Me.MeseCE2.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.MeseCE2.Properties.LookUpData.DisplayField = "Descrizione"
        Me.MeseCE2.Properties.LookUpData.KeyField = "Descrizione"
        Me.MeseCE2.Properties.LookUpData.ListFields.Add(New DorleMex.XtraEditors.Controls.LookUpColumnInfo("Descrizione", 84, "Descrizione"))
        Me.MeseCE2.Properties.PopupWidth = 272
        Me.MeseCE2.Properties.ShowDropDown = DorleMex.XtraEditors.Controls.ShowDropDown.Never
        Me.MeseCE2.Size = New System.Drawing.Size(168, 21)
        Me.MeseCE2.TabIndex = 166
        '
        'AnnoCE2
        '
        Me.AnnoCE2.Location = New System.Drawing.Point(112, 298)
        Me.AnnoCE2.Name = "AnnoCE2"
        Me.AnnoCE2.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.AnnoCE2.Properties.LookUpData.DisplayField = "Descrizione"
        Me.AnnoCE2.Properties.LookUpData.KeyField = "Descrizione"
        Me.AnnoCE2.Properties.LookUpData.ListFields.Add(New DorleMex.XtraEditors.Controls.LookUpColumnInfo("Descrizione", 84, "Descrizione"))
        Me.AnnoCE2.Properties.PopupWidth = 272
        Me.AnnoCE2.Properties.ShowDropDown = DorleMex.XtraEditors.Controls.ShowDropDown.Never
        Me.AnnoCE2.Size = New System.Drawing.Size(96, 21)
        Me.AnnoCE2.TabIndex = 165
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.LightBlue
        Me.Label8.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label8.Location = New System.Drawing.Point(8, 298)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(80, 24)
        Me.Label8.TabIndex = 164
        Me.Label8.Text = "Periodo 2"
        '
        'OutFile
        '
        Me.OutFile.Location = New System.Drawing.Point(112, 48)
        Me.OutFile.Name = "OutFile"
        Me.OutFile.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton)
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
        Me.Label11.Location = New System.Drawing.Point(8, 48)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(80, 24)
        Me.Label11.TabIndex = 176
        Me.Label11.Text = "Esporta in"
        '
        'btnEsporta
        '
        Me.btnEsporta.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.btnEsporta.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnEsporta.Location = New System.Drawing.Point(334, 338)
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
        Me.btnAnnulla.Location = New System.Drawing.Point(230, 338)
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
        Me.EsportaCE.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", CType((((((((((DorleMex.Utils.StyleOptions.StyleEnabled Or DorleMex.Utils.StyleOptions.UseBackColor) _
                    Or DorleMex.Utils.StyleOptions.UseDrawEndEllipsis) _
                    Or DorleMex.Utils.StyleOptions.UseDrawFocusRect) _
                    Or DorleMex.Utils.StyleOptions.UseFont) _
                    Or DorleMex.Utils.StyleOptions.UseForeColor) _
                    Or DorleMex.Utils.StyleOptions.UseHorzAlignment) _
                    Or DorleMex.Utils.StyleOptions.UseImage) _
                    Or DorleMex.Utils.StyleOptions.UseWordWrap) _
                    Or DorleMex.Utils.StyleOptions.UseVertAlignment), DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.Color.WhiteSmoke, System.Drawing.SystemColors.WindowText)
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
        Me.EsportaSP.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", CType((((((((((DorleMex.Utils.StyleOptions.StyleEnabled Or DorleMex.Utils.StyleOptions.UseBackColor) _
                    Or DorleMex.Utils.StyleOptions.UseDrawEndEllipsis) _
                    Or DorleMex.Utils.StyleOptions.UseDrawFocusRect) _
                    Or DorleMex.Utils.StyleOptions.UseFont) _
                    Or DorleMex.Utils.StyleOptions.UseForeColor) _
                    Or DorleMex.Utils.StyleOptions.UseHorzAlignment) _
                    Or DorleMex.Utils.StyleOptions.UseImage) _
                    Or DorleMex.Utils.StyleOptions.UseWordWrap) _
                    Or DorleMex.Utils.StyleOptions.UseVertAlignment), DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.Color.WhiteSmoke, System.Drawing.SystemColors.WindowText)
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
        Me.Label12.Location = New System.Drawing.Point(8, 80)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(80, 24)
        Me.Label12.TabIndex = 181
        Me.Label12.Text = "Esporta"
        '
        'MeseSP1
        '
        Me.MeseSP1.Location = New System.Drawing.Point(216, 177)
        Me.MeseSP1.Name = "MeseSP1"
        Me.MeseSP1.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.MeseSP1.Properties.LookUpData.DisplayField = "Descrizione"
        Me.MeseSP1.Properties.LookUpData.KeyField = "Descrizione"
        Me.MeseSP1.Properties.LookUpData.ListFields.Add(New DorleMex.XtraEditors.Controls.LookUpColumnInfo("Descrizione", 84, "Descrizione"))
        Me.MeseSP1.Properties.PopupWidth = 272
        Me.MeseSP1.Properties.ShowDropDown = DorleMex.XtraEditors.Controls.ShowDropDown.Never
        Me.MeseSP1.Size = New System.Drawing.Size(168, 21)
        Me.MeseSP1.TabIndex = 184
        '
        'AnnoSP1
        '
        Me.AnnoSP1.Location = New System.Drawing.Point(112, 177)
        Me.AnnoSP1.Name = "AnnoSP1"
        Me.AnnoSP1.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.AnnoSP1.Properties.LookUpData.DisplayField = "Descrizione"
        Me.AnnoSP1.Properties.LookUpData.KeyField = "Descrizione"
        Me.AnnoSP1.Properties.LookUpData.ListFields.Add(New DorleMex.XtraEditors.Controls.LookUpColumnInfo("Descrizione", 84, "Descrizione"))
        Me.AnnoSP1.Properties.PopupWidth = 272
        Me.AnnoSP1.Properties.ShowDropDown = DorleMex.XtraEditors.Controls.ShowDropDown.Never
        Me.AnnoSP1.Size = New System.Drawing.Size(96, 21)
        Me.AnnoSP1.TabIndex = 183
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.LightBlue
        Me.Label13.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label13.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label13.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label13.Location = New System.Drawing.Point(8, 177)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(80, 24)
        Me.Label13.TabIndex = 182
        Me.Label13.Text = "Periodo 1"
        '
        'MeseCE1
        '
        Me.MeseCE1.Location = New System.Drawing.Point(216, 271)
        Me.MeseCE1.Name = "MeseCE1"
        Me.MeseCE1.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.MeseCE1.Properties.LookUpData.DisplayField = "Descrizione"
        Me.MeseCE1.Properties.LookUpData.KeyField = "Descrizione"
        Me.MeseCE1.Properties.LookUpData.ListFields.Add(New DorleMex.XtraEditors.Controls.LookUpColumnInfo("Descrizione", 84, "Descrizione"))
        Me.MeseCE1.Properties.PopupWidth = 272
        Me.MeseCE1.Properties.ShowDropDown = DorleMex.XtraEditors.Controls.ShowDropDown.Never
        Me.MeseCE1.Size = New System.Drawing.Size(168, 21)
        Me.MeseCE1.TabIndex = 187
        '
        'AnnoCE1
        '
        Me.AnnoCE1.Location = New System.Drawing.Point(112, 271)
        Me.AnnoCE1.Name = "AnnoCE1"
        Me.AnnoCE1.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.AnnoCE1.Properties.LookUpData.DisplayField = "Descrizione"
        Me.AnnoCE1.Properties.LookUpData.KeyField = "Descrizione"
        Me.AnnoCE1.Properties.LookUpData.ListFields.Add(New DorleMex.XtraEditors.Controls.LookUpColumnInfo("Descrizione", 84, "Descrizione"))
        Me.AnnoCE1.Properties.PopupWidth = 272
        Me.AnnoCE1.Properties.ShowDropDown = DorleMex.XtraEditors.Controls.ShowDropDown.Never
        Me.AnnoCE1.Size = New System.Drawing.Size(96, 21)
        Me.AnnoCE1.TabIndex = 186
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.LightBlue
        Me.Label10.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label10.Location = New System.Drawing.Point(8, 271)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(80, 24)
        Me.Label10.TabIndex = 185
        Me.Label10.Text = "Periodo 1"
        '
        'ParametriExpRett2Periodi
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(442, 375)
        Me.Controls.Add(Me.MeseCE1)
        Me.Controls.Add(Me.AnnoCE1)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.MeseSP1)
        Me.Controls.Add(Me.AnnoSP1)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.EsportaSP)
        Me.Controls.Add(Me.EsportaCE)
        Me.Controls.Add(Me.btnAnnulla)
        Me.Controls.Add(Me.btnEsporta)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.OutFile)
        Me.Controls.Add(Me.MeseCE2)
        Me.Controls.Add(Me.AnnoCE2)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.MeseSP2)
        Me.Controls.Add(Me.AnnoSP2)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "ParametriExpRett2Periodi"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Parametri esportazione"
        CType(Me.AnnoSP2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MeseSP2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MeseCE2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AnnoCE2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OutFile, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EsportaCE, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EsportaSP, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MeseSP1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AnnoSP1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MeseCE1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AnnoCE1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
