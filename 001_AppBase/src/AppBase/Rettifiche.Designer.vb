Namespace AppBase
Partial Class Rettifiche

	'Metodo Dispose dell'override di UserControl per pulire l'elenco dei componenti.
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

	Friend WithEvents LDescrizione As System.Windows.Forms.Label
	Friend WithEvents Label7 As System.Windows.Forms.Label
	Friend WithEvents Intestazione As System.Windows.Forms.Label
	Friend WithEvents DatiRettifica As AppComponents.EnhPanel
	Friend WithEvents LNumero As System.Windows.Forms.Label
	Friend WithEvents txtNumero As DorleMex.XtraEditors.TextEdit
	Friend WithEvents txtDescrizione As DorleMex.XtraEditors.TextEdit
	Friend WithEvents Note As DorleMex.XtraEditors.MemoEdit
	Friend WithEvents LNote As System.Windows.Forms.Label
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
	Friend WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
	Friend WithEvents InserisciRiga As System.Windows.Forms.ToolBarButton
	Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
	Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
	Friend WithEvents ContextMenu2 As System.Windows.Forms.ContextMenu
	Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
	Friend WithEvents EffettoSuPNTot As DorleMex.XtraEditors.TextEdit
	Friend WithEvents EffettoSuUTot As DorleMex.XtraEditors.TextEdit
	Friend WithEvents EffettoSuPN As DorleMex.XtraEditors.TextEdit
	Friend WithEvents EffettoSuU As DorleMex.XtraEditors.TextEdit
	Public WithEvents LTipoRettifica As System.Windows.Forms.Label
	Public WithEvents GroupBox2 As System.Windows.Forms.GroupBox
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents LookUpTipoRettifiche As DorleMex.XtraEditors.LookUpEdit
	Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
	'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
	'Può essere modificata mediante Progettazione Windows Form.  
	'Non modificarla nell'editor del codice.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Rettifiche))
		Me.LDescrizione = New System.Windows.Forms.Label
		Me.LNumero = New System.Windows.Forms.Label
		Me.Label7 = New System.Windows.Forms.Label
		Me.Intestazione = New System.Windows.Forms.Label
		Me.txtNumero = New DorleMex.XtraEditors.TextEdit
		Me.DatiRettifica = New AppComponents.EnhPanel
		Me.GroupBox1 = New System.Windows.Forms.GroupBox
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label4 = New System.Windows.Forms.Label
		Me.EffettoSuPN = New DorleMex.XtraEditors.TextEdit
		Me.EffettoSuU = New DorleMex.XtraEditors.TextEdit
		Me.LookUpTipoRettifiche = New DorleMex.XtraEditors.LookUpEdit
		Me.Label5 = New System.Windows.Forms.Label
		Me.LNote = New System.Windows.Forms.Label
		Me.Note = New DorleMex.XtraEditors.MemoEdit
		Me.txtDescrizione = New DorleMex.XtraEditors.TextEdit
		Me.LTipoRettifica = New System.Windows.Forms.Label
		Me.GroupBox2 = New System.Windows.Forms.GroupBox
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.EffettoSuPNTot = New DorleMex.XtraEditors.TextEdit
		Me.EffettoSuUTot = New DorleMex.XtraEditors.TextEdit
		Me.ToolBar1 = New System.Windows.Forms.ToolBar
		Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton
		Me.InserisciRiga = New System.Windows.Forms.ToolBarButton
		Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
		Me.MenuItem1 = New System.Windows.Forms.MenuItem
		Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
		Me.ContextMenu2 = New System.Windows.Forms.ContextMenu
		Me.MenuItem2 = New System.Windows.Forms.MenuItem
		Me.RicercaPanel.SuspendLayout()
		Me.BottonPanel.SuspendLayout()
		CType(Me.txtNumero, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.DatiRettifica.SuspendLayout()
		Me.GroupBox1.SuspendLayout()
		CType(Me.EffettoSuPN, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.EffettoSuU, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.LookUpTipoRettifiche, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Note, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.txtDescrizione, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.GroupBox2.SuspendLayout()
		CType(Me.EffettoSuPNTot, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.EffettoSuUTot, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'CmdToolBar
		'
		resources.ApplyResources(Me.CmdToolBar, "CmdToolBar")
		'
		'RicercaPanel
		'
		resources.ApplyResources(Me.RicercaPanel, "RicercaPanel")
		Me.RicercaPanel.Tag = Me.Ricerca
		'
		'BottonPanel
		'
		resources.ApplyResources(Me.BottonPanel, "BottonPanel")
		'
		'ListGrid
		'
		resources.ApplyResources(Me.ListGrid, "ListGrid")
		'
		'FormStatusBar
		'
		resources.ApplyResources(Me.FormStatusBar, "FormStatusBar")
		'
		'Ricerca
		'
		Me.Ricerca.BackColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(180, Byte), Integer))
		resources.ApplyResources(Me.Ricerca, "Ricerca")
		Me.Ricerca.Tag = New Integer() {-1, 0}
		Me.Ricerca.Value = True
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
		'ConfToolBar
		'
		resources.ApplyResources(Me.ConfToolBar, "ConfToolBar")
		'
		'LDescrizione
		'
		Me.LDescrizione.BackColor = System.Drawing.Color.LightBlue
		Me.LDescrizione.FlatStyle = System.Windows.Forms.FlatStyle.System
		resources.ApplyResources(Me.LDescrizione, "LDescrizione")
		Me.LDescrizione.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LDescrizione.Name = "LDescrizione"
		'
		'LNumero
		'
		Me.LNumero.BackColor = System.Drawing.Color.LightBlue
		Me.LNumero.FlatStyle = System.Windows.Forms.FlatStyle.System
		resources.ApplyResources(Me.LNumero, "LNumero")
		Me.LNumero.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LNumero.Name = "LNumero"
		'
		'Label7
		'
		resources.ApplyResources(Me.Label7, "Label7")
		Me.Label7.BackColor = System.Drawing.Color.LightBlue
		Me.Label7.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label7.Name = "Label7"
		'
		'Intestazione
		'
		Me.Intestazione.BackColor = System.Drawing.Color.DodgerBlue
		resources.ApplyResources(Me.Intestazione, "Intestazione")
		Me.Intestazione.ForeColor = System.Drawing.SystemColors.ControlLightLight
		Me.Intestazione.Name = "Intestazione"
		'
		'txtNumero
		'
		resources.ApplyResources(Me.txtNumero, "txtNumero")
		Me.txtNumero.Name = "txtNumero"
		Me.txtNumero.Properties.MaxLength = CType(resources.GetObject("resource.MaxLength"), Integer)
		'
		'DatiRettifica
		'
		Me.DatiRettifica._BorderTest = False
		resources.ApplyResources(Me.DatiRettifica, "DatiRettifica")
		Me.DatiRettifica.BackColor = System.Drawing.Color.WhiteSmoke
		Me.DatiRettifica.BorderColor = System.Drawing.Color.Empty
		Me.DatiRettifica.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.DatiRettifica.Controls.Add(Me.GroupBox1)
		Me.DatiRettifica.Controls.Add(Me.Intestazione)
		Me.DatiRettifica.Controls.Add(Me.LookUpTipoRettifiche)
		Me.DatiRettifica.Controls.Add(Me.Label5)
		Me.DatiRettifica.Controls.Add(Me.LNote)
		Me.DatiRettifica.Controls.Add(Me.Note)
		Me.DatiRettifica.Controls.Add(Me.txtDescrizione)
		Me.DatiRettifica.Controls.Add(Me.LTipoRettifica)
		Me.DatiRettifica.Controls.Add(Me.LDescrizione)
		Me.DatiRettifica.Controls.Add(Me.LNumero)
		Me.DatiRettifica.Controls.Add(Me.Label7)
		Me.DatiRettifica.Controls.Add(Me.txtNumero)
		Me.DatiRettifica.Controls.Add(Me.GroupBox2)
		Me.DatiRettifica.Name = "DatiRettifica"
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.Label3)
		Me.GroupBox1.Controls.Add(Me.Label4)
		Me.GroupBox1.Controls.Add(Me.EffettoSuPN)
		Me.GroupBox1.Controls.Add(Me.EffettoSuU)
		resources.ApplyResources(Me.GroupBox1, "GroupBox1")
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.TabStop = False
		'
		'Label3
		'
		Me.Label3.BackColor = System.Drawing.Color.WhiteSmoke
		Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
		resources.ApplyResources(Me.Label3, "Label3")
		Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3.Name = "Label3"
		'
		'Label4
		'
		Me.Label4.BackColor = System.Drawing.Color.WhiteSmoke
		Me.Label4.FlatStyle = System.Windows.Forms.FlatStyle.System
		resources.ApplyResources(Me.Label4, "Label4")
		Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label4.Name = "Label4"
		'
		'EffettoSuPN
		'
		resources.ApplyResources(Me.EffettoSuPN, "EffettoSuPN")
		Me.EffettoSuPN.Name = "EffettoSuPN"
		Me.EffettoSuPN.Properties.Format = CType(resources.GetObject("resource.Format"), System.IFormatProvider)
		Me.EffettoSuPN.Properties.FormatString = resources.GetString("resource.FormatString")
		'
		'EffettoSuU
		'
		resources.ApplyResources(Me.EffettoSuU, "EffettoSuU")
		Me.EffettoSuU.Name = "EffettoSuU"
		Me.EffettoSuU.Properties.Format = CType(resources.GetObject("resource.Format1"), System.IFormatProvider)
		Me.EffettoSuU.Properties.FormatString = resources.GetString("resource.FormatString1")
		'
		'LookUpTipoRettifiche
		'
		resources.ApplyResources(Me.LookUpTipoRettifiche, "LookUpTipoRettifiche")
		Me.LookUpTipoRettifiche.Name = "LookUpTipoRettifiche"
		Me.LookUpTipoRettifiche.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
		Me.LookUpTipoRettifiche.Properties.PopupWidth = CType(resources.GetObject("resource.PopupWidth"), Integer)
		Me.LookUpTipoRettifiche.Properties.ShowDropDown = CType(resources.GetObject("resource.ShowDropDown"), DorleMex.XtraEditors.Controls.ShowDropDown)
		'
		'Label5
		'
		Me.Label5.BackColor = System.Drawing.Color.LightBlue
		Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.System
		resources.ApplyResources(Me.Label5, "Label5")
		Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label5.Name = "Label5"
		'
		'LNote
		'
		Me.LNote.BackColor = System.Drawing.Color.LightBlue
		Me.LNote.FlatStyle = System.Windows.Forms.FlatStyle.System
		resources.ApplyResources(Me.LNote, "LNote")
		Me.LNote.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LNote.Name = "LNote"
		'
		'Note
		'
		resources.ApplyResources(Me.Note, "Note")
		Me.Note.Name = "Note"
		Me.Note.Properties.MaxLength = CType(resources.GetObject("resource.MaxLength1"), Integer)
		'
		'txtDescrizione
		'
		resources.ApplyResources(Me.txtDescrizione, "txtDescrizione")
		Me.txtDescrizione.Name = "txtDescrizione"
		'
		'LTipoRettifica
		'
		Me.LTipoRettifica.BackColor = System.Drawing.Color.LightBlue
		Me.LTipoRettifica.FlatStyle = System.Windows.Forms.FlatStyle.System
		resources.ApplyResources(Me.LTipoRettifica, "LTipoRettifica")
		Me.LTipoRettifica.ForeColor = System.Drawing.SystemColors.ControlText
		Me.LTipoRettifica.Name = "LTipoRettifica"
		'
		'GroupBox2
		'
		Me.GroupBox2.Controls.Add(Me.Label2)
		Me.GroupBox2.Controls.Add(Me.Label1)
		Me.GroupBox2.Controls.Add(Me.EffettoSuPNTot)
		Me.GroupBox2.Controls.Add(Me.EffettoSuUTot)
		resources.ApplyResources(Me.GroupBox2, "GroupBox2")
		Me.GroupBox2.Name = "GroupBox2"
		Me.GroupBox2.TabStop = False
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.Color.WhiteSmoke
		Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
		resources.ApplyResources(Me.Label2, "Label2")
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Name = "Label2"
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.Color.WhiteSmoke
		Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
		resources.ApplyResources(Me.Label1, "Label1")
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Name = "Label1"
		'
		'EffettoSuPNTot
		'
		resources.ApplyResources(Me.EffettoSuPNTot, "EffettoSuPNTot")
		Me.EffettoSuPNTot.Name = "EffettoSuPNTot"
		Me.EffettoSuPNTot.Properties.Format = CType(resources.GetObject("resource.Format2"), System.IFormatProvider)
		Me.EffettoSuPNTot.Properties.FormatString = resources.GetString("resource.FormatString2")
		'
		'EffettoSuUTot
		'
		resources.ApplyResources(Me.EffettoSuUTot, "EffettoSuUTot")
		Me.EffettoSuUTot.Name = "EffettoSuUTot"
		Me.EffettoSuUTot.Properties.Format = CType(resources.GetObject("resource.Format3"), System.IFormatProvider)
		Me.EffettoSuUTot.Properties.FormatString = resources.GetString("resource.FormatString3")
		'
		'ToolBar1
		'
		resources.ApplyResources(Me.ToolBar1, "ToolBar1")
		Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.ToolBarButton1, Me.InserisciRiga})
		Me.ToolBar1.ImageList = Me.ImageList2
		Me.ToolBar1.Name = "ToolBar1"
		'
		'ToolBarButton1
		'
		Me.ToolBarButton1.Name = "ToolBarButton1"
		Me.ToolBarButton1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
		'
		'InserisciRiga
		'
		Me.InserisciRiga.DropDownMenu = Me.ContextMenu1
		resources.ApplyResources(Me.InserisciRiga, "InserisciRiga")
		Me.InserisciRiga.Name = "InserisciRiga"
		Me.InserisciRiga.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
		'
		'ContextMenu1
		'
		Me.ContextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1})
		'
		'MenuItem1
		'
		Me.MenuItem1.Index = 0
		resources.ApplyResources(Me.MenuItem1, "MenuItem1")
		'
		'ImageList2
		'
		Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
		Me.ImageList2.TransparentColor = System.Drawing.Color.White
		Me.ImageList2.Images.SetKeyName(0, "")
		'
		'ContextMenu2
		'
		Me.ContextMenu2.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem2})
		'
		'MenuItem2
		'
		Me.MenuItem2.Index = 0
		resources.ApplyResources(Me.MenuItem2, "MenuItem2")
		'
		'Rettifiche
		'
		resources.ApplyResources(Me, "$this")
		Me.Controls.Add(Me.DatiRettifica)
		Me.Controls.Add(Me.ToolBar1)
		Me.Name = "Rettifiche"
		Me.Controls.SetChildIndex(Me.ToolBar1, 0)
		Me.Controls.SetChildIndex(Me.FormStatusBar, 0)
		Me.Controls.SetChildIndex(Me.CmdToolBar, 0)
		Me.Controls.SetChildIndex(Me.ConfToolBar, 0)
		Me.Controls.SetChildIndex(Me.BottonPanel, 0)
		Me.Controls.SetChildIndex(Me.RicercaPanel, 0)
		Me.Controls.SetChildIndex(Me.DatiRettifica, 0)
		Me.RicercaPanel.ResumeLayout(False)
		Me.BottonPanel.ResumeLayout(False)
		CType(Me.txtNumero, System.ComponentModel.ISupportInitialize).EndInit()
		Me.DatiRettifica.ResumeLayout(False)
		Me.GroupBox1.ResumeLayout(False)
		CType(Me.EffettoSuPN, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.EffettoSuU, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.LookUpTipoRettifiche, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.Note, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.txtDescrizione, System.ComponentModel.ISupportInitialize).EndInit()
		Me.GroupBox2.ResumeLayout(False)
		CType(Me.EffettoSuPNTot, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.EffettoSuUTot, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub

End Class
End Namespace
