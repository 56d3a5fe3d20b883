Namespace AppBase
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StruttureRigheTrad
    Inherits AppWindows.SinglePageForm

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
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Intestazione As System.Windows.Forms.Label
    Friend WithEvents LDescrizione As System.Windows.Forms.Label
    Friend WithEvents Descrizione As DorleMex.XtraEditors.MemoEdit
    Friend WithEvents LCodTradDef As System.Windows.Forms.Label
    Friend WithEvents CodTraduzione As DorleMex.XtraEditors.LookUpEdit

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label7 = New System.Windows.Forms.Label
        Me.Intestazione = New System.Windows.Forms.Label
        Me.LDescrizione = New System.Windows.Forms.Label
        Me.Descrizione = New DorleMex.XtraEditors.MemoEdit
        Me.LCodTradDef = New System.Windows.Forms.Label
        Me.CodTraduzione = New DorleMex.XtraEditors.LookUpEdit
        Me.DataEntryPanel.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.Descrizione, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CodTraduzione, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ListGrid
        '
        Me.ListGrid.Size = New System.Drawing.Size(16, 323)
        Me.ListGrid.Visible = True
        '
        'CmdToolBar
        '
        Me.CmdToolBar.Size = New System.Drawing.Size(792, 34)
        Me.CmdToolBar.Visible = True
        '
        'FormStatusBar
        '
        Me.FormStatusBar.Size = New System.Drawing.Size(792, 24)
        '
        'ConfToolBar
        '
        Me.ConfToolBar.Size = New System.Drawing.Size(792, 34)
        '
        'DataEntryPanel
        '
        Me.DataEntryPanel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.DataEntryPanel.Controls.AddRange(New System.Windows.Forms.Control() {Me.CodTraduzione, Me.LCodTradDef, Me.Descrizione, Me.LDescrizione, Me.Intestazione, Me.Label7})
        Me.DataEntryPanel.Size = New System.Drawing.Size(752, 323)
        Me.DataEntryPanel.Visible = True
        '
        'Panel1
        '
        Me.Panel1.Size = New System.Drawing.Size(776, 323)
        Me.Panel1.Visible = True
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
        Me.Label7.Size = New System.Drawing.Size(104, 320)
        Me.Label7.TabIndex = 13
        '
        'Intestazione
        '
        Me.Intestazione.BackColor = System.Drawing.Color.DodgerBlue
        Me.Intestazione.Dock = System.Windows.Forms.DockStyle.Top
        Me.Intestazione.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold)
        Me.Intestazione.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Intestazione.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Intestazione.Name = "Intestazione"
        Me.Intestazione.Size = New System.Drawing.Size(750, 32)
        Me.Intestazione.TabIndex = 14
        Me.Intestazione.Text = "Definizione traduzioni"
        '
        'LDescrizione
        '
        Me.LDescrizione.BackColor = System.Drawing.Color.LightBlue
        Me.LDescrizione.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LDescrizione.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.LDescrizione.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LDescrizione.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.LDescrizione.Location = New System.Drawing.Point(16, 96)
        Me.LDescrizione.Name = "LDescrizione"
        Me.LDescrizione.Size = New System.Drawing.Size(80, 24)
        Me.LDescrizione.TabIndex = 16
        Me.LDescrizione.Text = "Descrizione"
        '
        'Descrizione
        '
        Me.Descrizione.Location = New System.Drawing.Point(112, 96)
        Me.Descrizione.Name = "Descrizione"
        Me.Descrizione.Size = New System.Drawing.Size(472, 64)
        Me.Descrizione.TabIndex = 1
        Me.Descrizione.Text = "Descrizione"
        '
        'LCodTradDef
        '
        Me.LCodTradDef.BackColor = System.Drawing.Color.LightBlue
        Me.LCodTradDef.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LCodTradDef.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.LCodTradDef.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LCodTradDef.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.LCodTradDef.Location = New System.Drawing.Point(16, 56)
        Me.LCodTradDef.Name = "LCodTradDef"
        Me.LCodTradDef.Size = New System.Drawing.Size(80, 16)
        Me.LCodTradDef.TabIndex = 19
        Me.LCodTradDef.Text = "Lingua"
        '
        'CodTraduzione
        '
        Me.CodTraduzione.Location = New System.Drawing.Point(112, 56)
        Me.CodTraduzione.Name = "CodTraduzione"
        Me.CodTraduzione.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.CodTraduzione.Properties.PopupWidth = 360
        Me.CodTraduzione.Properties.ShowDropDown = DorleMex.XtraEditors.Controls.ShowDropDown.Never
        Me.CodTraduzione.Size = New System.Drawing.Size(360, 21)
        Me.CodTraduzione.TabIndex = 0
        '
        'StruttureRigheTrad
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(792, 397)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.ConfToolBar, Me.CmdToolBar, Me.FormStatusBar, Me.Panel1})
        Me.Name = "StruttureRigheTrad"
        Me.DataEntryPanel.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        CType(Me.Descrizione, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CodTraduzione, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
