Imports DorleMex.XtraEditors

Namespace AppBase
Partial Class StruttureRighe
    Inherits AppWindows.MultiplePageForm

    Friend WithEvents LSDescConto As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents LSSottoConto As System.Windows.Forms.Label
    Friend WithEvents SCodStile As DorleMex.XtraEditors.LookUpEdit
    Friend WithEvents LRettifiche As System.Windows.Forms.Label
    Friend WithEvents LSSomma As System.Windows.Forms.Label
    Friend WithEvents LSContoEsterno As System.Windows.Forms.Label
    Friend WithEvents LSDecimali As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents LSTipoConto As System.Windows.Forms.Label
    Friend WithEvents LSDescrizione As System.Windows.Forms.Label
    Friend WithEvents LSConto As System.Windows.Forms.Label
    Friend WithEvents DatiSottoConto As AppComponents.EnhPanel
    Friend WithEvents ContextMenu2 As System.Windows.Forms.ContextMenu
    Friend WithEvents MICopiaParametri As System.Windows.Forms.MenuItem
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents UsaPredef As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(StruttureRighe))
        Me.ContextMenu2 = New System.Windows.Forms.ContextMenu
        Me.UsaPredef = New System.Windows.Forms.MenuItem
        Me.MenuItem7 = New System.Windows.Forms.MenuItem
        Me.MICopiaParametri = New System.Windows.Forms.MenuItem
        Me.DatiSottoConto = New AppComponents.EnhPanel
        Me.Label11 = New System.Windows.Forms.Label
        Me.SDecimaliSD = New DorleMex.XtraEditors.SpinEdit
        Me.LSDescConto = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.LSSottoConto = New System.Windows.Forms.Label
        Me.SCodStile = New DorleMex.XtraEditors.LookUpEdit
        Me.Label5 = New System.Windows.Forms.Label
        Me.SVediInConsolid = New DorleMex.XtraEditors.CheckEdit
        Me.SDescrizione = New DorleMex.XtraEditors.ButtonEdit
        Me.LEscludi = New System.Windows.Forms.Label
        Me.LRettifiche = New System.Windows.Forms.Label
        Me.LSSomma = New System.Windows.Forms.Label
        Me.LSContoEsterno = New System.Windows.Forms.Label
        Me.LSDecimali = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.LSTipoConto = New System.Windows.Forms.Label
        Me.LSDescrizione = New System.Windows.Forms.Label
        Me.LSConto = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.SCategoria = New DorleMex.XtraEditors.LookUpEdit
        Me.Somma = New DorleMex.XtraEditors.LookUpEdit
        Me.Escludi = New DorleMex.XtraEditors.CheckEdit
        Me.Rettifiche = New DorleMex.XtraEditors.CheckEdit
        Me.SColonnaStampa = New DorleMex.XtraEditors.LookUpEdit
        Me.SDecimali = New DorleMex.XtraEditors.SpinEdit
        Me.SContoEsterno = New DorleMex.XtraEditors.TextEdit
        Me.SQuadratura = New DorleMex.XtraEditors.LookUpEdit
        Me.STipoConto = New DorleMex.XtraEditors.LookUpEdit
        Me.SSottoConto = New DorleMex.XtraEditors.TextEdit
        Me.SConto = New DorleMex.XtraEditors.TextEdit
        Me.Label2 = New System.Windows.Forms.Label
        Me.DatiConto = New AppComponents.EnhPanel
        Me.Decimali = New DorleMex.XtraEditors.SpinEdit
        Me.LNaturaConto = New System.Windows.Forms.Label
        Me.NaturaConto = New DorleMex.XtraEditors.LookUpEdit
        Me.DecimaliSD = New DorleMex.XtraEditors.SpinEdit
        Me.CodStile = New DorleMex.XtraEditors.LookUpEdit
        Me.LFormulaPer = New System.Windows.Forms.Label
        Me.FormulaPer = New DorleMex.XtraEditors.MemoEdit
        Me.Label4 = New System.Windows.Forms.Label
        Me.VediInConsolid = New DorleMex.XtraEditors.CheckEdit
        Me.LFormula = New System.Windows.Forms.Label
        Me.LColonnaStampa = New System.Windows.Forms.Label
        Me.LDecimali = New System.Windows.Forms.Label
        Me.LStile = New System.Windows.Forms.Label
        Me.LCategoria = New System.Windows.Forms.Label
        Me.LTipoConto = New System.Windows.Forms.Label
        Me.LDescrizione = New System.Windows.Forms.Label
        Me.LConto = New System.Windows.Forms.Label
        Me.Intestazione = New System.Windows.Forms.Label
        Me.Categoria = New DorleMex.XtraEditors.LookUpEdit
        Me.Descrizione = New DorleMex.XtraEditors.ButtonEdit
        Me.Formula = New DorleMex.XtraEditors.MemoEdit
        Me.ColonnaStampa = New DorleMex.XtraEditors.LookUpEdit
        Me.Quadratura = New DorleMex.XtraEditors.LookUpEdit
        Me.TipoConto = New DorleMex.XtraEditors.LookUpEdit
        Me.SottoConto = New DorleMex.XtraEditors.TextEdit
        Me.Conto = New DorleMex.XtraEditors.TextEdit
        Me.Label7 = New System.Windows.Forms.Label
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.AttivaFiltroRighe = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.AnnullaFiltroColona = New System.Windows.Forms.MenuItem
        Me.AnnullaTuttiIFiltri = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.SelezionaTipoConto = New System.Windows.Forms.MenuItem
        Me.Tutti = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.Attivo = New System.Windows.Forms.MenuItem
        Me.Passivo = New System.Windows.Forms.MenuItem
        Me.CapitaleNetto = New System.Windows.Forms.MenuItem
        Me.ContoEconomico = New System.Windows.Forms.MenuItem
        Me.Costo = New System.Windows.Forms.MenuItem
        Me.Ricavo = New System.Windows.Forms.MenuItem
        Me.ContoOrdine = New System.Windows.Forms.MenuItem
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.CMStampe = New System.Windows.Forms.ContextMenu
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.RicercaPanel.SuspendLayout()
        Me.BottonPanel.SuspendLayout()
        Me.DatiSottoConto.SuspendLayout()
        CType(Me.SDecimaliSD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SCodStile, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SVediInConsolid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SDescrizione, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SCategoria, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Somma, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Escludi, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Rettifiche, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SColonnaStampa, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SDecimali, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SContoEsterno, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SQuadratura, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.STipoConto, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SSottoConto, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SConto, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DatiConto.SuspendLayout()
        CType(Me.Decimali, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NaturaConto, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DecimaliSD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CodStile, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FormulaPer, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.VediInConsolid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Categoria, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Descrizione, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Formula, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColonnaStampa, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Quadratura, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TipoConto, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SottoConto, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Conto, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.Ricerca.BackColor = System.Drawing.Color.FromArgb(66, 105, 180)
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
        'ContextMenu2
        '
        Me.ContextMenu2.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.UsaPredef, Me.MenuItem7, Me.MICopiaParametri})
        '
        'UsaPredef
        '
        Me.UsaPredef.Checked = True
        Me.UsaPredef.Index = 0
        resources.ApplyResources(Me.UsaPredef, "UsaPredef")
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 1
        resources.ApplyResources(Me.MenuItem7, "MenuItem7")
        '
        'MICopiaParametri
        '
        Me.MICopiaParametri.Index = 2
        resources.ApplyResources(Me.MICopiaParametri, "MICopiaParametri")
        '
        'DatiSottoConto
        '
        Me.DatiSottoConto._BorderTest = False
        resources.ApplyResources(Me.DatiSottoConto, "DatiSottoConto")
        Me.DatiSottoConto.BackColor = System.Drawing.Color.WhiteSmoke
        Me.DatiSottoConto.BorderColor = System.Drawing.Color.White
        Me.DatiSottoConto.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.DatiSottoConto.Controls.Add(Me.Label11)
        Me.DatiSottoConto.Controls.Add(Me.SDecimaliSD)
        Me.DatiSottoConto.Controls.Add(Me.LSDescConto)
        Me.DatiSottoConto.Controls.Add(Me.Label10)
        Me.DatiSottoConto.Controls.Add(Me.Label9)
        Me.DatiSottoConto.Controls.Add(Me.LSSottoConto)
        Me.DatiSottoConto.Controls.Add(Me.SCodStile)
        Me.DatiSottoConto.Controls.Add(Me.Label5)
        Me.DatiSottoConto.Controls.Add(Me.SVediInConsolid)
        Me.DatiSottoConto.Controls.Add(Me.SDescrizione)
        Me.DatiSottoConto.Controls.Add(Me.LEscludi)
        Me.DatiSottoConto.Controls.Add(Me.LRettifiche)
        Me.DatiSottoConto.Controls.Add(Me.LSSomma)
        Me.DatiSottoConto.Controls.Add(Me.LSContoEsterno)
        Me.DatiSottoConto.Controls.Add(Me.LSDecimali)
        Me.DatiSottoConto.Controls.Add(Me.Label6)
        Me.DatiSottoConto.Controls.Add(Me.Label8)
        Me.DatiSottoConto.Controls.Add(Me.LSTipoConto)
        Me.DatiSottoConto.Controls.Add(Me.LSDescrizione)
        Me.DatiSottoConto.Controls.Add(Me.LSConto)
        Me.DatiSottoConto.Controls.Add(Me.Label1)
        Me.DatiSottoConto.Controls.Add(Me.SCategoria)
        Me.DatiSottoConto.Controls.Add(Me.Somma)
        Me.DatiSottoConto.Controls.Add(Me.Escludi)
        Me.DatiSottoConto.Controls.Add(Me.Rettifiche)
        Me.DatiSottoConto.Controls.Add(Me.SColonnaStampa)
        Me.DatiSottoConto.Controls.Add(Me.SDecimali)
        Me.DatiSottoConto.Controls.Add(Me.SContoEsterno)
        Me.DatiSottoConto.Controls.Add(Me.SQuadratura)
        Me.DatiSottoConto.Controls.Add(Me.STipoConto)
        Me.DatiSottoConto.Controls.Add(Me.SSottoConto)
        Me.DatiSottoConto.Controls.Add(Me.SConto)
        Me.DatiSottoConto.Controls.Add(Me.Label2)
        Me.DatiSottoConto.Name = "DatiSottoConto"
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.LightBlue
        Me.Label11.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'SDecimaliSD
        '
        resources.ApplyResources(Me.SDecimaliSD, "SDecimaliSD")
        Me.SDecimaliSD.Name = "SDecimaliSD"
        Me.SDecimaliSD.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton)
        '
        'LSDescConto
        '
        Me.LSDescConto.BackColor = System.Drawing.Color.FromArgb(107, 180, 233)
        resources.ApplyResources(Me.LSDescConto, "LSDescConto")
        Me.LSDescConto.ForeColor = System.Drawing.Color.White
        Me.LSDescConto.Name = "LSDescConto"
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.FromArgb(107, 180, 233)
        Me.Label10.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.ForeColor = System.Drawing.Color.White
        Me.Label10.Name = "Label10"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.BackColor = System.Drawing.Color.FromArgb(107, 180, 233)
        Me.Label9.Name = "Label9"
        '
        'LSSottoConto
        '
        Me.LSSottoConto.BackColor = System.Drawing.Color.LightBlue
        Me.LSSottoConto.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.LSSottoConto, "LSSottoConto")
        Me.LSSottoConto.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LSSottoConto.Name = "LSSottoConto"
        '
        'SCodStile
        '
        resources.ApplyResources(Me.SCodStile, "SCodStile")
        Me.SCodStile.Name = "SCodStile"
        Me.SCodStile.Properties.ActionButtonIndex = CType(resources.GetObject("resource.ActionButtonIndex"), Integer)
        Me.SCodStile.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton)
        Me.SCodStile.Properties.PopupWidth = CType(resources.GetObject("resource.PopupWidth"), Integer)
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.LightBlue
        Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Name = "Label5"
        '
        'SVediInConsolid
        '
        resources.ApplyResources(Me.SVediInConsolid, "SVediInConsolid")
        Me.SVediInConsolid.Name = "SVediInConsolid"
        Me.SVediInConsolid.Properties.BorderStyle = CType(resources.GetObject("resource.BorderStyle"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.SVediInConsolid.Properties.CheckStyle = CType(resources.GetObject("resource.CheckStyle"), DorleMex.XtraEditors.Controls.CheckStyles)
        Me.SVediInConsolid.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", CType(1023, DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.Color.WhiteSmoke, System.Drawing.SystemColors.WindowText)
        Me.SVediInConsolid.Properties.ValueChecked = resources.GetString("resource.ValueChecked")
        Me.SVediInConsolid.Properties.ValueUnchecked = resources.GetString("resource.ValueUnchecked")
        '
        'SDescrizione
        '
        resources.ApplyResources(Me.SDescrizione, "SDescrizione")
        Me.SDescrizione.Name = "SDescrizione"
        Me.SDescrizione.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton)
        Me.SDescrizione.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton)
        '
        'LEscludi
        '
        Me.LEscludi.BackColor = System.Drawing.Color.LightBlue
        Me.LEscludi.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.LEscludi, "LEscludi")
        Me.LEscludi.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LEscludi.Name = "LEscludi"
        '
        'LRettifiche
        '
        Me.LRettifiche.BackColor = System.Drawing.Color.LightBlue
        Me.LRettifiche.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.LRettifiche, "LRettifiche")
        Me.LRettifiche.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LRettifiche.Name = "LRettifiche"
        '
        'LSSomma
        '
        Me.LSSomma.BackColor = System.Drawing.Color.LightBlue
        Me.LSSomma.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.LSSomma, "LSSomma")
        Me.LSSomma.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LSSomma.Name = "LSSomma"
        '
        'LSContoEsterno
        '
        Me.LSContoEsterno.BackColor = System.Drawing.Color.LightBlue
        Me.LSContoEsterno.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.LSContoEsterno, "LSContoEsterno")
        Me.LSContoEsterno.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LSContoEsterno.Name = "LSContoEsterno"
        '
        'LSDecimali
        '
        Me.LSDecimali.BackColor = System.Drawing.Color.LightBlue
        Me.LSDecimali.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.LSDecimali, "LSDecimali")
        Me.LSDecimali.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LSDecimali.Name = "LSDecimali"
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.LightBlue
        Me.Label6.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Name = "Label6"
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.LightBlue
        Me.Label8.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Name = "Label8"
        '
        'LSTipoConto
        '
        Me.LSTipoConto.BackColor = System.Drawing.Color.LightBlue
        Me.LSTipoConto.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.LSTipoConto, "LSTipoConto")
        Me.LSTipoConto.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LSTipoConto.Name = "LSTipoConto"
        '
        'LSDescrizione
        '
        Me.LSDescrizione.BackColor = System.Drawing.Color.LightBlue
        Me.LSDescrizione.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.LSDescrizione, "LSDescrizione")
        Me.LSDescrizione.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LSDescrizione.Name = "LSDescrizione"
        '
        'LSConto
        '
        Me.LSConto.BackColor = System.Drawing.Color.LightBlue
        Me.LSConto.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.LSConto, "LSConto")
        Me.LSConto.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LSConto.Name = "LSConto"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.DodgerBlue
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label1.Name = "Label1"
        '
        'SCategoria
        '
        resources.ApplyResources(Me.SCategoria, "SCategoria")
        Me.SCategoria.Name = "SCategoria"
        Me.SCategoria.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.SCategoria.Properties.PopupWidth = CType(resources.GetObject("resource.PopupWidth1"), Integer)
        '
        'Somma
        '
        resources.ApplyResources(Me.Somma, "Somma")
        Me.Somma.Name = "Somma"
        Me.Somma.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.Somma.Properties.PopupWidth = CType(resources.GetObject("resource.PopupWidth2"), Integer)
        '
        'Escludi
        '
        resources.ApplyResources(Me.Escludi, "Escludi")
        Me.Escludi.Name = "Escludi"
        Me.Escludi.Properties.BorderSides = CType(resources.GetObject("resource.BorderSides"), DorleMex.XtraEditors.Controls.BorderSide)
        Me.Escludi.Properties.CheckStyle = CType(resources.GetObject("resource.CheckStyle1"), DorleMex.XtraEditors.Controls.CheckStyles)
        Me.Escludi.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", CType(1023, DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.Color.WhiteSmoke, System.Drawing.SystemColors.WindowText)
        Me.Escludi.Properties.ValueChecked = resources.GetString("resource.ValueChecked1")
        Me.Escludi.Properties.ValueUnchecked = resources.GetString("resource.ValueUnchecked1")
        '
        'Rettifiche
        '
        resources.ApplyResources(Me.Rettifiche, "Rettifiche")
        Me.Rettifiche.Name = "Rettifiche"
        Me.Rettifiche.Properties.BorderSides = CType(resources.GetObject("resource.BorderSides1"), DorleMex.XtraEditors.Controls.BorderSide)
        Me.Rettifiche.Properties.CheckStyle = CType(resources.GetObject("resource.CheckStyle2"), DorleMex.XtraEditors.Controls.CheckStyles)
        Me.Rettifiche.Properties.DisabledBackColor = System.Drawing.Color.WhiteSmoke
        Me.Rettifiche.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte)), "", CType(1023, DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.Color.WhiteSmoke, System.Drawing.SystemColors.WindowText)
        Me.Rettifiche.Properties.ValueChecked = resources.GetString("resource.ValueChecked2")
        Me.Rettifiche.Properties.ValueUnchecked = resources.GetString("resource.ValueUnchecked2")
        '
        'SColonnaStampa
        '
        resources.ApplyResources(Me.SColonnaStampa, "SColonnaStampa")
        Me.SColonnaStampa.Name = "SColonnaStampa"
        Me.SColonnaStampa.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.SColonnaStampa.Properties.PopupWidth = CType(resources.GetObject("resource.PopupWidth3"), Integer)
        '
        'SDecimali
        '
        resources.ApplyResources(Me.SDecimali, "SDecimali")
        Me.SDecimali.Name = "SDecimali"
        Me.SDecimali.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton)
        '
        'SContoEsterno
        '
        resources.ApplyResources(Me.SContoEsterno, "SContoEsterno")
        Me.SContoEsterno.Name = "SContoEsterno"
        '
        'SQuadratura
        '
        resources.ApplyResources(Me.SQuadratura, "SQuadratura")
        Me.SQuadratura.Name = "SQuadratura"
        Me.SQuadratura.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.SQuadratura.Properties.PopupWidth = CType(resources.GetObject("resource.PopupWidth4"), Integer)
        '
        'STipoConto
        '
        resources.ApplyResources(Me.STipoConto, "STipoConto")
        Me.STipoConto.Name = "STipoConto"
        Me.STipoConto.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.STipoConto.Properties.PopupWidth = CType(resources.GetObject("resource.PopupWidth5"), Integer)
        '
        'SSottoConto
        '
        resources.ApplyResources(Me.SSottoConto, "SSottoConto")
        Me.SSottoConto.Name = "SSottoConto"
        '
        'SConto
        '
        resources.ApplyResources(Me.SConto, "SConto")
        Me.SConto.Name = "SConto"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.BackColor = System.Drawing.Color.LightBlue
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Name = "Label2"
        '
        'DatiConto
        '
        Me.DatiConto._BorderTest = False
        resources.ApplyResources(Me.DatiConto, "DatiConto")
        Me.DatiConto.BackColor = System.Drawing.Color.WhiteSmoke
        Me.DatiConto.BorderColor = System.Drawing.Color.Empty
        Me.DatiConto.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.DatiConto.Controls.Add(Me.Decimali)
        Me.DatiConto.Controls.Add(Me.LNaturaConto)
        Me.DatiConto.Controls.Add(Me.NaturaConto)
        Me.DatiConto.Controls.Add(Me.DecimaliSD)
        Me.DatiConto.Controls.Add(Me.CodStile)
        Me.DatiConto.Controls.Add(Me.LFormulaPer)
        Me.DatiConto.Controls.Add(Me.FormulaPer)
        Me.DatiConto.Controls.Add(Me.Label4)
        Me.DatiConto.Controls.Add(Me.VediInConsolid)
        Me.DatiConto.Controls.Add(Me.LFormula)
        Me.DatiConto.Controls.Add(Me.LColonnaStampa)
        Me.DatiConto.Controls.Add(Me.LDecimali)
        Me.DatiConto.Controls.Add(Me.LStile)
        Me.DatiConto.Controls.Add(Me.LCategoria)
        Me.DatiConto.Controls.Add(Me.LTipoConto)
        Me.DatiConto.Controls.Add(Me.LDescrizione)
        Me.DatiConto.Controls.Add(Me.LConto)
        Me.DatiConto.Controls.Add(Me.Intestazione)
        Me.DatiConto.Controls.Add(Me.Categoria)
        Me.DatiConto.Controls.Add(Me.Descrizione)
        Me.DatiConto.Controls.Add(Me.Formula)
        Me.DatiConto.Controls.Add(Me.ColonnaStampa)
        Me.DatiConto.Controls.Add(Me.Quadratura)
        Me.DatiConto.Controls.Add(Me.TipoConto)
        Me.DatiConto.Controls.Add(Me.SottoConto)
        Me.DatiConto.Controls.Add(Me.Conto)
        Me.DatiConto.Controls.Add(Me.Label7)
        Me.DatiConto.Name = "DatiConto"
        '
        'Decimali
        '
        resources.ApplyResources(Me.Decimali, "Decimali")
        Me.Decimali.Name = "Decimali"
        Me.Decimali.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton)
        Me.Decimali.Properties.IsFloatValue = CType(resources.GetObject("resource.IsFloatValue"), Boolean)
        Me.Decimali.Properties.MaxValue = New Decimal(New Integer() {5, 0, 0, 0})
        Me.Decimali.Properties.MinValue = New Decimal(New Integer() {1, 0, 0, -2147483648})
        '
        'LNaturaConto
        '
        Me.LNaturaConto.BackColor = System.Drawing.Color.LightBlue
        Me.LNaturaConto.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.LNaturaConto, "LNaturaConto")
        Me.LNaturaConto.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LNaturaConto.Name = "LNaturaConto"
        '
        'NaturaConto
        '
        resources.ApplyResources(Me.NaturaConto, "NaturaConto")
        Me.NaturaConto.Name = "NaturaConto"
        Me.NaturaConto.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.NaturaConto.Properties.PopupWidth = CType(resources.GetObject("resource.PopupWidth6"), Integer)
        Me.NaturaConto.Properties.ShowDropDown = CType(resources.GetObject("resource.ShowDropDown"), DorleMex.XtraEditors.Controls.ShowDropDown)
        '
        'DecimaliSD
        '
        resources.ApplyResources(Me.DecimaliSD, "DecimaliSD")
        Me.DecimaliSD.Name = "DecimaliSD"
        Me.DecimaliSD.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton)
        Me.DecimaliSD.Properties.IsFloatValue = CType(resources.GetObject("resource.IsFloatValue1"), Boolean)
        Me.DecimaliSD.Properties.MaxValue = New Decimal(New Integer() {5, 0, 0, 0})
        Me.DecimaliSD.Properties.MinValue = New Decimal(New Integer() {1, 0, 0, -2147483648})
        '
        'CodStile
        '
        resources.ApplyResources(Me.CodStile, "CodStile")
        Me.CodStile.Name = "CodStile"
        Me.CodStile.Properties.ActionButtonIndex = CType(resources.GetObject("resource.ActionButtonIndex1"), Integer)
        Me.CodStile.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton)
        Me.CodStile.Properties.PopupWidth = CType(resources.GetObject("resource.PopupWidth7"), Integer)
        Me.CodStile.Properties.ShowDropDown = CType(resources.GetObject("resource.ShowDropDown1"), DorleMex.XtraEditors.Controls.ShowDropDown)
        '
        'LFormulaPer
        '
        Me.LFormulaPer.BackColor = System.Drawing.Color.LightBlue
        Me.LFormulaPer.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.LFormulaPer, "LFormulaPer")
        Me.LFormulaPer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LFormulaPer.Name = "LFormulaPer"
        '
        'FormulaPer
        '
        resources.ApplyResources(Me.FormulaPer, "FormulaPer")
        Me.FormulaPer.Name = "FormulaPer"
        Me.FormulaPer.Properties.MaxLength = CType(resources.GetObject("resource.MaxLength"), Integer)
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.LightBlue
        Me.Label4.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Name = "Label4"
        '
        'VediInConsolid
        '
        resources.ApplyResources(Me.VediInConsolid, "VediInConsolid")
        Me.VediInConsolid.Name = "VediInConsolid"
        Me.VediInConsolid.Properties.BorderStyle = CType(resources.GetObject("resource.BorderStyle1"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.VediInConsolid.Properties.CheckStyle = CType(resources.GetObject("resource.CheckStyle3"), DorleMex.XtraEditors.Controls.CheckStyles)
        Me.VediInConsolid.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", CType(1023, DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.Color.WhiteSmoke, System.Drawing.SystemColors.WindowText)
        Me.VediInConsolid.Properties.ValueChecked = resources.GetString("resource.ValueChecked3")
        Me.VediInConsolid.Properties.ValueUnchecked = resources.GetString("resource.ValueUnchecked3")
        '
        'LFormula
        '
        Me.LFormula.BackColor = System.Drawing.Color.LightBlue
        Me.LFormula.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.LFormula, "LFormula")
        Me.LFormula.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LFormula.Name = "LFormula"
        '
        'LColonnaStampa
        '
        Me.LColonnaStampa.BackColor = System.Drawing.Color.LightBlue
        Me.LColonnaStampa.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.LColonnaStampa, "LColonnaStampa")
        Me.LColonnaStampa.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LColonnaStampa.Name = "LColonnaStampa"
        '
        'LDecimali
        '
        Me.LDecimali.BackColor = System.Drawing.Color.LightBlue
        Me.LDecimali.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.LDecimali, "LDecimali")
        Me.LDecimali.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LDecimali.Name = "LDecimali"
        '
        'LStile
        '
        Me.LStile.BackColor = System.Drawing.Color.LightBlue
        Me.LStile.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.LStile, "LStile")
        Me.LStile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LStile.Name = "LStile"
        '
        'LCategoria
        '
        Me.LCategoria.BackColor = System.Drawing.Color.LightBlue
        Me.LCategoria.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.LCategoria, "LCategoria")
        Me.LCategoria.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LCategoria.Name = "LCategoria"
        '
        'LTipoConto
        '
        Me.LTipoConto.BackColor = System.Drawing.Color.LightBlue
        Me.LTipoConto.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.LTipoConto, "LTipoConto")
        Me.LTipoConto.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LTipoConto.Name = "LTipoConto"
        '
        'LDescrizione
        '
        Me.LDescrizione.BackColor = System.Drawing.Color.LightBlue
        Me.LDescrizione.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.LDescrizione, "LDescrizione")
        Me.LDescrizione.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LDescrizione.Name = "LDescrizione"
        '
        'LConto
        '
        Me.LConto.BackColor = System.Drawing.Color.LightBlue
        Me.LConto.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.LConto, "LConto")
        Me.LConto.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LConto.Name = "LConto"
        '
        'Intestazione
        '
        resources.ApplyResources(Me.Intestazione, "Intestazione")
        Me.Intestazione.BackColor = System.Drawing.Color.DodgerBlue
        Me.Intestazione.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Intestazione.Name = "Intestazione"
        '
        'Categoria
        '
        resources.ApplyResources(Me.Categoria, "Categoria")
        Me.Categoria.Name = "Categoria"
        Me.Categoria.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.Categoria.Properties.PopupWidth = CType(resources.GetObject("resource.PopupWidth8"), Integer)
        Me.Categoria.Properties.ShowDropDown = CType(resources.GetObject("resource.ShowDropDown2"), DorleMex.XtraEditors.Controls.ShowDropDown)
        '
        'Descrizione
        '
        resources.ApplyResources(Me.Descrizione, "Descrizione")
        Me.Descrizione.Name = "Descrizione"
        Me.Descrizione.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton)
        Me.Descrizione.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton)
        '
        'Formula
        '
        resources.ApplyResources(Me.Formula, "Formula")
        Me.Formula.Name = "Formula"
        Me.Formula.Properties.MaxLength = CType(resources.GetObject("resource.MaxLength1"), Integer)
        '
        'ColonnaStampa
        '
        resources.ApplyResources(Me.ColonnaStampa, "ColonnaStampa")
        Me.ColonnaStampa.Name = "ColonnaStampa"
        Me.ColonnaStampa.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.ColonnaStampa.Properties.PopupWidth = CType(resources.GetObject("resource.PopupWidth9"), Integer)
        '
        'Quadratura
        '
        resources.ApplyResources(Me.Quadratura, "Quadratura")
        Me.Quadratura.Name = "Quadratura"
        Me.Quadratura.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.Quadratura.Properties.PopupWidth = CType(resources.GetObject("resource.PopupWidth10"), Integer)
        Me.Quadratura.Properties.ShowDropDown = CType(resources.GetObject("resource.ShowDropDown3"), DorleMex.XtraEditors.Controls.ShowDropDown)
        '
        'TipoConto
        '
        resources.ApplyResources(Me.TipoConto, "TipoConto")
        Me.TipoConto.Name = "TipoConto"
        Me.TipoConto.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.TipoConto.Properties.PopupWidth = CType(resources.GetObject("resource.PopupWidth11"), Integer)
        Me.TipoConto.Properties.ShowDropDown = CType(resources.GetObject("resource.ShowDropDown4"), DorleMex.XtraEditors.Controls.ShowDropDown)
        '
        'SottoConto
        '
        resources.ApplyResources(Me.SottoConto, "SottoConto")
        Me.SottoConto.Name = "SottoConto"
        '
        'Conto
        '
        resources.ApplyResources(Me.Conto, "Conto")
        Me.Conto.Name = "Conto"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.BackColor = System.Drawing.Color.LightBlue
        Me.Label7.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Name = "Label7"
        '
        'ContextMenu1
        '
        Me.ContextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.AttivaFiltroRighe, Me.MenuItem1, Me.AnnullaFiltroColona, Me.AnnullaTuttiIFiltri, Me.MenuItem4, Me.SelezionaTipoConto})
        '
        'AttivaFiltroRighe
        '
        Me.AttivaFiltroRighe.Index = 0
        resources.ApplyResources(Me.AttivaFiltroRighe, "AttivaFiltroRighe")
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 1
        resources.ApplyResources(Me.MenuItem1, "MenuItem1")
        '
        'AnnullaFiltroColona
        '
        Me.AnnullaFiltroColona.Index = 2
        resources.ApplyResources(Me.AnnullaFiltroColona, "AnnullaFiltroColona")
        '
        'AnnullaTuttiIFiltri
        '
        Me.AnnullaTuttiIFiltri.Index = 3
        resources.ApplyResources(Me.AnnullaTuttiIFiltri, "AnnullaTuttiIFiltri")
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 4
        resources.ApplyResources(Me.MenuItem4, "MenuItem4")
        '
        'SelezionaTipoConto
        '
        Me.SelezionaTipoConto.Index = 5
        Me.SelezionaTipoConto.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Tutti, Me.MenuItem3, Me.Attivo, Me.Passivo, Me.CapitaleNetto, Me.ContoEconomico, Me.Costo, Me.Ricavo, Me.ContoOrdine})
        resources.ApplyResources(Me.SelezionaTipoConto, "SelezionaTipoConto")
        '
        'Tutti
        '
        Me.Tutti.Checked = True
        Me.Tutti.Index = 0
        resources.ApplyResources(Me.Tutti, "Tutti")
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 1
        resources.ApplyResources(Me.MenuItem3, "MenuItem3")
        '
        'Attivo
        '
        Me.Attivo.Index = 2
        resources.ApplyResources(Me.Attivo, "Attivo")
        '
        'Passivo
        '
        Me.Passivo.Index = 3
        resources.ApplyResources(Me.Passivo, "Passivo")
        '
        'CapitaleNetto
        '
        Me.CapitaleNetto.Index = 4
        resources.ApplyResources(Me.CapitaleNetto, "CapitaleNetto")
        '
        'ContoEconomico
        '
        Me.ContoEconomico.Index = 5
        resources.ApplyResources(Me.ContoEconomico, "ContoEconomico")
        '
        'Costo
        '
        Me.Costo.Index = 6
        resources.ApplyResources(Me.Costo, "Costo")
        '
        'Ricavo
        '
        Me.Ricavo.Index = 7
        resources.ApplyResources(Me.Ricavo, "Ricavo")
        '
        'ContoOrdine
        '
        Me.ContoOrdine.Index = 8
        resources.ApplyResources(Me.ContoOrdine, "ContoOrdine")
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
        'CMStampe
        '
        Me.CMStampe.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem2, Me.MenuItem5})
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 0
        resources.ApplyResources(Me.MenuItem2, "MenuItem2")
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 1
        resources.ApplyResources(Me.MenuItem5, "MenuItem5")
        '
        'StruttureRighe
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.DatiConto)
        Me.Controls.Add(Me.DatiSottoConto)
        Me.Name = "StruttureRighe"
        Me.Controls.SetChildIndex(Me.DatiSottoConto, 0)
        Me.Controls.SetChildIndex(Me.FormStatusBar, 0)
        Me.Controls.SetChildIndex(Me.CmdToolBar, 0)
        Me.Controls.SetChildIndex(Me.ConfToolBar, 0)
        Me.Controls.SetChildIndex(Me.BottonPanel, 0)
        Me.Controls.SetChildIndex(Me.RicercaPanel, 0)
        Me.Controls.SetChildIndex(Me.DatiConto, 0)
        Me.RicercaPanel.ResumeLayout(False)
        Me.BottonPanel.ResumeLayout(False)
        Me.DatiSottoConto.ResumeLayout(False)
        CType(Me.SDecimaliSD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SCodStile, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SVediInConsolid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SDescrizione, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SCategoria, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Somma, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Escludi, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Rettifiche, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SColonnaStampa, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SDecimali, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SContoEsterno, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SQuadratura, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.STipoConto, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SSottoConto, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SConto, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DatiConto.ResumeLayout(False)
        CType(Me.Decimali, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NaturaConto, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DecimaliSD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CodStile, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FormulaPer, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.VediInConsolid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Categoria, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Descrizione, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Formula, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColonnaStampa, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Quadratura, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TipoConto, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SottoConto, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Conto, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
