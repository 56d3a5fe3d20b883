Namespace AppBase
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ParametriImportazione
    Inherits AppWindows.SinglePageForm

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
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

    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents LookUpTipoBilancio As DorleMex.XtraEditors.LookUpEdit
    Friend WithEvents LookUpStrBilancio As DorleMex.XtraEditors.LookUpEdit
    Public WithEvents Label6 As Label

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ParametriImportazione))
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.LookUpTipoBilancio = New DorleMex.XtraEditors.LookUpEdit
        Me.LookUpStrBilancio = New DorleMex.XtraEditors.LookUpEdit
        Me.Label6 = New System.Windows.Forms.Label
        Me.DataEntryPanel.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.LookUpTipoBilancio, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LookUpStrBilancio, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FormStatusBar
        '
        Me.FormStatusBar.Size = New System.Drawing.Size(720, 24)
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        '
        'ListGrid
        '
        Me.ListGrid.Visible = True
        '
        'DataEntryPanel
        '
        Me.DataEntryPanel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.DataEntryPanel.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label6, Me.LookUpTipoBilancio, Me.LookUpStrBilancio, Me.Label4, Me.Label5, Me.Label7})
        Me.DataEntryPanel.Size = New System.Drawing.Size(680, 346)
        Me.DataEntryPanel.Visible = True
        '
        'Panel1
        '
        Me.Panel1.Size = New System.Drawing.Size(704, 346)
        Me.Panel1.Visible = True
        '
        'CmdToolBar
        '
        Me.CmdToolBar.Location = New System.Drawing.Point(0, 34)
        Me.CmdToolBar.Size = New System.Drawing.Size(720, 34)
        Me.CmdToolBar.Visible = True
        '
        'ConfToolBar
        '
        Me.ConfToolBar.Size = New System.Drawing.Size(720, 34)
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.LightBlue
        Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label5.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label5.Location = New System.Drawing.Point(16, 53)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(72, 24)
        Me.Label5.TabIndex = 24
        Me.Label5.Text = "Struttura"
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
        Me.Label7.Location = New System.Drawing.Point(0, 32)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(104, 328)
        Me.Label7.TabIndex = 26
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.LightBlue
        Me.Label4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label4.Location = New System.Drawing.Point(16, 83)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 24)
        Me.Label4.TabIndex = 31
        Me.Label4.Text = "Tipo"
        '
        'LookUpTipoBilancio
        '
        Me.LookUpTipoBilancio.Location = New System.Drawing.Point(120, 80)
        Me.LookUpTipoBilancio.Name = "LookUpTipoBilancio"
        Me.LookUpTipoBilancio.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.LookUpTipoBilancio.Properties.DisabledBackColor = System.Drawing.SystemColors.Window
        Me.LookUpTipoBilancio.Properties.DisabledForeColor = System.Drawing.SystemColors.ControlText
        Me.LookUpTipoBilancio.Properties.PopupWidth = 288
        Me.LookUpTipoBilancio.Properties.ShowDropDown = DorleMex.XtraEditors.Controls.ShowDropDown.Never
        Me.LookUpTipoBilancio.Size = New System.Drawing.Size(288, 21)
        Me.LookUpTipoBilancio.TabIndex = 186
        '
        'LookUpStrBilancio
        '
        Me.LookUpStrBilancio.Location = New System.Drawing.Point(120, 48)
        Me.LookUpStrBilancio.Name = "LookUpStrBilancio"
        Me.LookUpStrBilancio.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.LookUpStrBilancio.Properties.PopupWidth = 288
        Me.LookUpStrBilancio.Properties.ShowDropDown = DorleMex.XtraEditors.Controls.ShowDropDown.Never
        Me.LookUpStrBilancio.Size = New System.Drawing.Size(288, 21)
        Me.LookUpStrBilancio.TabIndex = 185
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.DodgerBlue
        Me.Label6.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold)
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label6.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(678, 32)
        Me.Label6.TabIndex = 187
        Me.Label6.Text = " Parametri di importazione"
        '
        'ParametriImportazione
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(720, 393)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.CmdToolBar, Me.ConfToolBar, Me.Panel1, Me.FormStatusBar})
        Me.Name = "ParametriImportazione"
        Me.Text = "Gestione parametri di importazione"
        Me.DataEntryPanel.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        CType(Me.LookUpTipoBilancio, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LookUpStrBilancio, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
