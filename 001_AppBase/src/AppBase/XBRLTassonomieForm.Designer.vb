Namespace AppBase
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class XBRLTassonomieForm
    Inherits AppWindows.SinglePageForm

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla all'interno dell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(XBRLTassonomieForm))
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.LNumero = New System.Windows.Forms.Label
        Me.txtTassonomia = New DorleMex.XtraEditors.TextEdit
        Me.LSTipoConto = New System.Windows.Forms.Label
        Me.LEPeso = New DorleMex.XtraEditors.LookUpEdit
        Me.Panel1.SuspendLayout()
        Me.DataEntryPanel.SuspendLayout()
        CType(Me.txtTassonomia, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LEPeso, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FormStatusBar
        '
        Me.FormStatusBar.Location = New System.Drawing.Point(0, 442)
        Me.FormStatusBar.Size = New System.Drawing.Size(1092, 24)
        '
        'ConfToolBar
        '
        Me.ConfToolBar.Size = New System.Drawing.Size(1092, 37)
        '
        'Panel1
        '
        Me.Panel1.Size = New System.Drawing.Size(1076, 395)
        '
        'CmdToolBar
        '
        Me.CmdToolBar.Size = New System.Drawing.Size(1092, 37)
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
        Me.ListGrid.Size = New System.Drawing.Size(16, 395)
        '
        'DataEntryPanel
        '
        Me.DataEntryPanel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.DataEntryPanel.Controls.Add(Me.Label2)
        Me.DataEntryPanel.Controls.Add(Me.LSTipoConto)
        Me.DataEntryPanel.Controls.Add(Me.LEPeso)
        Me.DataEntryPanel.Controls.Add(Me.LNumero)
        Me.DataEntryPanel.Controls.Add(Me.txtTassonomia)
        Me.DataEntryPanel.Controls.Add(Me.Label7)
        Me.DataEntryPanel.Size = New System.Drawing.Size(1052, 395)
        '
        'Splitter1
        '
        Me.Splitter1.Size = New System.Drawing.Size(8, 395)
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
        Me.Label2.Size = New System.Drawing.Size(1050, 36)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = " Dettaglio Formula"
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
        Me.Label7.Location = New System.Drawing.Point(0, 36)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(116, 368)
        Me.Label7.TabIndex = 20
        '
        'LNumero
        '
        Me.LNumero.BackColor = System.Drawing.Color.LightBlue
        Me.LNumero.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LNumero.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.LNumero.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LNumero.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.LNumero.Location = New System.Drawing.Point(8, 45)
        Me.LNumero.Name = "LNumero"
        Me.LNumero.Size = New System.Drawing.Size(96, 32)
        Me.LNumero.TabIndex = 22
        Me.LNumero.Text = "Codice Tassonomia"
        '
        'txtTassonomia
        '
        Me.txtTassonomia.Location = New System.Drawing.Point(130, 51)
        Me.txtTassonomia.Name = "txtTassonomia"
        Me.txtTassonomia.Size = New System.Drawing.Size(465, 21)
        Me.txtTassonomia.TabIndex = 21
        '
        'LSTipoConto
        '
        Me.LSTipoConto.BackColor = System.Drawing.Color.LightBlue
        Me.LSTipoConto.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LSTipoConto.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.LSTipoConto.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LSTipoConto.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.LSTipoConto.Location = New System.Drawing.Point(8, 87)
        Me.LSTipoConto.Name = "LSTipoConto"
        Me.LSTipoConto.Size = New System.Drawing.Size(97, 16)
        Me.LSTipoConto.TabIndex = 28
        Me.LSTipoConto.Text = "Peso"
        '
        'LEPeso
        '
        Me.LEPeso.Location = New System.Drawing.Point(130, 85)
        Me.LEPeso.Name = "LEPeso"
        Me.LEPeso.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.LEPeso.Properties.PopupWidth = 160
        Me.LEPeso.Size = New System.Drawing.Size(160, 21)
        Me.LEPeso.TabIndex = 27
        '
        'XBRLTassonomieForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1092, 466)
        Me.Name = "XBRLTassonomieForm"
        Me.Text = "Dettaglio Formula"
        Me.Panel1.ResumeLayout(False)
        Me.DataEntryPanel.ResumeLayout(False)
        CType(Me.txtTassonomia, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LEPeso, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents LNumero As System.Windows.Forms.Label
    Friend WithEvents txtTassonomia As DorleMex.XtraEditors.TextEdit
    Friend WithEvents LSTipoConto As System.Windows.Forms.Label
    Friend WithEvents LEPeso As DorleMex.XtraEditors.LookUpEdit
End Class
End Namespace
