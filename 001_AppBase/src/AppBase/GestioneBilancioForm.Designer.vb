Namespace AppBase
Partial Public Class GestioneBilancioForm
    Inherits AppWindows.SinglePageForm

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla con l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GestioneBilancioForm))
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.LookUpArrotondaPD = New DorleMex.XtraEditors.LookUpEdit()
        Me.LookUpSecondaDivisa = New DorleMex.XtraEditors.LookUpEdit()
        Me.LookUpPrimaDivisa = New DorleMex.XtraEditors.LookUpEdit()
        Me.LookUpStrBilancio = New DorleMex.XtraEditors.LookUpEdit()
        Me.SpinDecSottocontoPD = New DorleMex.XtraEditors.SpinEdit()
        Me.SpinDecContoPD = New DorleMex.XtraEditors.SpinEdit()
        Me.chkSommaIntercompany = New DorleMex.XtraEditors.CheckEdit()
        Me.ToolBar1 = New System.Windows.Forms.ToolBar()
        Me.Nuovo = New System.Windows.Forms.ToolBarButton()
        Me.CMBilancio = New System.Windows.Forms.ContextMenu()
        Me.MIFalgBil = New System.Windows.Forms.MenuItem()
        Me.MIFalgBilAgg = New System.Windows.Forms.MenuItem()
        Me.MIFlagBilRicl = New System.Windows.Forms.MenuItem()
        Me.MIImportaBil = New System.Windows.Forms.MenuItem()
        Me.MISep1 = New System.Windows.Forms.MenuItem()
        Me.MICopiaBilancio = New System.Windows.Forms.MenuItem()
        Me.MIEsporta = New System.Windows.Forms.MenuItem()
        Me.MIBilancioXBRL = New System.Windows.Forms.MenuItem()
        Me.MISep2 = New System.Windows.Forms.MenuItem()
        Me.MIModifica = New System.Windows.Forms.MenuItem()
        Me.MIAggiornaStruttura = New System.Windows.Forms.MenuItem()
        Me.MenuItem5 = New System.Windows.Forms.MenuItem()
        Me.MIElimina = New System.Windows.Forms.MenuItem()
        Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton()
        Me.DatiBilancio = New System.Windows.Forms.ToolBarButton()
        Me.Trascodifica = New System.Windows.Forms.ToolBarButton()
        Me.CMTrascodifica = New System.Windows.Forms.ContextMenu()
        Me.MICopiaTrascodifica = New System.Windows.Forms.MenuItem()
        Me.MICancellaTrascodifica = New System.Windows.Forms.MenuItem()
        Me.Aggregato = New System.Windows.Forms.ToolBarButton()
        Me.Riclassifica = New System.Windows.Forms.ToolBarButton()
        Me.Genera = New System.Windows.Forms.ToolBarButton()
        Me.CMGenera = New System.Windows.Forms.ContextMenu()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.ToolBarButton2 = New System.Windows.Forms.ToolBarButton()
        Me.Dettaglio = New System.Windows.Forms.ToolBarButton()
        Me.Rettifiche = New System.Windows.Forms.ToolBarButton()
        Me.CMRettifiche = New System.Windows.Forms.ContextMenu()
        Me.MICOrdine = New System.Windows.Forms.MenuItem()
        Me.MISep3 = New System.Windows.Forms.MenuItem()
        Me.MIRettificheI = New System.Windows.Forms.MenuItem()
        Me.MIRettificheICO = New System.Windows.Forms.MenuItem()
        Me.ToolBarButton3 = New System.Windows.Forms.ToolBarButton()
        Me.Stampe = New System.Windows.Forms.ToolBarButton()
        Me.CMStampe = New System.Windows.Forms.ContextMenu()
        Me.MITrascodifica = New System.Windows.Forms.MenuItem()
        Me.MITDB = New System.Windows.Forms.MenuItem()
        Me.MIBT = New System.Windows.Forms.MenuItem()
        Me.MIDBCE = New System.Windows.Forms.MenuItem()
        Me.MIRiclassifica = New System.Windows.Forms.MenuItem()
        Me.MIBilancio = New System.Windows.Forms.MenuItem()
        Me.MIRettifiche = New System.Windows.Forms.MenuItem()
        Me.MIR = New System.Windows.Forms.MenuItem()
        Me.MIRC = New System.Windows.Forms.MenuItem()
        Me.MIRI = New System.Windows.Forms.MenuItem()
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.ButtonEditDesc = New DorleMex.XtraEditors.ButtonEdit()
        Me.chkIntercompany = New DorleMex.XtraEditors.CheckEdit()
        Me.LookUpArrotondaSD = New DorleMex.XtraEditors.LookUpEdit()
        Me.SpinDecSottocontoSD = New DorleMex.XtraEditors.SpinEdit()
        Me.SpinDecContoSD = New DorleMex.XtraEditors.SpinEdit()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.LookUpTipoBilancio = New DorleMex.XtraEditors.LookUpEdit()
        Me.chkPredefinito = New DorleMex.XtraEditors.CheckEdit()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.LookUpTraduzione = New DorleMex.XtraEditors.LookUpEdit()
        Me.LookUpEdit1 = New DorleMex.XtraEditors.LookUpEdit()
        Me.SpinEdit1 = New DorleMex.XtraEditors.SpinEdit()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.chkBloccaBilancio = New DorleMex.XtraEditors.CheckEdit()
        Me.LookUpEditHolding = New DorleMex.XtraEditors.LookUpEdit()
        Me.cmRiclassifica = New System.Windows.Forms.ContextMenu()
        Me.miAggiornaRiclassifica = New System.Windows.Forms.MenuItem()
        Me.LookUpStrRiclassifica = New DorleMex.XtraEditors.LookUpEdit()
        Me.lblRiclassifica = New System.Windows.Forms.Label()
        Me.cmAppunti = New System.Windows.Forms.ContextMenu()
        Me.miNoteDiBilancio = New System.Windows.Forms.MenuItem()
        Me.Panel1.SuspendLayout()
        Me.DataEntryPanel.SuspendLayout()
        CType(Me.LookUpArrotondaPD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LookUpSecondaDivisa, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LookUpPrimaDivisa, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LookUpStrBilancio, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SpinDecSottocontoPD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SpinDecContoPD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkSommaIntercompany, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ButtonEditDesc, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkIntercompany, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LookUpArrotondaSD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SpinDecSottocontoSD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SpinDecContoSD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LookUpTipoBilancio, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkPredefinito, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.LookUpTraduzione, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LookUpEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SpinEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        CType(Me.chkBloccaBilancio, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LookUpEditHolding, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LookUpStrRiclassifica, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.DataEntryPanel.Controls.Add(Me.lblRiclassifica)
        Me.DataEntryPanel.Controls.Add(Me.LookUpStrRiclassifica)
        Me.DataEntryPanel.Controls.Add(Me.LookUpEditHolding)
        Me.DataEntryPanel.Controls.Add(Me.chkBloccaBilancio)
        Me.DataEntryPanel.Controls.Add(Me.GroupBox3)
        Me.DataEntryPanel.Controls.Add(Me.LookUpTraduzione)
        Me.DataEntryPanel.Controls.Add(Me.Label2)
        Me.DataEntryPanel.Controls.Add(Me.GroupBox2)
        Me.DataEntryPanel.Controls.Add(Me.GroupBox1)
        Me.DataEntryPanel.Controls.Add(Me.Label1)
        Me.DataEntryPanel.Controls.Add(Me.chkPredefinito)
        Me.DataEntryPanel.Controls.Add(Me.LookUpTipoBilancio)
        Me.DataEntryPanel.Controls.Add(Me.Label8)
        Me.DataEntryPanel.Controls.Add(Me.Label14)
        Me.DataEntryPanel.Controls.Add(Me.Label16)
        Me.DataEntryPanel.Controls.Add(Me.Label17)
        Me.DataEntryPanel.Controls.Add(Me.Label18)
        Me.DataEntryPanel.Controls.Add(Me.Label20)
        Me.DataEntryPanel.Controls.Add(Me.Label21)
        Me.DataEntryPanel.Controls.Add(Me.chkIntercompany)
        Me.DataEntryPanel.Controls.Add(Me.ButtonEditDesc)
        Me.DataEntryPanel.Controls.Add(Me.chkSommaIntercompany)
        Me.DataEntryPanel.Controls.Add(Me.LookUpStrBilancio)
        Me.DataEntryPanel.Controls.Add(Me.Label6)
        Me.DataEntryPanel.Controls.Add(Me.Label7)
        resources.ApplyResources(Me.DataEntryPanel, "DataEntryPanel")
        '
        'Splitter1
        '
        resources.ApplyResources(Me.Splitter1, "Splitter1")
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.BackColor = System.Drawing.Color.LightBlue
        Me.Label7.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Name = "Label7"
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.DodgerBlue
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label6.Name = "Label6"
        '
        'LookUpArrotondaPD
        '
        resources.ApplyResources(Me.LookUpArrotondaPD, "LookUpArrotondaPD")
        Me.LookUpArrotondaPD.Name = "LookUpArrotondaPD"
        Me.LookUpArrotondaPD.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.LookUpArrotondaPD.Properties.PopupWidth = CType(resources.GetObject("resource.PopupWidth4"), Integer)
        Me.LookUpArrotondaPD.Properties.ShowDropDown = CType(resources.GetObject("resource.ShowDropDown4"), DorleMex.XtraEditors.Controls.ShowDropDown)
        '
        'LookUpSecondaDivisa
        '
        resources.ApplyResources(Me.LookUpSecondaDivisa, "LookUpSecondaDivisa")
        Me.LookUpSecondaDivisa.Name = "LookUpSecondaDivisa"
        Me.LookUpSecondaDivisa.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.LookUpSecondaDivisa.Properties.PopupWidth = CType(resources.GetObject("resource.PopupWidth7"), Integer)
        Me.LookUpSecondaDivisa.Properties.ShowDropDown = CType(resources.GetObject("resource.ShowDropDown7"), DorleMex.XtraEditors.Controls.ShowDropDown)
        '
        'LookUpPrimaDivisa
        '
        resources.ApplyResources(Me.LookUpPrimaDivisa, "LookUpPrimaDivisa")
        Me.LookUpPrimaDivisa.Name = "LookUpPrimaDivisa"
        Me.LookUpPrimaDivisa.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.LookUpPrimaDivisa.Properties.PopupWidth = CType(resources.GetObject("resource.PopupWidth5"), Integer)
        Me.LookUpPrimaDivisa.Properties.ShowDropDown = CType(resources.GetObject("resource.ShowDropDown5"), DorleMex.XtraEditors.Controls.ShowDropDown)
        '
        'LookUpStrBilancio
        '
        resources.ApplyResources(Me.LookUpStrBilancio, "LookUpStrBilancio")
        Me.LookUpStrBilancio.Name = "LookUpStrBilancio"
        Me.LookUpStrBilancio.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.LookUpStrBilancio.Properties.PopupWidth = CType(resources.GetObject("resource.PopupWidth9"), Integer)
        Me.LookUpStrBilancio.Properties.ShowDropDown = CType(resources.GetObject("resource.ShowDropDown9"), DorleMex.XtraEditors.Controls.ShowDropDown)
        '
        'SpinDecSottocontoPD
        '
        resources.ApplyResources(Me.SpinDecSottocontoPD, "SpinDecSottocontoPD")
        Me.SpinDecSottocontoPD.Name = "SpinDecSottocontoPD"
        Me.SpinDecSottocontoPD.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton())
        Me.SpinDecSottocontoPD.Properties.MaxValue = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'SpinDecContoPD
        '
        resources.ApplyResources(Me.SpinDecContoPD, "SpinDecContoPD")
        Me.SpinDecContoPD.Name = "SpinDecContoPD"
        Me.SpinDecContoPD.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton())
        Me.SpinDecContoPD.Properties.MaxValue = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'chkSommaIntercompany
        '
        resources.ApplyResources(Me.chkSommaIntercompany, "chkSommaIntercompany")
        Me.chkSommaIntercompany.Name = "chkSommaIntercompany"
        Me.chkSommaIntercompany.Properties.BorderSides = CType(resources.GetObject("resource.BorderSides3"), DorleMex.XtraEditors.Controls.BorderSide)
        Me.chkSommaIntercompany.Properties.BorderStyle = CType(resources.GetObject("resource.BorderStyle3"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.chkSommaIntercompany.Properties.Caption = " Intercompany sommate su conto"
        Me.chkSommaIntercompany.Properties.CheckStyle = CType(resources.GetObject("resource.CheckStyle3"), DorleMex.XtraEditors.Controls.CheckStyles)
        Me.chkSommaIntercompany.Properties.FullFocusRect = CType(resources.GetObject("resource.FullFocusRect3"), Boolean)
        Me.chkSommaIntercompany.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", DorleMex.Utils.StyleOptions.StyleEnabled, True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.Color.WhiteSmoke, System.Drawing.SystemColors.WindowText)
        Me.chkSommaIntercompany.Properties.ValueChecked = resources.GetString("resource.ValueChecked3")
        Me.chkSommaIntercompany.Properties.ValueUnchecked = resources.GetString("resource.ValueUnchecked3")
        '
        'ToolBar1
        '
        resources.ApplyResources(Me.ToolBar1, "ToolBar1")
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.Nuovo, Me.ToolBarButton1, Me.DatiBilancio, Me.Trascodifica, Me.Aggregato, Me.Riclassifica, Me.Genera, Me.ToolBarButton2, Me.Dettaglio, Me.Rettifiche, Me.ToolBarButton3, Me.Stampe})
        Me.ToolBar1.ImageList = Me.ImageList2
        Me.ToolBar1.Name = "ToolBar1"
        '
        'Nuovo
        '
        Me.Nuovo.DropDownMenu = Me.CMBilancio
        resources.ApplyResources(Me.Nuovo, "Nuovo")
        Me.Nuovo.Name = "Nuovo"
        Me.Nuovo.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        '
        'CMBilancio
        '
        Me.CMBilancio.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MIFalgBil, Me.MIFalgBilAgg, Me.MIFlagBilRicl, Me.MIImportaBil, Me.MISep1, Me.MICopiaBilancio, Me.MIEsporta, Me.MIBilancioXBRL, Me.MISep2, Me.MIModifica, Me.MIAggiornaStruttura, Me.MenuItem5, Me.MIElimina})
        '
        'MIFalgBil
        '
        Me.MIFalgBil.Index = 0
        Me.MIFalgBil.RadioCheck = True
        resources.ApplyResources(Me.MIFalgBil, "MIFalgBil")
        '
        'MIFalgBilAgg
        '
        Me.MIFalgBilAgg.Index = 1
        Me.MIFalgBilAgg.RadioCheck = True
        resources.ApplyResources(Me.MIFalgBilAgg, "MIFalgBilAgg")
        '
        'MIFlagBilRicl
        '
        Me.MIFlagBilRicl.Index = 2
        Me.MIFlagBilRicl.RadioCheck = True
        resources.ApplyResources(Me.MIFlagBilRicl, "MIFlagBilRicl")
        '
        'MIImportaBil
        '
        Me.MIImportaBil.Index = 3
        Me.MIImportaBil.RadioCheck = True
        resources.ApplyResources(Me.MIImportaBil, "MIImportaBil")
        '
        'MISep1
        '
        Me.MISep1.Index = 4
        resources.ApplyResources(Me.MISep1, "MISep1")
        '
        'MICopiaBilancio
        '
        Me.MICopiaBilancio.Index = 5
        resources.ApplyResources(Me.MICopiaBilancio, "MICopiaBilancio")
        '
        'MIEsporta
        '
        Me.MIEsporta.Index = 6
        resources.ApplyResources(Me.MIEsporta, "MIEsporta")
        '
        'MIBilancioXBRL
        '
        Me.MIBilancioXBRL.Index = 7
        resources.ApplyResources(Me.MIBilancioXBRL, "MIBilancioXBRL")
        '
        'MISep2
        '
        Me.MISep2.Index = 8
        resources.ApplyResources(Me.MISep2, "MISep2")
        '
        'MIModifica
        '
        Me.MIModifica.Index = 9
        resources.ApplyResources(Me.MIModifica, "MIModifica")
        '
        'MIAggiornaStruttura
        '
        Me.MIAggiornaStruttura.Index = 10
        resources.ApplyResources(Me.MIAggiornaStruttura, "MIAggiornaStruttura")
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 11
        resources.ApplyResources(Me.MenuItem5, "MenuItem5")
        '
        'MIElimina
        '
        Me.MIElimina.Index = 12
        resources.ApplyResources(Me.MIElimina, "MIElimina")
        '
        'ToolBarButton1
        '
        Me.ToolBarButton1.Name = "ToolBarButton1"
        Me.ToolBarButton1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'DatiBilancio
        '
        resources.ApplyResources(Me.DatiBilancio, "DatiBilancio")
        Me.DatiBilancio.Name = "DatiBilancio"
        '
        'Trascodifica
        '
        Me.Trascodifica.DropDownMenu = Me.CMTrascodifica
        resources.ApplyResources(Me.Trascodifica, "Trascodifica")
        Me.Trascodifica.Name = "Trascodifica"
        Me.Trascodifica.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        '
        'CMTrascodifica
        '
        Me.CMTrascodifica.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MICopiaTrascodifica, Me.MICancellaTrascodifica})
        '
        'MICopiaTrascodifica
        '
        Me.MICopiaTrascodifica.Index = 0
        resources.ApplyResources(Me.MICopiaTrascodifica, "MICopiaTrascodifica")
        '
        'MICancellaTrascodifica
        '
        Me.MICancellaTrascodifica.Index = 1
        resources.ApplyResources(Me.MICancellaTrascodifica, "MICancellaTrascodifica")
        '
        'Aggregato
        '
        resources.ApplyResources(Me.Aggregato, "Aggregato")
        Me.Aggregato.Name = "Aggregato"
        '
        'Riclassifica
        '
        resources.ApplyResources(Me.Riclassifica, "Riclassifica")
        Me.Riclassifica.Name = "Riclassifica"
        '
        'Genera
        '
        Me.Genera.DropDownMenu = Me.CMGenera
        resources.ApplyResources(Me.Genera, "Genera")
        Me.Genera.Name = "Genera"
        Me.Genera.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        '
        'CMGenera
        '
        Me.CMGenera.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem2})
        '
        'MenuItem2
        '
        Me.MenuItem2.Checked = True
        Me.MenuItem2.Index = 0
        resources.ApplyResources(Me.MenuItem2, "MenuItem2")
        '
        'ToolBarButton2
        '
        Me.ToolBarButton2.Name = "ToolBarButton2"
        Me.ToolBarButton2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'Dettaglio
        '
        resources.ApplyResources(Me.Dettaglio, "Dettaglio")
        Me.Dettaglio.Name = "Dettaglio"
        '
        'Rettifiche
        '
        Me.Rettifiche.DropDownMenu = Me.CMRettifiche
        resources.ApplyResources(Me.Rettifiche, "Rettifiche")
        Me.Rettifiche.Name = "Rettifiche"
        Me.Rettifiche.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        '
        'CMRettifiche
        '
        Me.CMRettifiche.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MICOrdine, Me.MISep3, Me.MIRettificheI, Me.MIRettificheICO})
        '
        'MICOrdine
        '
        Me.MICOrdine.Index = 0
        resources.ApplyResources(Me.MICOrdine, "MICOrdine")
        '
        'MISep3
        '
        resources.ApplyResources(Me.MISep3, "MISep3")
        Me.MISep3.Index = 1
        '
        'MIRettificheI
        '
        Me.MIRettificheI.Index = 2
        resources.ApplyResources(Me.MIRettificheI, "MIRettificheI")
        '
        'MIRettificheICO
        '
        Me.MIRettificheICO.Index = 3
        resources.ApplyResources(Me.MIRettificheICO, "MIRettificheICO")
        '
        'ToolBarButton3
        '
        Me.ToolBarButton3.Name = "ToolBarButton3"
        Me.ToolBarButton3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'Stampe
        '
        Me.Stampe.DropDownMenu = Me.CMStampe
        resources.ApplyResources(Me.Stampe, "Stampe")
        Me.Stampe.Name = "Stampe"
        Me.Stampe.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        '
        'CMStampe
        '
        Me.CMStampe.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MITrascodifica, Me.MIRiclassifica, Me.MIBilancio, Me.MIRettifiche})
        '
        'MITrascodifica
        '
        Me.MITrascodifica.Index = 0
        Me.MITrascodifica.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MITDB, Me.MIBT, Me.MIDBCE})
        resources.ApplyResources(Me.MITrascodifica, "MITrascodifica")
        '
        'MITDB
        '
        Me.MITDB.Index = 0
        resources.ApplyResources(Me.MITDB, "MITDB")
        '
        'MIBT
        '
        Me.MIBT.Index = 1
        resources.ApplyResources(Me.MIBT, "MIBT")
        '
        'MIDBCE
        '
        Me.MIDBCE.Index = 2
        resources.ApplyResources(Me.MIDBCE, "MIDBCE")
        '
        'MIRiclassifica
        '
        Me.MIRiclassifica.Index = 1
        resources.ApplyResources(Me.MIRiclassifica, "MIRiclassifica")
        '
        'MIBilancio
        '
        Me.MIBilancio.DefaultItem = True
        Me.MIBilancio.Index = 2
        resources.ApplyResources(Me.MIBilancio, "MIBilancio")
        '
        'MIRettifiche
        '
        Me.MIRettifiche.Index = 3
        Me.MIRettifiche.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MIR, Me.MIRC, Me.MIRI})
        resources.ApplyResources(Me.MIRettifiche, "MIRettifiche")
        '
        'MIR
        '
        Me.MIR.Index = 0
        resources.ApplyResources(Me.MIR, "MIR")
        '
        'MIRC
        '
        Me.MIRC.Index = 1
        resources.ApplyResources(Me.MIRC, "MIRC")
        '
        'MIRI
        '
        Me.MIRI.Index = 2
        resources.ApplyResources(Me.MIRI, "MIRI")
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
        '
        'ButtonEditDesc
        '
        resources.ApplyResources(Me.ButtonEditDesc, "ButtonEditDesc")
        Me.ButtonEditDesc.Name = "ButtonEditDesc"
        Me.ButtonEditDesc.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton())
        '
        'chkIntercompany
        '
        resources.ApplyResources(Me.chkIntercompany, "chkIntercompany")
        Me.chkIntercompany.Name = "chkIntercompany"
        Me.chkIntercompany.Properties.BorderSides = CType(resources.GetObject("resource.BorderSides2"), DorleMex.XtraEditors.Controls.BorderSide)
        Me.chkIntercompany.Properties.BorderStyle = CType(resources.GetObject("resource.BorderStyle2"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.chkIntercompany.Properties.Caption = " Intercompany"
        Me.chkIntercompany.Properties.CheckStyle = CType(resources.GetObject("resource.CheckStyle2"), DorleMex.XtraEditors.Controls.CheckStyles)
        Me.chkIntercompany.Properties.FullFocusRect = CType(resources.GetObject("resource.FullFocusRect2"), Boolean)
        Me.chkIntercompany.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", DorleMex.Utils.StyleOptions.StyleEnabled, True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.Color.WhiteSmoke, System.Drawing.SystemColors.WindowText)
        Me.chkIntercompany.Properties.ValueChecked = resources.GetString("resource.ValueChecked2")
        Me.chkIntercompany.Properties.ValueUnchecked = resources.GetString("resource.ValueUnchecked2")
        '
        'LookUpArrotondaSD
        '
        resources.ApplyResources(Me.LookUpArrotondaSD, "LookUpArrotondaSD")
        Me.LookUpArrotondaSD.Name = "LookUpArrotondaSD"
        Me.LookUpArrotondaSD.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.LookUpArrotondaSD.Properties.PopupWidth = CType(resources.GetObject("resource.PopupWidth6"), Integer)
        Me.LookUpArrotondaSD.Properties.ShowDropDown = CType(resources.GetObject("resource.ShowDropDown6"), DorleMex.XtraEditors.Controls.ShowDropDown)
        '
        'SpinDecSottocontoSD
        '
        resources.ApplyResources(Me.SpinDecSottocontoSD, "SpinDecSottocontoSD")
        Me.SpinDecSottocontoSD.Name = "SpinDecSottocontoSD"
        Me.SpinDecSottocontoSD.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton())
        Me.SpinDecSottocontoSD.Properties.MaxValue = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'SpinDecContoSD
        '
        resources.ApplyResources(Me.SpinDecContoSD, "SpinDecContoSD")
        Me.SpinDecContoSD.Name = "SpinDecContoSD"
        Me.SpinDecContoSD.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton())
        Me.SpinDecContoSD.Properties.MaxValue = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.LightBlue
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.LightBlue
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.Name = "Label14"
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.Color.LightBlue
        resources.ApplyResources(Me.Label16, "Label16")
        Me.Label16.Name = "Label16"
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.Color.LightBlue
        resources.ApplyResources(Me.Label17, "Label17")
        Me.Label17.Name = "Label17"
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.Color.LightBlue
        resources.ApplyResources(Me.Label18, "Label18")
        Me.Label18.Name = "Label18"
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.Color.LightBlue
        Me.Label20.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label20, "Label20")
        Me.Label20.Name = "Label20"
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.LightBlue
        Me.Label21.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label21, "Label21")
        Me.Label21.Name = "Label21"
        '
        'LookUpTipoBilancio
        '
        resources.ApplyResources(Me.LookUpTipoBilancio, "LookUpTipoBilancio")
        Me.LookUpTipoBilancio.Name = "LookUpTipoBilancio"
        Me.LookUpTipoBilancio.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.LookUpTipoBilancio.Properties.DisabledBackColor = System.Drawing.SystemColors.Window
        Me.LookUpTipoBilancio.Properties.DisabledForeColor = System.Drawing.SystemColors.ControlText
        Me.LookUpTipoBilancio.Properties.PopupWidth = CType(resources.GetObject("resource.PopupWidth8"), Integer)
        Me.LookUpTipoBilancio.Properties.ShowDropDown = CType(resources.GetObject("resource.ShowDropDown8"), DorleMex.XtraEditors.Controls.ShowDropDown)
        '
        'chkPredefinito
        '
        resources.ApplyResources(Me.chkPredefinito, "chkPredefinito")
        Me.chkPredefinito.Name = "chkPredefinito"
        Me.chkPredefinito.Properties.BorderSides = CType(resources.GetObject("resource.BorderSides1"), DorleMex.XtraEditors.Controls.BorderSide)
        Me.chkPredefinito.Properties.BorderStyle = CType(resources.GetObject("resource.BorderStyle1"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.chkPredefinito.Properties.Caption = " Predefinito"
        Me.chkPredefinito.Properties.CheckStyle = CType(resources.GetObject("resource.CheckStyle1"), DorleMex.XtraEditors.Controls.CheckStyles)
        Me.chkPredefinito.Properties.FullFocusRect = CType(resources.GetObject("resource.FullFocusRect1"), Boolean)
        Me.chkPredefinito.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", DorleMex.Utils.StyleOptions.StyleEnabled, True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.Color.WhiteSmoke, System.Drawing.SystemColors.WindowText)
        Me.chkPredefinito.Properties.ValueChecked = resources.GetString("resource.ValueChecked1")
        Me.chkPredefinito.Properties.ValueUnchecked = resources.GetString("resource.ValueUnchecked1")
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.LightBlue
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.LookUpArrotondaSD)
        Me.GroupBox1.Controls.Add(Me.SpinDecSottocontoSD)
        Me.GroupBox1.Controls.Add(Me.SpinDecContoSD)
        Me.GroupBox1.Controls.Add(Me.LookUpSecondaDivisa)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.SpinDecSottocontoPD)
        Me.GroupBox2.Controls.Add(Me.SpinDecContoPD)
        Me.GroupBox2.Controls.Add(Me.LookUpArrotondaPD)
        Me.GroupBox2.Controls.Add(Me.LookUpPrimaDivisa)
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.LightBlue
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'LookUpTraduzione
        '
        resources.ApplyResources(Me.LookUpTraduzione, "LookUpTraduzione")
        Me.LookUpTraduzione.Name = "LookUpTraduzione"
        Me.LookUpTraduzione.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.LookUpTraduzione.Properties.PopupWidth = CType(resources.GetObject("resource.PopupWidth3"), Integer)
        Me.LookUpTraduzione.Properties.ShowDropDown = CType(resources.GetObject("resource.ShowDropDown3"), DorleMex.XtraEditors.Controls.ShowDropDown)
        '
        'LookUpEdit1
        '
        resources.ApplyResources(Me.LookUpEdit1, "LookUpEdit1")
        Me.LookUpEdit1.Name = "LookUpEdit1"
        Me.LookUpEdit1.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.LookUpEdit1.Properties.PopupWidth = CType(resources.GetObject("resource.PopupWidth2"), Integer)
        Me.LookUpEdit1.Properties.ShowDropDown = CType(resources.GetObject("resource.ShowDropDown2"), DorleMex.XtraEditors.Controls.ShowDropDown)
        '
        'SpinEdit1
        '
        resources.ApplyResources(Me.SpinEdit1, "SpinEdit1")
        Me.SpinEdit1.Name = "SpinEdit1"
        Me.SpinEdit1.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton())
        Me.SpinEdit1.Properties.MaxValue = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.LookUpEdit1)
        Me.GroupBox3.Controls.Add(Me.SpinEdit1)
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'chkBloccaBilancio
        '
        resources.ApplyResources(Me.chkBloccaBilancio, "chkBloccaBilancio")
        Me.chkBloccaBilancio.Name = "chkBloccaBilancio"
        Me.chkBloccaBilancio.Properties.BorderSides = CType(resources.GetObject("resource.BorderSides"), DorleMex.XtraEditors.Controls.BorderSide)
        Me.chkBloccaBilancio.Properties.BorderStyle = CType(resources.GetObject("resource.BorderStyle"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.chkBloccaBilancio.Properties.Caption = " Blocco Bilancio"
        Me.chkBloccaBilancio.Properties.CheckStyle = CType(resources.GetObject("resource.CheckStyle"), DorleMex.XtraEditors.Controls.CheckStyles)
        Me.chkBloccaBilancio.Properties.FullFocusRect = CType(resources.GetObject("resource.FullFocusRect"), Boolean)
        Me.chkBloccaBilancio.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", DorleMex.Utils.StyleOptions.StyleEnabled, True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.Color.WhiteSmoke, System.Drawing.SystemColors.WindowText)
        Me.chkBloccaBilancio.Properties.ValueChecked = resources.GetString("resource.ValueChecked")
        Me.chkBloccaBilancio.Properties.ValueUnchecked = resources.GetString("resource.ValueUnchecked")
        '
        'LookUpEditHolding
        '
        resources.ApplyResources(Me.LookUpEditHolding, "LookUpEditHolding")
        Me.LookUpEditHolding.Name = "LookUpEditHolding"
        Me.LookUpEditHolding.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.LookUpEditHolding.Properties.PopupWidth = CType(resources.GetObject("resource.PopupWidth1"), Integer)
        Me.LookUpEditHolding.Properties.ShowDropDown = CType(resources.GetObject("resource.ShowDropDown1"), DorleMex.XtraEditors.Controls.ShowDropDown)
        '
        'cmRiclassifica
        '
        Me.cmRiclassifica.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.miAggiornaRiclassifica})
        '
        'miAggiornaRiclassifica
        '
        Me.miAggiornaRiclassifica.Index = 0
        resources.ApplyResources(Me.miAggiornaRiclassifica, "miAggiornaRiclassifica")
        '
        'LookUpStrRiclassifica
        '
        resources.ApplyResources(Me.LookUpStrRiclassifica, "LookUpStrRiclassifica")
        Me.LookUpStrRiclassifica.Name = "LookUpStrRiclassifica"
        Me.LookUpStrRiclassifica.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.LookUpStrRiclassifica.Properties.PopupWidth = CType(resources.GetObject("resource.PopupWidth"), Integer)
        Me.LookUpStrRiclassifica.Properties.ShowDropDown = CType(resources.GetObject("resource.ShowDropDown"), DorleMex.XtraEditors.Controls.ShowDropDown)
        '
        'lblRiclassifica
        '
        Me.lblRiclassifica.BackColor = System.Drawing.Color.LightBlue
        resources.ApplyResources(Me.lblRiclassifica, "lblRiclassifica")
        Me.lblRiclassifica.Name = "lblRiclassifica"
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
        'GestioneBilancioForm
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.ToolBar1)
        Me.Name = "GestioneBilancioForm"
        Me.Controls.SetChildIndex(Me.ToolBar1, 0)
        Me.Controls.SetChildIndex(Me.CmdToolBar, 0)
        Me.Controls.SetChildIndex(Me.ConfToolBar, 0)
        Me.Controls.SetChildIndex(Me.Panel1, 0)
        Me.Controls.SetChildIndex(Me.FormStatusBar, 0)
        Me.Panel1.ResumeLayout(False)
        Me.DataEntryPanel.ResumeLayout(False)
        CType(Me.LookUpArrotondaPD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LookUpSecondaDivisa, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LookUpPrimaDivisa, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LookUpStrBilancio, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SpinDecSottocontoPD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SpinDecContoPD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkSommaIntercompany, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ButtonEditDesc, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkIntercompany, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LookUpArrotondaSD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SpinDecSottocontoSD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SpinDecContoSD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LookUpTipoBilancio, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkPredefinito, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.LookUpTraduzione, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LookUpEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SpinEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        CType(Me.chkBloccaBilancio, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LookUpEditHolding, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LookUpStrRiclassifica, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
