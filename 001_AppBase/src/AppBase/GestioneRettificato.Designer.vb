Namespace AppBase
Partial Class GestioneRettificato
    Inherits AppWindows.SinglePageForm

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form.
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla all'interno dell'editor del codice.
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtDescrizione As DorleMex.XtraEditors.TextEdit
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtPrimaDivisa As DorleMex.XtraEditors.TextEdit
    Friend WithEvents txtSecondaDivisa As DorleMex.XtraEditors.TextEdit
    Friend WithEvents txtStrBilancio As DorleMex.XtraEditors.TextEdit
    Friend WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents DatiExtra As System.Windows.Forms.ToolBarButton
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents ToolBarButton2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents LookUpTipoBilancio As DorleMex.XtraEditors.LookUpEdit
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents LookUpEdit1 As DorleMex.XtraEditors.LookUpEdit
    Friend WithEvents SpinEdit1 As DorleMex.XtraEditors.SpinEdit
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents LookUpTraduzione As DorleMex.XtraEditors.LookUpEdit
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents Dettaglio As System.Windows.Forms.ToolBarButton
    Public WithEvents Genera As System.Windows.Forms.ToolBarButton
    Public WithEvents Stampe As System.Windows.Forms.ToolBarButton
    Public WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Public WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Public WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Public WithEvents Nota As System.Windows.Forms.ToolBarButton
    Public WithEvents ContextMenu2 As System.Windows.Forms.ContextMenu
    Public WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Public WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Public WithEvents CMBilancio As System.Windows.Forms.ContextMenu
    Public WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Public WithEvents MIEsportaDett As System.Windows.Forms.MenuItem
    Public WithEvents MIEsporta As System.Windows.Forms.MenuItem
    Public WithEvents MISep As System.Windows.Forms.MenuItem
    Public WithEvents Tabelle As System.Windows.Forms.ToolBarButton
    Friend WithEvents Elimina1 As System.Windows.Forms.ToolBarButton
    Protected WithEvents MIExpBillRett As System.Windows.Forms.MenuItem
    Friend WithEvents MIDatiEsterni As System.Windows.Forms.MenuItem
    Protected WithEvents MIExpBillRettTras As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Public WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Public WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Public WithEvents cmAppunti As System.Windows.Forms.ContextMenu
    Public WithEvents miNoteDiBilancio As System.Windows.Forms.MenuItem
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GestioneRettificato))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtDescrizione = New DorleMex.XtraEditors.TextEdit()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtPrimaDivisa = New DorleMex.XtraEditors.TextEdit()
        Me.txtSecondaDivisa = New DorleMex.XtraEditors.TextEdit()
        Me.txtStrBilancio = New DorleMex.XtraEditors.TextEdit()
        Me.ToolBar1 = New System.Windows.Forms.ToolBar()
        Me.Genera = New System.Windows.Forms.ToolBarButton()
        Me.CMBilancio = New System.Windows.Forms.ContextMenu()
        Me.MenuItem5 = New System.Windows.Forms.MenuItem()
        Me.MISep = New System.Windows.Forms.MenuItem()
        Me.MIEsporta = New System.Windows.Forms.MenuItem()
        Me.MIExpBillRett = New System.Windows.Forms.MenuItem()
        Me.MIExpBillRettTras = New System.Windows.Forms.MenuItem()
        Me.MenuItem9 = New System.Windows.Forms.MenuItem()
        Me.MenuItem10 = New System.Windows.Forms.MenuItem()
        Me.MIEsportaDett = New System.Windows.Forms.MenuItem()
        Me.MenuItem8 = New System.Windows.Forms.MenuItem()
        Me.MenuItem7 = New System.Windows.Forms.MenuItem()
        Me.Dettaglio = New System.Windows.Forms.ToolBarButton()
        Me.Elimina1 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton()
        Me.DatiExtra = New System.Windows.Forms.ToolBarButton()
        Me.ContextMenu2 = New System.Windows.Forms.ContextMenu()
        Me.MenuItem4 = New System.Windows.Forms.MenuItem()
        Me.MenuItem6 = New System.Windows.Forms.MenuItem()
        Me.MIDatiEsterni = New System.Windows.Forms.MenuItem()
        Me.Nota = New System.Windows.Forms.ToolBarButton()
        Me.Tabelle = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton2 = New System.Windows.Forms.ToolBarButton()
        Me.Stampe = New System.Windows.Forms.ToolBarButton()
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.MenuItem3 = New System.Windows.Forms.MenuItem()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.Label8 = New System.Windows.Forms.Label()
        Me.LookUpTipoBilancio = New DorleMex.XtraEditors.LookUpEdit()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.LookUpEdit1 = New DorleMex.XtraEditors.LookUpEdit()
        Me.SpinEdit1 = New DorleMex.XtraEditors.SpinEdit()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.LookUpTraduzione = New DorleMex.XtraEditors.LookUpEdit()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.cmAppunti = New System.Windows.Forms.ContextMenu()
        Me.miNoteDiBilancio = New System.Windows.Forms.MenuItem()
        Me.Panel1.SuspendLayout()
        Me.DataEntryPanel.SuspendLayout()
        CType(Me.txtDescrizione, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtPrimaDivisa, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtSecondaDivisa, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtStrBilancio, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LookUpTipoBilancio, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        CType(Me.LookUpEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SpinEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LookUpTraduzione, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FormStatusBar
        '
        resources.ApplyResources(Me.FormStatusBar, "FormStatusBar")
        '
        'ConfToolBar
        '
        resources.ApplyResources(Me.ConfToolBar, "ConfToolBar")
        '
        'Panel1
        '
        resources.ApplyResources(Me.Panel1, "Panel1")
        '
        'CmdToolBar
        '
        resources.ApplyResources(Me.CmdToolBar, "CmdToolBar")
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
        resources.ApplyResources(Me.ListGrid, "ListGrid")
        '
        'DataEntryPanel
        '
        Me.DataEntryPanel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.DataEntryPanel.Controls.Add(Me.Label13)
        Me.DataEntryPanel.Controls.Add(Me.Label14)
        Me.DataEntryPanel.Controls.Add(Me.LookUpTraduzione)
        Me.DataEntryPanel.Controls.Add(Me.GroupBox3)
        Me.DataEntryPanel.Controls.Add(Me.Label8)
        Me.DataEntryPanel.Controls.Add(Me.LookUpTipoBilancio)
        Me.DataEntryPanel.Controls.Add(Me.txtStrBilancio)
        Me.DataEntryPanel.Controls.Add(Me.txtSecondaDivisa)
        Me.DataEntryPanel.Controls.Add(Me.txtPrimaDivisa)
        Me.DataEntryPanel.Controls.Add(Me.txtDescrizione)
        Me.DataEntryPanel.Controls.Add(Me.Label1)
        Me.DataEntryPanel.Controls.Add(Me.Label9)
        Me.DataEntryPanel.Controls.Add(Me.Label15)
        Me.DataEntryPanel.Controls.Add(Me.Label10)
        Me.DataEntryPanel.Controls.Add(Me.Label6)
        Me.DataEntryPanel.Controls.Add(Me.Label7)
        Me.DataEntryPanel.Controls.Add(Me.Label2)
        Me.DataEntryPanel.Controls.Add(Me.Label3)
        Me.DataEntryPanel.Controls.Add(Me.Label4)
        Me.DataEntryPanel.Controls.Add(Me.Label5)
        resources.ApplyResources(Me.DataEntryPanel, "DataEntryPanel")
        '
        'Splitter1
        '
        resources.ApplyResources(Me.Splitter1, "Splitter1")
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.LightBlue
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.LightBlue
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.Color.LightBlue
        resources.ApplyResources(Me.Label15, "Label15")
        Me.Label15.Name = "Label15"
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.LightBlue
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.DodgerBlue
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label6.Name = "Label6"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.BackColor = System.Drawing.Color.LightBlue
        Me.Label7.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Name = "Label7"
        '
        'txtDescrizione
        '
        resources.ApplyResources(Me.txtDescrizione, "txtDescrizione")
        Me.txtDescrizione.Name = "txtDescrizione"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.LightBlue
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.LightBlue
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.LightBlue
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.LightBlue
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'txtPrimaDivisa
        '
        resources.ApplyResources(Me.txtPrimaDivisa, "txtPrimaDivisa")
        Me.txtPrimaDivisa.Name = "txtPrimaDivisa"
        Me.txtPrimaDivisa.Properties.ReadOnly = CType(resources.GetObject("resource.ReadOnly1"), Boolean)
        '
        'txtSecondaDivisa
        '
        resources.ApplyResources(Me.txtSecondaDivisa, "txtSecondaDivisa")
        Me.txtSecondaDivisa.Name = "txtSecondaDivisa"
        Me.txtSecondaDivisa.Properties.ReadOnly = CType(resources.GetObject("resource.ReadOnly"), Boolean)
        '
        'txtStrBilancio
        '
        resources.ApplyResources(Me.txtStrBilancio, "txtStrBilancio")
        Me.txtStrBilancio.Name = "txtStrBilancio"
        '
        'ToolBar1
        '
        resources.ApplyResources(Me.ToolBar1, "ToolBar1")
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.Genera, Me.Dettaglio, Me.Elimina1, Me.ToolBarButton1, Me.DatiExtra, Me.Nota, Me.Tabelle, Me.ToolBarButton2, Me.Stampe})
        Me.ToolBar1.ImageList = Me.ImageList2
        Me.ToolBar1.Name = "ToolBar1"
        '
        'Genera
        '
        Me.Genera.DropDownMenu = Me.CMBilancio
        resources.ApplyResources(Me.Genera, "Genera")
        Me.Genera.Name = "Genera"
        Me.Genera.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        '
        'CMBilancio
        '
        Me.CMBilancio.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem5, Me.MISep, Me.MIEsporta, Me.MIExpBillRett, Me.MIExpBillRettTras, Me.MenuItem9, Me.MenuItem10, Me.MIEsportaDett, Me.MenuItem8, Me.MenuItem7})
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 0
        resources.ApplyResources(Me.MenuItem5, "MenuItem5")
        '
        'MISep
        '
        Me.MISep.Index = 1
        resources.ApplyResources(Me.MISep, "MISep")
        '
        'MIEsporta
        '
        Me.MIEsporta.Index = 2
        resources.ApplyResources(Me.MIEsporta, "MIEsporta")
        '
        'MIExpBillRett
        '
        Me.MIExpBillRett.Index = 3
        resources.ApplyResources(Me.MIExpBillRett, "MIExpBillRett")
        '
        'MIExpBillRettTras
        '
        Me.MIExpBillRettTras.Index = 4
        resources.ApplyResources(Me.MIExpBillRettTras, "MIExpBillRettTras")
        '
        'MenuItem9
        '
        Me.MenuItem9.Index = 5
        resources.ApplyResources(Me.MenuItem9, "MenuItem9")
        '
        'MenuItem10
        '
        Me.MenuItem10.Index = 6
        resources.ApplyResources(Me.MenuItem10, "MenuItem10")
        '
        'MIEsportaDett
        '
        Me.MIEsportaDett.Index = 7
        resources.ApplyResources(Me.MIEsportaDett, "MIEsportaDett")
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 8
        resources.ApplyResources(Me.MenuItem8, "MenuItem8")
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 9
        resources.ApplyResources(Me.MenuItem7, "MenuItem7")
        '
        'Dettaglio
        '
        resources.ApplyResources(Me.Dettaglio, "Dettaglio")
        Me.Dettaglio.Name = "Dettaglio"
        '
        'Elimina1
        '
        resources.ApplyResources(Me.Elimina1, "Elimina1")
        Me.Elimina1.Name = "Elimina1"
        '
        'ToolBarButton1
        '
        Me.ToolBarButton1.Name = "ToolBarButton1"
        Me.ToolBarButton1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'DatiExtra
        '
        Me.DatiExtra.DropDownMenu = Me.ContextMenu2
        resources.ApplyResources(Me.DatiExtra, "DatiExtra")
        Me.DatiExtra.Name = "DatiExtra"
        Me.DatiExtra.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        '
        'ContextMenu2
        '
        Me.ContextMenu2.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem4, Me.MenuItem6, Me.MIDatiEsterni})
        '
        'MenuItem4
        '
        Me.MenuItem4.Checked = True
        Me.MenuItem4.DefaultItem = True
        Me.MenuItem4.Index = 0
        resources.ApplyResources(Me.MenuItem4, "MenuItem4")
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 1
        resources.ApplyResources(Me.MenuItem6, "MenuItem6")
        '
        'MIDatiEsterni
        '
        Me.MIDatiEsterni.Index = 2
        resources.ApplyResources(Me.MIDatiEsterni, "MIDatiEsterni")
        '
        'Nota
        '
        resources.ApplyResources(Me.Nota, "Nota")
        Me.Nota.Name = "Nota"
        '
        'Tabelle
        '
        resources.ApplyResources(Me.Tabelle, "Tabelle")
        Me.Tabelle.Name = "Tabelle"
        '
        'ToolBarButton2
        '
        Me.ToolBarButton2.Name = "ToolBarButton2"
        Me.ToolBarButton2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'Stampe
        '
        Me.Stampe.DropDownMenu = Me.ContextMenu1
        resources.ApplyResources(Me.Stampe, "Stampe")
        Me.Stampe.Name = "Stampe"
        Me.Stampe.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        '
        'ContextMenu1
        '
        Me.ContextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem2, Me.MenuItem1})
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 0
        Me.MenuItem2.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem3})
        resources.ApplyResources(Me.MenuItem2, "MenuItem2")
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 0
        resources.ApplyResources(Me.MenuItem3, "MenuItem3")
        '
        'MenuItem1
        '
        Me.MenuItem1.DefaultItem = True
        Me.MenuItem1.Index = 1
        resources.ApplyResources(Me.MenuItem1, "MenuItem1")
        '
        'ImageList2
        '
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.White
        Me.ImageList2.Images.SetKeyName(0, "")
        Me.ImageList2.Images.SetKeyName(1, "")
        Me.ImageList2.Images.SetKeyName(2, "")
        Me.ImageList2.Images.SetKeyName(3, "")
        Me.ImageList2.Images.SetKeyName(4, "")
        Me.ImageList2.Images.SetKeyName(5, "")
        Me.ImageList2.Images.SetKeyName(6, "")
        Me.ImageList2.Images.SetKeyName(7, "")
        Me.ImageList2.Images.SetKeyName(8, "")
        Me.ImageList2.Images.SetKeyName(9, "")
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.LightBlue
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'LookUpTipoBilancio
        '
        resources.ApplyResources(Me.LookUpTipoBilancio, "LookUpTipoBilancio")
        Me.LookUpTipoBilancio.Name = "LookUpTipoBilancio"
        Me.LookUpTipoBilancio.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.LookUpTipoBilancio.Properties.DisabledBackColor = System.Drawing.SystemColors.Window
        Me.LookUpTipoBilancio.Properties.DisabledForeColor = System.Drawing.SystemColors.ControlText
        Me.LookUpTipoBilancio.Properties.PopupWidth = CType(resources.GetObject("resource.PopupWidth2"), Integer)
        Me.LookUpTipoBilancio.Properties.ShowDropDown = CType(resources.GetObject("resource.ShowDropDown2"), DorleMex.XtraEditors.Controls.ShowDropDown)
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label11)
        Me.GroupBox3.Controls.Add(Me.Label12)
        Me.GroupBox3.Controls.Add(Me.LookUpEdit1)
        Me.GroupBox3.Controls.Add(Me.SpinEdit1)
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.Name = "Label12"
        '
        'LookUpEdit1
        '
        resources.ApplyResources(Me.LookUpEdit1, "LookUpEdit1")
        Me.LookUpEdit1.Name = "LookUpEdit1"
        Me.LookUpEdit1.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.LookUpEdit1.Properties.PopupWidth = CType(resources.GetObject("resource.PopupWidth1"), Integer)
        Me.LookUpEdit1.Properties.ShowDropDown = CType(resources.GetObject("resource.ShowDropDown1"), DorleMex.XtraEditors.Controls.ShowDropDown)
        '
        'SpinEdit1
        '
        resources.ApplyResources(Me.SpinEdit1, "SpinEdit1")
        Me.SpinEdit1.Name = "SpinEdit1"
        Me.SpinEdit1.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton())
        Me.SpinEdit1.Properties.MaxValue = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.LightBlue
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.Name = "Label13"
        '
        'LookUpTraduzione
        '
        resources.ApplyResources(Me.LookUpTraduzione, "LookUpTraduzione")
        Me.LookUpTraduzione.Name = "LookUpTraduzione"
        Me.LookUpTraduzione.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.LookUpTraduzione.Properties.PopupWidth = CType(resources.GetObject("resource.PopupWidth"), Integer)
        Me.LookUpTraduzione.Properties.ShowDropDown = CType(resources.GetObject("resource.ShowDropDown"), DorleMex.XtraEditors.Controls.ShowDropDown)
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.LightBlue
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.Name = "Label14"
        '
        'cmAppunti
        '
        Me.cmAppunti.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.miNoteDiBilancio})
        '
        'miNoteDiBilancio
        '
        Me.miNoteDiBilancio.Index = 0
        resources.ApplyResources(Me.miNoteDiBilancio, "miNoteDiBilancio")
        '
        'GestioneRettificato
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.ToolBar1)
        Me.Name = "GestioneRettificato"
        Me.Controls.SetChildIndex(Me.Panel1, 0)
        Me.Controls.SetChildIndex(Me.FormStatusBar, 0)
        Me.Controls.SetChildIndex(Me.ToolBar1, 0)
        Me.Controls.SetChildIndex(Me.ConfToolBar, 0)
        Me.Controls.SetChildIndex(Me.CmdToolBar, 0)
        Me.Panel1.ResumeLayout(False)
        Me.DataEntryPanel.ResumeLayout(False)
        CType(Me.txtDescrizione, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtPrimaDivisa, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtSecondaDivisa, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtStrBilancio, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LookUpTipoBilancio, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        CType(Me.LookUpEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SpinEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LookUpTraduzione, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
