Namespace AppBase
Partial Class TabelleCelle
    Inherits AppWindows.MultiplePageForm

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TabelleCelle))
        Me.VistaTabella = New AppComponents.EnhPanel
        Me.lueEvidenziaCelle = New DorleMex.XtraEditors.LookUpEdit
        Me.lEvidenziaCelle = New System.Windows.Forms.Label
        Me.chkEvidenziaFormule = New DorleMex.XtraEditors.CheckEdit
        Me.CalcoloAutomatico = New DorleMex.XtraEditors.CheckEdit
        Me.SecondaDivisa = New DorleMex.XtraEditors.CheckEdit
        Me.PrimaDivisa = New DorleMex.XtraEditors.CheckEdit
        Me.MemoEdit1 = New DorleMex.XtraEditors.MemoEdit
        Me.VistaTabGrid = New AppComponents.AppGrid
        Me.TabellaCelle = New AppComponents.EnhPanel
        Me.Allineamento = New DorleMex.XtraEditors.LookUpEdit
        Me.LAllineamento = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.BordoLatoUp = New DorleMex.XtraEditors.CheckEdit
        Me.BordoLatoDx = New DorleMex.XtraEditors.CheckEdit
        Me.BordoLatoDw = New DorleMex.XtraEditors.CheckEdit
        Me.BordoLatoSx = New DorleMex.XtraEditors.CheckEdit
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Stile = New DorleMex.XtraEditors.LookUpEdit
        Me.LStile = New System.Windows.Forms.Label
        Me.AppCambioRidDec = New DorleMex.XtraEditors.CheckEdit
        Me.DescCol = New DorleMex.XtraEditors.TextEdit
        Me.Label1 = New System.Windows.Forms.Label
        Me.NumeroDecimali = New DorleMex.XtraEditors.SpinEdit
        Me.LAppCambioRidDec = New System.Windows.Forms.Label
        Me.FormulaCambio = New DorleMex.XtraEditors.MemoEdit
        Me.LFormulaCambio = New System.Windows.Forms.Label
        Me.FormulaControllo = New DorleMex.XtraEditors.MemoEdit
        Me.LFormulaControllo = New System.Windows.Forms.Label
        Me.Formula = New DorleMex.XtraEditors.MemoEdit
        Me.LFormula = New System.Windows.Forms.Label
        Me.Valore2 = New DorleMex.XtraEditors.TextEdit
        Me.Valore1 = New DorleMex.XtraEditors.TextEdit
        Me.Contenuto = New DorleMex.XtraEditors.ButtonEdit
        Me.LContenuto = New System.Windows.Forms.Label
        Me.TipoContenuto = New DorleMex.XtraEditors.LookUpEdit
        Me.LTipoContenuto = New System.Windows.Forms.Label
        Me.PosCol = New DorleMex.XtraEditors.TextEdit
        Me.PosRiga = New DorleMex.XtraEditors.TextEdit
        Me.LRigaCol = New System.Windows.Forms.Label
        Me.Intestazione = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Bordo = New DorleMex.XtraEditors.TextEdit
        Me.LocCmdToolBar = New System.Windows.Forms.ToolBar
        Me.ToolBarButton2 = New System.Windows.Forms.ToolBarButton
        Me.PropRighe = New System.Windows.Forms.ToolBarButton
        Me.PropColonne = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton3 = New System.Windows.Forms.ToolBarButton
        Me.ValorizzaTabelle = New System.Windows.Forms.ToolBarButton
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuItem7 = New System.Windows.Forms.MenuItem
        Me.MenuItem8 = New System.Windows.Forms.MenuItem
        Me.ToolBarButton4 = New System.Windows.Forms.ToolBarButton
        Me.CelleUnione = New System.Windows.Forms.ToolBarButton
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.ContextMenu2 = New System.Windows.Forms.ContextMenu
        Me.MIInsertRowBelow = New System.Windows.Forms.MenuItem
        Me.MIInsertRowAbove = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.MIInsertColLeft = New System.Windows.Forms.MenuItem
        Me.MIInsertColRight = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MIDeleteRow = New System.Windows.Forms.MenuItem
        Me.MIDeleteColumn = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.RicercaPanel.SuspendLayout()
        Me.BottonPanel.SuspendLayout()
        Me.VistaTabella.SuspendLayout()
        CType(Me.lueEvidenziaCelle, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkEvidenziaFormule, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CalcoloAutomatico, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SecondaDivisa, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PrimaDivisa, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MemoEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabellaCelle.SuspendLayout()
        CType(Me.Allineamento, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BordoLatoUp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BordoLatoDx, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BordoLatoDw, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BordoLatoSx, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Stile, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AppCambioRidDec, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DescCol, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumeroDecimali, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FormulaCambio, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FormulaControllo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Formula, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Valore2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Valore1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Contenuto, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TipoContenuto, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PosCol, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PosRiga, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Bordo, System.ComponentModel.ISupportInitialize).BeginInit()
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
        'VistaTabella
        '
        Me.VistaTabella._BorderTest = False
        resources.ApplyResources(Me.VistaTabella, "VistaTabella")
        Me.VistaTabella.BackColor = System.Drawing.Color.WhiteSmoke
        Me.VistaTabella.BorderColor = System.Drawing.Color.Empty
        Me.VistaTabella.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.VistaTabella.Controls.Add(Me.lueEvidenziaCelle)
        Me.VistaTabella.Controls.Add(Me.lEvidenziaCelle)
        Me.VistaTabella.Controls.Add(Me.chkEvidenziaFormule)
        Me.VistaTabella.Controls.Add(Me.CalcoloAutomatico)
        Me.VistaTabella.Controls.Add(Me.SecondaDivisa)
        Me.VistaTabella.Controls.Add(Me.PrimaDivisa)
        Me.VistaTabella.Controls.Add(Me.MemoEdit1)
        Me.VistaTabella.Controls.Add(Me.VistaTabGrid)
        Me.VistaTabella.Name = "VistaTabella"
        '
        'lueEvidenziaCelle
        '
        resources.ApplyResources(Me.lueEvidenziaCelle, "lueEvidenziaCelle")
        Me.lueEvidenziaCelle.Name = "lueEvidenziaCelle"
        Me.lueEvidenziaCelle.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.lueEvidenziaCelle.Properties.PopupWidth = CType(resources.GetObject("resource.PopupWidth"), Integer)
        Me.lueEvidenziaCelle.Properties.ShowDropDown = CType(resources.GetObject("resource.ShowDropDown"), DorleMex.XtraEditors.Controls.ShowDropDown)
        '
        'lEvidenziaCelle
        '
        resources.ApplyResources(Me.lEvidenziaCelle, "lEvidenziaCelle")
        Me.lEvidenziaCelle.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lEvidenziaCelle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lEvidenziaCelle.Name = "lEvidenziaCelle"
        '
        'chkEvidenziaFormule
        '
        resources.ApplyResources(Me.chkEvidenziaFormule, "chkEvidenziaFormule")
        Me.chkEvidenziaFormule.Name = "chkEvidenziaFormule"
        Me.chkEvidenziaFormule.Properties.BorderSides = CType(resources.GetObject("resource.BorderSides"), DorleMex.XtraEditors.Controls.BorderSide)
        Me.chkEvidenziaFormule.Properties.Caption = "Evidenzia Formule"
        Me.chkEvidenziaFormule.Properties.CheckStyle = CType(resources.GetObject("resource.CheckStyle"), DorleMex.XtraEditors.Controls.CheckStyles)
        Me.chkEvidenziaFormule.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", CType(1023, DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.Color.WhiteSmoke, System.Drawing.SystemColors.WindowText)
        '
        'CalcoloAutomatico
        '
        resources.ApplyResources(Me.CalcoloAutomatico, "CalcoloAutomatico")
        Me.CalcoloAutomatico.Name = "CalcoloAutomatico"
        Me.CalcoloAutomatico.Properties.BorderSides = CType(resources.GetObject("resource.BorderSides1"), DorleMex.XtraEditors.Controls.BorderSide)
        Me.CalcoloAutomatico.Properties.Caption = "Ricalcolo automatico"
        Me.CalcoloAutomatico.Properties.CheckStyle = CType(resources.GetObject("resource.CheckStyle1"), DorleMex.XtraEditors.Controls.CheckStyles)
        Me.CalcoloAutomatico.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", CType(1023, DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.Color.WhiteSmoke, System.Drawing.SystemColors.WindowText)
        '
        'SecondaDivisa
        '
        resources.ApplyResources(Me.SecondaDivisa, "SecondaDivisa")
        Me.SecondaDivisa.Name = "SecondaDivisa"
        Me.SecondaDivisa.Properties.BorderSides = CType(resources.GetObject("resource.BorderSides2"), DorleMex.XtraEditors.Controls.BorderSide)
        Me.SecondaDivisa.Properties.Caption = "Second currency"
        Me.SecondaDivisa.Properties.CheckStyle = CType(resources.GetObject("resource.CheckStyle2"), DorleMex.XtraEditors.Controls.CheckStyles)
        Me.SecondaDivisa.Properties.RadioGroupIndex = CType(resources.GetObject("resource.RadioGroupIndex"), Integer)
        Me.SecondaDivisa.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", CType(1023, DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.Color.WhiteSmoke, System.Drawing.SystemColors.WindowText)
        '
        'PrimaDivisa
        '
        resources.ApplyResources(Me.PrimaDivisa, "PrimaDivisa")
        Me.PrimaDivisa.Name = "PrimaDivisa"
        Me.PrimaDivisa.Properties.BorderSides = CType(resources.GetObject("resource.BorderSides3"), DorleMex.XtraEditors.Controls.BorderSide)
        Me.PrimaDivisa.Properties.Caption = "First currency"
        Me.PrimaDivisa.Properties.CheckStyle = CType(resources.GetObject("resource.CheckStyle3"), DorleMex.XtraEditors.Controls.CheckStyles)
        Me.PrimaDivisa.Properties.RadioGroupIndex = CType(resources.GetObject("resource.RadioGroupIndex1"), Integer)
        Me.PrimaDivisa.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", CType(1023, DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.Color.WhiteSmoke, System.Drawing.SystemColors.WindowText)
        '
        'MemoEdit1
        '
        resources.ApplyResources(Me.MemoEdit1, "MemoEdit1")
        Me.MemoEdit1.Name = "MemoEdit1"
        Me.MemoEdit1.Properties.BorderStyle = CType(resources.GetObject("resource.BorderStyle"), DorleMex.XtraEditors.Controls.BorderStyles)
        Me.MemoEdit1.Properties.ScrollBars = CType(resources.GetObject("resource.ScrollBars"), System.Windows.Forms.ScrollBars)
        '
        'VistaTabGrid
        '
        resources.ApplyResources(Me.VistaTabGrid, "VistaTabGrid")
        Me.VistaTabGrid.AutoCellStyle = False
        Me.VistaTabGrid.AutoCellStyleColumnIndex = 0
        Me.VistaTabGrid.AutoRowHeight = False
        Me.VistaTabGrid.DataSource = Nothing
        Me.VistaTabGrid.Name = "VistaTabGrid"
        Me.VistaTabGrid.ShowSearchBar = False
        Me.VistaTabGrid.StyleColumnName = "CodStile"
        Me.VistaTabGrid.UseFilterMenu = True
        Me.VistaTabGrid.UseNativeGridMenu = False
        Me.VistaTabGrid.ViewContextMenu = Nothing
        '
        'TabellaCelle
        '
        Me.TabellaCelle._BorderTest = False
        resources.ApplyResources(Me.TabellaCelle, "TabellaCelle")
        Me.TabellaCelle.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TabellaCelle.BorderColor = System.Drawing.Color.Black
        Me.TabellaCelle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TabellaCelle.Controls.Add(Me.Allineamento)
        Me.TabellaCelle.Controls.Add(Me.LAllineamento)
        Me.TabellaCelle.Controls.Add(Me.Label2)
        Me.TabellaCelle.Controls.Add(Me.BordoLatoUp)
        Me.TabellaCelle.Controls.Add(Me.BordoLatoDx)
        Me.TabellaCelle.Controls.Add(Me.BordoLatoDw)
        Me.TabellaCelle.Controls.Add(Me.BordoLatoSx)
        Me.TabellaCelle.Controls.Add(Me.GroupBox1)
        Me.TabellaCelle.Controls.Add(Me.Stile)
        Me.TabellaCelle.Controls.Add(Me.LStile)
        Me.TabellaCelle.Controls.Add(Me.AppCambioRidDec)
        Me.TabellaCelle.Controls.Add(Me.DescCol)
        Me.TabellaCelle.Controls.Add(Me.Label1)
        Me.TabellaCelle.Controls.Add(Me.NumeroDecimali)
        Me.TabellaCelle.Controls.Add(Me.LAppCambioRidDec)
        Me.TabellaCelle.Controls.Add(Me.FormulaCambio)
        Me.TabellaCelle.Controls.Add(Me.LFormulaCambio)
        Me.TabellaCelle.Controls.Add(Me.FormulaControllo)
        Me.TabellaCelle.Controls.Add(Me.LFormulaControllo)
        Me.TabellaCelle.Controls.Add(Me.Formula)
        Me.TabellaCelle.Controls.Add(Me.LFormula)
        Me.TabellaCelle.Controls.Add(Me.Valore2)
        Me.TabellaCelle.Controls.Add(Me.Valore1)
        Me.TabellaCelle.Controls.Add(Me.Contenuto)
        Me.TabellaCelle.Controls.Add(Me.LContenuto)
        Me.TabellaCelle.Controls.Add(Me.TipoContenuto)
        Me.TabellaCelle.Controls.Add(Me.LTipoContenuto)
        Me.TabellaCelle.Controls.Add(Me.PosCol)
        Me.TabellaCelle.Controls.Add(Me.PosRiga)
        Me.TabellaCelle.Controls.Add(Me.LRigaCol)
        Me.TabellaCelle.Controls.Add(Me.Intestazione)
        Me.TabellaCelle.Controls.Add(Me.Label7)
        Me.TabellaCelle.Controls.Add(Me.Bordo)
        Me.TabellaCelle.Name = "TabellaCelle"
        '
        'Allineamento
        '
        resources.ApplyResources(Me.Allineamento, "Allineamento")
        Me.Allineamento.Name = "Allineamento"
        Me.Allineamento.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.Allineamento.Properties.PopupWidth = CType(resources.GetObject("resource.PopupWidth1"), Integer)
        Me.Allineamento.Properties.ShowDropDown = CType(resources.GetObject("resource.ShowDropDown1"), DorleMex.XtraEditors.Controls.ShowDropDown)
        '
        'LAllineamento
        '
        Me.LAllineamento.BackColor = System.Drawing.Color.LightBlue
        Me.LAllineamento.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.LAllineamento, "LAllineamento")
        Me.LAllineamento.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LAllineamento.Name = "LAllineamento"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.LightBlue
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Name = "Label2"
        '
        'BordoLatoUp
        '
        resources.ApplyResources(Me.BordoLatoUp, "BordoLatoUp")
        Me.BordoLatoUp.Name = "BordoLatoUp"
        Me.BordoLatoUp.Properties.AllowGrayed = True
        Me.BordoLatoUp.Properties.BorderSides = CType(resources.GetObject("resource.BorderSides4"), DorleMex.XtraEditors.Controls.BorderSide)
        Me.BordoLatoUp.Properties.Caption = "Top"
        Me.BordoLatoUp.Properties.CheckStyle = CType(resources.GetObject("resource.CheckStyle4"), DorleMex.XtraEditors.Controls.CheckStyles)
        Me.BordoLatoUp.Properties.NullStyle = CType(resources.GetObject("resource.NullStyle"), DorleMex.XtraEditors.Controls.StyleIndeterminate)
        Me.BordoLatoUp.Properties.ReadOnly = CType(resources.GetObject("resource.ReadOnly"), Boolean)
        Me.BordoLatoUp.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", CType(1023, DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.Color.WhiteSmoke, System.Drawing.SystemColors.WindowText)
        Me.BordoLatoUp.Properties.ValueChecked = resources.GetString("resource.ValueChecked")
        Me.BordoLatoUp.Properties.ValueUnchecked = resources.GetString("resource.ValueUnchecked")
        '
        'BordoLatoDx
        '
        resources.ApplyResources(Me.BordoLatoDx, "BordoLatoDx")
        Me.BordoLatoDx.Name = "BordoLatoDx"
        Me.BordoLatoDx.Properties.AllowGrayed = True
        Me.BordoLatoDx.Properties.BorderSides = CType(resources.GetObject("resource.BorderSides5"), DorleMex.XtraEditors.Controls.BorderSide)
        Me.BordoLatoDx.Properties.Caption = "Right"
        Me.BordoLatoDx.Properties.CheckStyle = CType(resources.GetObject("resource.CheckStyle5"), DorleMex.XtraEditors.Controls.CheckStyles)
        Me.BordoLatoDx.Properties.NullStyle = CType(resources.GetObject("resource.NullStyle1"), DorleMex.XtraEditors.Controls.StyleIndeterminate)
        Me.BordoLatoDx.Properties.ReadOnly = CType(resources.GetObject("resource.ReadOnly1"), Boolean)
        Me.BordoLatoDx.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", CType(1023, DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.Color.WhiteSmoke, System.Drawing.SystemColors.WindowText)
        Me.BordoLatoDx.Properties.ValueChecked = resources.GetString("resource.ValueChecked1")
        Me.BordoLatoDx.Properties.ValueUnchecked = resources.GetString("resource.ValueUnchecked1")
        '
        'BordoLatoDw
        '
        resources.ApplyResources(Me.BordoLatoDw, "BordoLatoDw")
        Me.BordoLatoDw.Name = "BordoLatoDw"
        Me.BordoLatoDw.Properties.AllowGrayed = True
        Me.BordoLatoDw.Properties.BorderSides = CType(resources.GetObject("resource.BorderSides6"), DorleMex.XtraEditors.Controls.BorderSide)
        Me.BordoLatoDw.Properties.Caption = "Bottom"
        Me.BordoLatoDw.Properties.CheckStyle = CType(resources.GetObject("resource.CheckStyle6"), DorleMex.XtraEditors.Controls.CheckStyles)
        Me.BordoLatoDw.Properties.NullStyle = CType(resources.GetObject("resource.NullStyle2"), DorleMex.XtraEditors.Controls.StyleIndeterminate)
        Me.BordoLatoDw.Properties.ReadOnly = CType(resources.GetObject("resource.ReadOnly2"), Boolean)
        Me.BordoLatoDw.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", CType(1023, DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.Color.WhiteSmoke, System.Drawing.SystemColors.WindowText)
        Me.BordoLatoDw.Properties.ValueChecked = resources.GetString("resource.ValueChecked2")
        Me.BordoLatoDw.Properties.ValueUnchecked = resources.GetString("resource.ValueUnchecked2")
        '
        'BordoLatoSx
        '
        resources.ApplyResources(Me.BordoLatoSx, "BordoLatoSx")
        Me.BordoLatoSx.Name = "BordoLatoSx"
        Me.BordoLatoSx.Properties.AllowGrayed = True
        Me.BordoLatoSx.Properties.BorderSides = CType(resources.GetObject("resource.BorderSides7"), DorleMex.XtraEditors.Controls.BorderSide)
        Me.BordoLatoSx.Properties.Caption = "Left"
        Me.BordoLatoSx.Properties.CheckStyle = CType(resources.GetObject("resource.CheckStyle7"), DorleMex.XtraEditors.Controls.CheckStyles)
        Me.BordoLatoSx.Properties.NullStyle = CType(resources.GetObject("resource.NullStyle3"), DorleMex.XtraEditors.Controls.StyleIndeterminate)
        Me.BordoLatoSx.Properties.ReadOnly = CType(resources.GetObject("resource.ReadOnly3"), Boolean)
        Me.BordoLatoSx.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", CType(1023, DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.Color.WhiteSmoke, System.Drawing.SystemColors.WindowText)
        Me.BordoLatoSx.Properties.ValueChecked = resources.GetString("resource.ValueChecked3")
        Me.BordoLatoSx.Properties.ValueUnchecked = resources.GetString("resource.ValueUnchecked3")
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'Stile
        '
        resources.ApplyResources(Me.Stile, "Stile")
        Me.Stile.Name = "Stile"
        Me.Stile.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.Stile.Properties.PopupWidth = CType(resources.GetObject("resource.PopupWidth2"), Integer)
        Me.Stile.Properties.ShowDropDown = CType(resources.GetObject("resource.ShowDropDown2"), DorleMex.XtraEditors.Controls.ShowDropDown)
        '
        'LStile
        '
        Me.LStile.BackColor = System.Drawing.Color.LightBlue
        Me.LStile.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.LStile, "LStile")
        Me.LStile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LStile.Name = "LStile"
        '
        'AppCambioRidDec
        '
        resources.ApplyResources(Me.AppCambioRidDec, "AppCambioRidDec")
        Me.AppCambioRidDec.Name = "AppCambioRidDec"
        Me.AppCambioRidDec.Properties.BorderSides = CType(resources.GetObject("resource.BorderSides8"), DorleMex.XtraEditors.Controls.BorderSide)
        Me.AppCambioRidDec.Properties.CheckStyle = CType(resources.GetObject("resource.CheckStyle8"), DorleMex.XtraEditors.Controls.CheckStyles)
        Me.AppCambioRidDec.Properties.DisabledBackColor = System.Drawing.Color.WhiteSmoke
        Me.AppCambioRidDec.Properties.LayerColor = System.Drawing.Color.WhiteSmoke
        Me.AppCambioRidDec.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", CType(1023, DorleMex.Utils.StyleOptions), True, False, False, DorleMex.Utils.HorzAlignment.Default, DorleMex.Utils.VertAlignment.Default, Nothing, System.Drawing.Color.WhiteSmoke, System.Drawing.SystemColors.WindowText)
        Me.AppCambioRidDec.Properties.ValueChecked = resources.GetString("resource.ValueChecked4")
        Me.AppCambioRidDec.Properties.ValueUnchecked = resources.GetString("resource.ValueUnchecked4")
        '
        'DescCol
        '
        resources.ApplyResources(Me.DescCol, "DescCol")
        Me.DescCol.Name = "DescCol"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.LightBlue
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Name = "Label1"
        '
        'NumeroDecimali
        '
        resources.ApplyResources(Me.NumeroDecimali, "NumeroDecimali")
        Me.NumeroDecimali.Name = "NumeroDecimali"
        Me.NumeroDecimali.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton)
        Me.NumeroDecimali.Properties.MaxValue = New Decimal(New Integer() {5, 0, 0, 0})
        Me.NumeroDecimali.Properties.MinValue = New Decimal(New Integer() {1, 0, 0, -2147483648})
        '
        'LAppCambioRidDec
        '
        Me.LAppCambioRidDec.BackColor = System.Drawing.Color.LightBlue
        Me.LAppCambioRidDec.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.LAppCambioRidDec, "LAppCambioRidDec")
        Me.LAppCambioRidDec.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LAppCambioRidDec.Name = "LAppCambioRidDec"
        '
        'FormulaCambio
        '
        resources.ApplyResources(Me.FormulaCambio, "FormulaCambio")
        Me.FormulaCambio.Name = "FormulaCambio"
        '
        'LFormulaCambio
        '
        Me.LFormulaCambio.BackColor = System.Drawing.Color.LightBlue
        Me.LFormulaCambio.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.LFormulaCambio, "LFormulaCambio")
        Me.LFormulaCambio.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LFormulaCambio.Name = "LFormulaCambio"
        '
        'FormulaControllo
        '
        resources.ApplyResources(Me.FormulaControllo, "FormulaControllo")
        Me.FormulaControllo.Name = "FormulaControllo"
        '
        'LFormulaControllo
        '
        Me.LFormulaControllo.BackColor = System.Drawing.Color.LightBlue
        Me.LFormulaControllo.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.LFormulaControllo, "LFormulaControllo")
        Me.LFormulaControllo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LFormulaControllo.Name = "LFormulaControllo"
        '
        'Formula
        '
        resources.ApplyResources(Me.Formula, "Formula")
        Me.Formula.Name = "Formula"
        '
        'LFormula
        '
        Me.LFormula.BackColor = System.Drawing.Color.LightBlue
        Me.LFormula.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.LFormula, "LFormula")
        Me.LFormula.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LFormula.Name = "LFormula"
        '
        'Valore2
        '
        resources.ApplyResources(Me.Valore2, "Valore2")
        Me.Valore2.Name = "Valore2"
        '
        'Valore1
        '
        resources.ApplyResources(Me.Valore1, "Valore1")
        Me.Valore1.Name = "Valore1"
        '
        'Contenuto
        '
        resources.ApplyResources(Me.Contenuto, "Contenuto")
        Me.Contenuto.Name = "Contenuto"
        Me.Contenuto.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton)
        '
        'LContenuto
        '
        Me.LContenuto.BackColor = System.Drawing.Color.LightBlue
        Me.LContenuto.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.LContenuto, "LContenuto")
        Me.LContenuto.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LContenuto.Name = "LContenuto"
        '
        'TipoContenuto
        '
        resources.ApplyResources(Me.TipoContenuto, "TipoContenuto")
        Me.TipoContenuto.Name = "TipoContenuto"
        Me.TipoContenuto.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.TipoContenuto.Properties.PopupWidth = CType(resources.GetObject("resource.PopupWidth3"), Integer)
        Me.TipoContenuto.Properties.ShowDropDown = CType(resources.GetObject("resource.ShowDropDown3"), DorleMex.XtraEditors.Controls.ShowDropDown)
        '
        'LTipoContenuto
        '
        Me.LTipoContenuto.BackColor = System.Drawing.Color.LightBlue
        Me.LTipoContenuto.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.LTipoContenuto, "LTipoContenuto")
        Me.LTipoContenuto.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LTipoContenuto.Name = "LTipoContenuto"
        '
        'PosCol
        '
        resources.ApplyResources(Me.PosCol, "PosCol")
        Me.PosCol.Name = "PosCol"
        '
        'PosRiga
        '
        resources.ApplyResources(Me.PosRiga, "PosRiga")
        Me.PosRiga.Name = "PosRiga"
        '
        'LRigaCol
        '
        Me.LRigaCol.BackColor = System.Drawing.Color.LightBlue
        Me.LRigaCol.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.LRigaCol, "LRigaCol")
        Me.LRigaCol.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LRigaCol.Name = "LRigaCol"
        '
        'Intestazione
        '
        Me.Intestazione.BackColor = System.Drawing.Color.DodgerBlue
        resources.ApplyResources(Me.Intestazione, "Intestazione")
        Me.Intestazione.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Intestazione.Name = "Intestazione"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.BackColor = System.Drawing.Color.LightBlue
        Me.Label7.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Name = "Label7"
        '
        'Bordo
        '
        resources.ApplyResources(Me.Bordo, "Bordo")
        Me.Bordo.Name = "Bordo"
        '
        'LocCmdToolBar
        '
        resources.ApplyResources(Me.LocCmdToolBar, "LocCmdToolBar")
        Me.LocCmdToolBar.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.ToolBarButton2, Me.PropRighe, Me.PropColonne, Me.ToolBarButton3, Me.ValorizzaTabelle, Me.ToolBarButton4, Me.CelleUnione})
        Me.LocCmdToolBar.ContextMenu = Me.ContextMenu1
        Me.LocCmdToolBar.ImageList = Me.ImageList2
        Me.LocCmdToolBar.Name = "LocCmdToolBar"
        '
        'ToolBarButton2
        '
        Me.ToolBarButton2.Name = "ToolBarButton2"
        Me.ToolBarButton2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'PropRighe
        '
        resources.ApplyResources(Me.PropRighe, "PropRighe")
        Me.PropRighe.Name = "PropRighe"
        '
        'PropColonne
        '
        resources.ApplyResources(Me.PropColonne, "PropColonne")
        Me.PropColonne.Name = "PropColonne"
        '
        'ToolBarButton3
        '
        Me.ToolBarButton3.Name = "ToolBarButton3"
        Me.ToolBarButton3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ValorizzaTabelle
        '
        Me.ValorizzaTabelle.DropDownMenu = Me.ContextMenu1
        resources.ApplyResources(Me.ValorizzaTabelle, "ValorizzaTabelle")
        Me.ValorizzaTabelle.Name = "ValorizzaTabelle"
        Me.ValorizzaTabelle.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        '
        'ContextMenu1
        '
        Me.ContextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem7, Me.MenuItem8})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        resources.ApplyResources(Me.MenuItem1, "MenuItem1")
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 1
        resources.ApplyResources(Me.MenuItem7, "MenuItem7")
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 2
        resources.ApplyResources(Me.MenuItem8, "MenuItem8")
        '
        'ToolBarButton4
        '
        Me.ToolBarButton4.Name = "ToolBarButton4"
        Me.ToolBarButton4.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'CelleUnione
        '
        resources.ApplyResources(Me.CelleUnione, "CelleUnione")
        Me.CelleUnione.Name = "CelleUnione"
        '
        'ImageList2
        '
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.White
        Me.ImageList2.Images.SetKeyName(0, "")
        Me.ImageList2.Images.SetKeyName(1, "")
        Me.ImageList2.Images.SetKeyName(2, "")
        Me.ImageList2.Images.SetKeyName(3, "")
        '
        'ContextMenu2
        '
        Me.ContextMenu2.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MIInsertRowBelow, Me.MIInsertRowAbove, Me.MenuItem4, Me.MIInsertColLeft, Me.MIInsertColRight, Me.MenuItem2, Me.MIDeleteRow, Me.MIDeleteColumn, Me.MenuItem5, Me.MenuItem3, Me.MenuItem6})
        '
        'MIInsertRowBelow
        '
        Me.MIInsertRowBelow.Index = 0
        resources.ApplyResources(Me.MIInsertRowBelow, "MIInsertRowBelow")
        '
        'MIInsertRowAbove
        '
        Me.MIInsertRowAbove.Index = 1
        resources.ApplyResources(Me.MIInsertRowAbove, "MIInsertRowAbove")
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 2
        resources.ApplyResources(Me.MenuItem4, "MenuItem4")
        '
        'MIInsertColLeft
        '
        Me.MIInsertColLeft.Index = 3
        resources.ApplyResources(Me.MIInsertColLeft, "MIInsertColLeft")
        '
        'MIInsertColRight
        '
        Me.MIInsertColRight.Index = 4
        resources.ApplyResources(Me.MIInsertColRight, "MIInsertColRight")
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 5
        resources.ApplyResources(Me.MenuItem2, "MenuItem2")
        '
        'MIDeleteRow
        '
        Me.MIDeleteRow.Index = 6
        resources.ApplyResources(Me.MIDeleteRow, "MIDeleteRow")
        '
        'MIDeleteColumn
        '
        Me.MIDeleteColumn.Index = 7
        resources.ApplyResources(Me.MIDeleteColumn, "MIDeleteColumn")
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 8
        resources.ApplyResources(Me.MenuItem5, "MenuItem5")
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 9
        resources.ApplyResources(Me.MenuItem3, "MenuItem3")
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 10
        resources.ApplyResources(Me.MenuItem6, "MenuItem6")
        '
        'TabelleCelle
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.TabellaCelle)
        Me.Controls.Add(Me.LocCmdToolBar)
        Me.Controls.Add(Me.VistaTabella)
        Me.Name = "TabelleCelle"
        Me.Controls.SetChildIndex(Me.VistaTabella, 0)
        Me.Controls.SetChildIndex(Me.LocCmdToolBar, 0)
        Me.Controls.SetChildIndex(Me.TabellaCelle, 0)
        Me.Controls.SetChildIndex(Me.FormStatusBar, 0)
        Me.Controls.SetChildIndex(Me.CmdToolBar, 0)
        Me.Controls.SetChildIndex(Me.ConfToolBar, 0)
        Me.Controls.SetChildIndex(Me.BottonPanel, 0)
        Me.Controls.SetChildIndex(Me.RicercaPanel, 0)
        Me.RicercaPanel.ResumeLayout(False)
        Me.BottonPanel.ResumeLayout(False)
        Me.VistaTabella.ResumeLayout(False)
        CType(Me.lueEvidenziaCelle, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkEvidenziaFormule, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CalcoloAutomatico, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SecondaDivisa, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PrimaDivisa, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MemoEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabellaCelle.ResumeLayout(False)
        CType(Me.Allineamento, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BordoLatoUp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BordoLatoDx, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BordoLatoDw, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BordoLatoSx, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Stile, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AppCambioRidDec, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DescCol, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumeroDecimali, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FormulaCambio, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FormulaControllo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Formula, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Valore2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Valore1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Contenuto, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TipoContenuto, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PosCol, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PosRiga, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Bordo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
