Namespace AppBase
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AppMain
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


    Friend WithEvents BarDockControl1 As DorleMex.XtraBars.BarDockControl
    Friend WithEvents BarDockControl2 As DorleMex.XtraBars.BarDockControl
    Friend WithEvents BarDockControl3 As DorleMex.XtraBars.BarDockControl
    Friend WithEvents BarDockControl4 As DorleMex.XtraBars.BarDockControl
    Friend WithEvents RepositoryPeriodoA As DorleMex.XtraEditors.Repository.RepositoryItemLookUpEdit
    Friend WithEvents RepositoryMeseA As DorleMex.XtraEditors.Repository.RepositoryItemLookUpEdit
    Friend WithEvents RepositoryPeriodoB As DorleMex.XtraEditors.Repository.RepositoryItemLookUpEdit
    Friend WithEvents RepositoryMeseB As DorleMex.XtraEditors.Repository.RepositoryItemLookUpEdit
    Friend WithEvents RepositoryPeriodoC As DorleMex.XtraEditors.Repository.RepositoryItemLookUpEdit
    Friend WithEvents RepositoryMeseC As DorleMex.XtraEditors.Repository.RepositoryItemLookUpEdit
    Friend WithEvents RepositoryPeriodoD As DorleMex.XtraEditors.Repository.RepositoryItemSpinEdit
    Friend WithEvents BarEditItem1 As DorleMex.XtraBars.BarEditItem
    Friend WithEvents RepositoryItemLookUpEdit1 As DorleMex.XtraEditors.Repository.RepositoryItemLookUpEdit
    Public WithEvents BarManager1 As DorleMex.XtraBars.BarManager
    Public WithEvents Holding As DorleMex.XtraBars.BarEditItem
    Public WithEvents Azienda As DorleMex.XtraBars.BarEditItem
    Public WithEvents RepositoryHolding As DorleMex.XtraEditors.Repository.RepositoryItemLookUpEdit
    Public WithEvents RepositoryAzienda As DorleMex.XtraEditors.Repository.RepositoryItemLookUpEdit
    Public WithEvents MeseA As DorleMex.XtraBars.BarEditItem
    Public WithEvents PeriodoB As DorleMex.XtraBars.BarEditItem
    Public WithEvents MeseB As DorleMex.XtraBars.BarEditItem
    Public WithEvents PeriodoC As DorleMex.XtraBars.BarEditItem
    Public WithEvents MeseC As DorleMex.XtraBars.BarEditItem
    Public WithEvents PeriodoA As DorleMex.XtraBars.BarEditItem
    Public WithEvents BarSubItem1 As DorleMex.XtraBars.BarSubItem
    Public WithEvents BarButtonItem1 As DorleMex.XtraBars.BarButtonItem
    Public WithEvents BarButtonItem2 As DorleMex.XtraBars.BarButtonItem
    Public WithEvents BarButtonItem4 As DorleMex.XtraBars.BarButtonItem
    Public WithEvents BarButtonItem3 As DorleMex.XtraBars.BarButtonItem
    Public WithEvents BarSubItem3 As DorleMex.XtraBars.BarSubItem
    Public WithEvents BarButtonItem5 As DorleMex.XtraBars.BarButtonItem
    Public WithEvents BarButtonItem6 As DorleMex.XtraBars.BarButtonItem
    Public WithEvents BarSubItem4 As DorleMex.XtraBars.BarSubItem
    Public WithEvents PersistentRepository1 As DorleMex.XtraEditors.Repository.PersistentRepository
    Public WithEvents BarButtonItem8 As DorleMex.XtraBars.BarButtonItem
    Public WithEvents BarButtonItem7 As DorleMex.XtraBars.BarButtonItem
    Public WithEvents BarButtonItem9 As DorleMex.XtraBars.BarButtonItem
    Public WithEvents NewBilancio As DorleMex.XtraBars.BarButtonItem
    Public WithEvents Bilancio As DorleMex.XtraBars.BarSubItem
    Public WithEvents BarButtonItem11 As DorleMex.XtraBars.BarButtonItem
    Public WithEvents BarButtonItem12 As DorleMex.XtraBars.BarButtonItem
    Public WithEvents BarButtonItem13 As DorleMex.XtraBars.BarButtonItem
    Public WithEvents Stili As DorleMex.XtraBars.BarButtonItem
    Public WithEvents BarButtonItem10 As DorleMex.XtraBars.BarButtonItem
    Public WithEvents BarSubItem2 As DorleMex.XtraBars.BarSubItem
    Public WithEvents BarButtonItem14 As DorleMex.XtraBars.BarButtonItem
    Public WithEvents BarButtonItem15 As DorleMex.XtraBars.BarButtonItem
    Public WithEvents BarButtonItem16 As DorleMex.XtraBars.BarButtonItem
    Public WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents BarButtonItem17 As DorleMex.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem18 As DorleMex.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem19 As DorleMex.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem20 As DorleMex.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem21 As DorleMex.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem22 As DorleMex.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem23 As DorleMex.XtraBars.BarButtonItem
    Public WithEvents BarButtonItem104 As DorleMex.XtraBars.BarButtonItem
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(AppMain))
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.BarManager1 = New DorleMex.XtraBars.BarManager()
        Me.BarDockControl1 = New DorleMex.XtraBars.BarDockControl()
        Me.BarDockControl2 = New DorleMex.XtraBars.BarDockControl()
        Me.BarDockControl3 = New DorleMex.XtraBars.BarDockControl()
        Me.BarDockControl4 = New DorleMex.XtraBars.BarDockControl()
        Me.PersistentRepository1 = New DorleMex.XtraEditors.Repository.PersistentRepository()
        Me.components.Add(Me.BarManager1)
        Me.components.Add(Me.PersistentRepository1)
        Me.RepositoryPeriodoA = New DorleMex.XtraEditors.Repository.RepositoryItemLookUpEdit()
        Me.RepositoryMeseA = New DorleMex.XtraEditors.Repository.RepositoryItemLookUpEdit()
        Me.RepositoryPeriodoB = New DorleMex.XtraEditors.Repository.RepositoryItemLookUpEdit()
        Me.RepositoryMeseB = New DorleMex.XtraEditors.Repository.RepositoryItemLookUpEdit()
        Me.RepositoryPeriodoC = New DorleMex.XtraEditors.Repository.RepositoryItemLookUpEdit()
        Me.RepositoryMeseC = New DorleMex.XtraEditors.Repository.RepositoryItemLookUpEdit()
        Me.RepositoryHolding = New DorleMex.XtraEditors.Repository.RepositoryItemLookUpEdit()
        Me.RepositoryAzienda = New DorleMex.XtraEditors.Repository.RepositoryItemLookUpEdit()
        Me.RepositoryPeriodoD = New DorleMex.XtraEditors.Repository.RepositoryItemSpinEdit()
        Me.RepositoryItemLookUpEdit1 = New DorleMex.XtraEditors.Repository.RepositoryItemLookUpEdit()
        Me.BarSubItem1 = New DorleMex.XtraBars.BarSubItem()
        Me.BarButtonItem6 = New DorleMex.XtraBars.BarButtonItem()
        Me.BarButtonItem1 = New DorleMex.XtraBars.BarButtonItem()
        Me.BarButtonItem2 = New DorleMex.XtraBars.BarButtonItem()
        Me.BarButtonItem4 = New DorleMex.XtraBars.BarButtonItem()
        Me.BarButtonItem15 = New DorleMex.XtraBars.BarButtonItem()
        Me.BarButtonItem16 = New DorleMex.XtraBars.BarButtonItem()
        Me.BarButtonItem8 = New DorleMex.XtraBars.BarButtonItem()
        Me.BarButtonItem5 = New DorleMex.XtraBars.BarButtonItem()
        Me.BarButtonItem13 = New DorleMex.XtraBars.BarButtonItem()
        Me.BarButtonItem3 = New DorleMex.XtraBars.BarButtonItem()
        Me.BarSubItem3 = New DorleMex.XtraBars.BarSubItem()
        Me.Bilancio = New DorleMex.XtraBars.BarSubItem()
        Me.BarSubItem2 = New DorleMex.XtraBars.BarSubItem()
        Me.BarSubItem4 = New DorleMex.XtraBars.BarSubItem()
        Me.BarButtonItem7 = New DorleMex.XtraBars.BarButtonItem()
        Me.PeriodoA = New DorleMex.XtraBars.BarEditItem()
        Me.MeseA = New DorleMex.XtraBars.BarEditItem()
        Me.PeriodoB = New DorleMex.XtraBars.BarEditItem()
        Me.MeseB = New DorleMex.XtraBars.BarEditItem()
        Me.PeriodoC = New DorleMex.XtraBars.BarEditItem()
        Me.MeseC = New DorleMex.XtraBars.BarEditItem()
        Me.Holding = New DorleMex.XtraBars.BarEditItem()
        Me.Azienda = New DorleMex.XtraBars.BarEditItem()
        Me.NewBilancio = New DorleMex.XtraBars.BarButtonItem()
        Me.BarButtonItem9 = New DorleMex.XtraBars.BarButtonItem()
        Me.BarButtonItem11 = New DorleMex.XtraBars.BarButtonItem()
        Me.BarButtonItem12 = New DorleMex.XtraBars.BarButtonItem()
        Me.Stili = New DorleMex.XtraBars.BarButtonItem()
        Me.BarButtonItem10 = New DorleMex.XtraBars.BarButtonItem()
        Me.BarButtonItem14 = New DorleMex.XtraBars.BarButtonItem()
        Me.BarEditItem1 = New DorleMex.XtraBars.BarEditItem()
        Me.BarButtonItem17 = New DorleMex.XtraBars.BarButtonItem()
        Me.BarButtonItem18 = New DorleMex.XtraBars.BarButtonItem()
        Me.BarButtonItem19 = New DorleMex.XtraBars.BarButtonItem()
        Me.BarButtonItem20 = New DorleMex.XtraBars.BarButtonItem()
        Me.BarButtonItem21 = New DorleMex.XtraBars.BarButtonItem()
        Me.BarButtonItem22 = New DorleMex.XtraBars.BarButtonItem()
        Me.BarButtonItem23 = New DorleMex.XtraBars.BarButtonItem()
        Me.BarButtonItem104 = New DorleMex.XtraBars.BarButtonItem()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryPeriodoA, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryMeseA, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryPeriodoB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryMeseB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryPeriodoC, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryMeseC, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryHolding, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryAzienda, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryPeriodoD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemLookUpEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(25, 25)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.White
        '
        'BarManager1
        '
        Me.BarManager1.AllowCustomization = False
        Me.BarManager1.Bars.AddRange(New DorleMex.XtraBars.Bar() {New DorleMex.XtraBars.Bar(Me.BarManager1, "MainMenu", DorleMex.XtraBars.BarDockStyle.Top, CType(54, DorleMex.XtraBars.BarOptionFlags), New System.Drawing.Rectangle(0, 0, 29, 21), New DorleMex.XtraBars.LinksInfo(New Object(-1) {}), New System.Drawing.Point(0, 0), 0, CType(31, DorleMex.XtraBars.BarCanDockStyle), System.Drawing.Color.Empty, -1, -1), New DorleMex.XtraBars.Bar(Me.BarManager1, "StatusBar", DorleMex.XtraBars.BarDockStyle.Bottom, CType(16, DorleMex.XtraBars.BarOptionFlags), New System.Drawing.Rectangle(0, 0, 29, 21), New DorleMex.XtraBars.LinksInfo(New Object(-1) {}), New System.Drawing.Point(0, 0), 0, CType(31, DorleMex.XtraBars.BarCanDockStyle), System.Drawing.Color.Empty, -1, -1)})
        Me.BarManager1.Categories.Add("Main Menu")
        Me.BarManager1.Categories.Add("File")
        Me.BarManager1.Categories.Add("Modifica")
        Me.BarManager1.Categories.Add("Info")
        Me.BarManager1.Categories.Add("Periodi")
        Me.BarManager1.Categories.Add("Società")
        Me.BarManager1.Categories.Add("Bilancio")
        Me.BarManager1.Categories.Add("Impostazioni")
        Me.BarManager1.DockControls.Add(Me.BarDockControl1)
        Me.BarManager1.DockControls.Add(Me.BarDockControl2)
        Me.BarManager1.DockControls.Add(Me.BarDockControl3)
        Me.BarManager1.DockControls.Add(Me.BarDockControl4)
        Me.BarManager1.DockingEnabled = True
        Me.BarManager1.EditorsRepository = Me.PersistentRepository1
        Me.BarManager1.Form = Me
        Me.BarManager1.Images = Me.ImageList1
        Me.BarManager1.Items.AddRange(New DorleMex.XtraBars.BarItem() {Me.BarSubItem1, Me.BarButtonItem6, Me.BarButtonItem15, Me.BarButtonItem16, Me.BarButtonItem17, Me.BarButtonItem18, Me.BarButtonItem19, Me.BarButtonItem20, Me.BarButtonItem21, Me.BarButtonItem22, Me.BarButtonItem23, Me.BarButtonItem1, Me.BarButtonItem2, Me.BarButtonItem4, Me.BarButtonItem8, Me.BarButtonItem5, Me.BarButtonItem13, Me.BarButtonItem3, Me.BarSubItem3, Me.Bilancio, Me.BarSubItem2, Me.BarSubItem4, Me.BarButtonItem7, Me.PeriodoA, Me.MeseA, Me.PeriodoB, Me.MeseB, Me.PeriodoC, Me.MeseC, Me.Holding, Me.Azienda, Me.NewBilancio, Me.BarButtonItem9, Me.BarButtonItem11, Me.BarButtonItem12, Me.Stili, Me.BarButtonItem10, Me.BarButtonItem14, Me.BarButtonItem104})
        Me.BarManager1.ItemsFont = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World)
        Me.BarManager1.MaxItemId = 105
        '
        'BarDockControl3
        '
        Me.BarDockControl3.BackColor = System.Drawing.SystemColors.Control
        '
        'PersistentRepository1
        '
        Me.PersistentRepository1.Items.AddRange(New DorleMex.XtraEditors.Repository.RepositoryItem() {Me.RepositoryPeriodoA, Me.RepositoryMeseA, Me.RepositoryPeriodoB, Me.RepositoryMeseB, Me.RepositoryPeriodoC, Me.RepositoryMeseC, Me.RepositoryHolding, Me.RepositoryAzienda, Me.RepositoryPeriodoD, Me.RepositoryItemLookUpEdit1})
        '
        'RepositoryPeriodoA
        '
        Me.RepositoryPeriodoA.Name = "RepositoryPeriodoA"
        Me.RepositoryPeriodoA.Properties.AllowFocused = False
        Me.RepositoryPeriodoA.Properties.BorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.RepositoryPeriodoA.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(CType(-5, DorleMex.XtraEditors.Controls.ButtonPredefines)))
        Me.RepositoryPeriodoA.Properties.ButtonsBorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.RepositoryPeriodoA.Properties.NullString = ""
        '
        'RepositoryMeseA
        '
        Me.RepositoryMeseA.Name = "RepositoryMeseA"
        Me.RepositoryMeseA.Properties.AllowFocused = False
        Me.RepositoryMeseA.Properties.BorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.RepositoryMeseA.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(CType(-5, DorleMex.XtraEditors.Controls.ButtonPredefines)))
        Me.RepositoryMeseA.Properties.ButtonsBorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.RepositoryMeseA.Properties.NullString = ""
        '
        'RepositoryPeriodoB
        '
        Me.RepositoryPeriodoB.Name = "RepositoryPeriodoB"
        Me.RepositoryPeriodoB.Properties.AllowFocused = False
        Me.RepositoryPeriodoB.Properties.BorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.RepositoryPeriodoB.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(CType(-5, DorleMex.XtraEditors.Controls.ButtonPredefines)))
        Me.RepositoryPeriodoB.Properties.ButtonsBorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.RepositoryPeriodoB.Properties.NullString = ""
        '
        'RepositoryMeseB
        '
        Me.RepositoryMeseB.Name = "RepositoryMeseB"
        Me.RepositoryMeseB.Properties.AllowFocused = False
        Me.RepositoryMeseB.Properties.BorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.RepositoryMeseB.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(CType(-5, DorleMex.XtraEditors.Controls.ButtonPredefines)))
        Me.RepositoryMeseB.Properties.ButtonsBorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.RepositoryMeseB.Properties.NullString = ""
        '
        'RepositoryPeriodoC
        '
        Me.RepositoryPeriodoC.Name = "RepositoryPeriodoC"
        Me.RepositoryPeriodoC.Properties.AllowFocused = False
        Me.RepositoryPeriodoC.Properties.BorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.RepositoryPeriodoC.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(CType(-5, DorleMex.XtraEditors.Controls.ButtonPredefines)))
        Me.RepositoryPeriodoC.Properties.ButtonsBorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.RepositoryPeriodoC.Properties.NullString = ""
        '
        'RepositoryMeseC
        '
        Me.RepositoryMeseC.Name = "RepositoryMeseC"
        Me.RepositoryMeseC.Properties.AllowFocused = False
        Me.RepositoryMeseC.Properties.BorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.RepositoryMeseC.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(CType(-5, DorleMex.XtraEditors.Controls.ButtonPredefines)))
        Me.RepositoryMeseC.Properties.ButtonsBorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.RepositoryMeseC.Properties.NullString = ""
        '
        'RepositoryHolding
        '
        Me.RepositoryHolding.Name = "RepositoryHolding"
        Me.RepositoryHolding.Properties.AllowFocused = False
        Me.RepositoryHolding.Properties.BorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.RepositoryHolding.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(CType(-5, DorleMex.XtraEditors.Controls.ButtonPredefines)))
        Me.RepositoryHolding.Properties.ButtonsBorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.RepositoryHolding.Properties.NullString = ""
        Me.RepositoryHolding.Properties.PopupControlsBorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.Style3D
        Me.RepositoryHolding.Properties.PopupWidth = 300
        '
        'RepositoryAzienda
        '
        Me.RepositoryAzienda.Name = "RepositoryAzienda"
        Me.RepositoryAzienda.Properties.AllowFocused = False
        Me.RepositoryAzienda.Properties.BorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.RepositoryAzienda.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(CType(-5, DorleMex.XtraEditors.Controls.ButtonPredefines)))
        Me.RepositoryAzienda.Properties.ButtonsBorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.RepositoryAzienda.Properties.NullString = ""
        Me.RepositoryAzienda.Properties.PopupControlsBorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.Style3D
        Me.RepositoryAzienda.Properties.PopupWidth = 300
        '
        'RepositoryPeriodoD
        '
        Me.RepositoryPeriodoD.Name = "RepositoryPeriodoD"
        Me.RepositoryPeriodoD.Properties.AllowFocused = False
        Me.RepositoryPeriodoD.Properties.BorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.RepositoryPeriodoD.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton())
        Me.RepositoryPeriodoD.Properties.ButtonsBorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.RepositoryPeriodoD.Properties.MaxValue = New Decimal(New Integer() {2028, 0, 0, 0})
        Me.RepositoryPeriodoD.Properties.MinValue = New Decimal(New Integer() {1988, 0, 0, 0})
        Me.RepositoryPeriodoD.Properties.UseCtrlIncrement = True
        '
        'RepositoryItemLookUpEdit1
        '
        Me.RepositoryItemLookUpEdit1.Name = "RepositoryItemLookUpEdit1"
        Me.RepositoryItemLookUpEdit1.Properties.AllowFocused = False
        Me.RepositoryItemLookUpEdit1.Properties.BorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.RepositoryItemLookUpEdit1.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(CType(-5, DorleMex.XtraEditors.Controls.ButtonPredefines)))
        Me.RepositoryItemLookUpEdit1.Properties.ButtonsBorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.UltraFlat
        '
        'BarSubItem1
        '
        Me.BarSubItem1.Caption = "File"
        Me.BarSubItem1.Id = 8
        Me.BarSubItem1.LinksPersistInfo = New DorleMex.XtraBars.LinksInfo(New Object() {New DorleMex.XtraBars.LinkPersistInfo(Me.BarButtonItem6), New DorleMex.XtraBars.LinkPersistInfo(Me.BarButtonItem1), New DorleMex.XtraBars.LinkPersistInfo(Me.BarButtonItem2), New DorleMex.XtraBars.LinkPersistInfo(Me.BarButtonItem104), New DorleMex.XtraBars.LinkPersistInfo(Me.BarButtonItem4)})
        Me.BarSubItem1.Name = "BarSubItem1"
        Me.BarSubItem1.PaintStyle = DorleMex.XtraBars.BarItemPaintStyle.Caption
        '
        'BarButtonItem6
        '
        Me.BarButtonItem6.Caption = "Configurazione"
        Me.BarButtonItem6.CategoryIndex = 1
        Me.BarButtonItem6.Id = 20
        Me.BarButtonItem6.Name = "BarButtonItem6"
        '
        'BarButtonItem1
        '
        Me.BarButtonItem1.Caption = "Importa Tabelle"
        Me.BarButtonItem1.CategoryIndex = 1
        Me.BarButtonItem1.Id = 10
        Me.BarButtonItem1.Name = "BarButtonItem1"
        '
        'BarButtonItem2
        '
        Me.BarButtonItem2.Caption = "Esporta Tabelle"
        Me.BarButtonItem2.CategoryIndex = 1
        Me.BarButtonItem2.Hint = "Close"
        Me.BarButtonItem2.Id = 11
        Me.BarButtonItem2.Name = "BarButtonItem2"
        '
        'BarButtonItem4
        '
        Me.BarButtonItem4.Caption = "Uscita"
        Me.BarButtonItem4.CategoryIndex = 1
        Me.BarButtonItem4.Id = 13
        Me.BarButtonItem4.Name = "BarButtonItem4"
        '
        'BarButtonItem15
        '
        Me.BarButtonItem15.Caption = "Creazione Archivi Base"
        Me.BarButtonItem15.CategoryIndex = 1
        Me.BarButtonItem15.Id = 94
        Me.BarButtonItem15.Name = "BarButtonItem15"
        '
        'BarButtonItem104
        '
        Me.BarButtonItem104.Caption = "Genera Documenti"
        Me.BarButtonItem104.CategoryIndex = 1
        Me.BarButtonItem104.Id = 104
        Me.BarButtonItem104.Name = "BarButtonItem104"
        '
        'BarButtonItem16
        '
        Me.BarButtonItem16.Caption = "Backup Database"
        Me.BarButtonItem16.CategoryIndex = 1
        Me.BarButtonItem16.Id = 95
        Me.BarButtonItem16.Name = "BarButtonItem16"
        '
        'BarButtonItem8
        '
        Me.BarButtonItem8.Caption = "Anagrafica"
        Me.BarButtonItem8.CategoryIndex = 2
        Me.BarButtonItem8.Id = 41
        Me.BarButtonItem8.Name = "BarButtonItem8"
        '
        'BarButtonItem5
        '
        Me.BarButtonItem5.Caption = "Divise"
        Me.BarButtonItem5.CategoryIndex = 2
        Me.BarButtonItem5.Id = 19
        Me.BarButtonItem5.Name = "BarButtonItem5"
        '
        'BarButtonItem13
        '
        Me.BarButtonItem13.Caption = "Cambi"
        Me.BarButtonItem13.CategoryIndex = 2
        Me.BarButtonItem13.Id = 81
        Me.BarButtonItem13.Name = "BarButtonItem13"
        '
        'BarButtonItem3
        '
        Me.BarButtonItem3.Caption = "Parametri Bilancio"
        Me.BarButtonItem3.CategoryIndex = 2
        Me.BarButtonItem3.Id = 15
        Me.BarButtonItem3.Name = "BarButtonItem3"
        '
        'BarSubItem3
        '
        Me.BarSubItem3.Caption = "Modifica"
        Me.BarSubItem3.Id = 18
        Me.BarSubItem3.LinksPersistInfo = New DorleMex.XtraBars.LinksInfo(New Object() {New DorleMex.XtraBars.LinkPersistInfo(Me.BarButtonItem5), New DorleMex.XtraBars.LinkPersistInfo(Me.BarButtonItem3)})
        Me.BarSubItem3.Name = "BarSubItem3"
        '
        'Bilancio
        '
        Me.Bilancio.Caption = "Bilancio"
        Me.Bilancio.Id = 77
        Me.Bilancio.LinksPersistInfo = New DorleMex.XtraBars.LinksInfo(New Object(-1) {})
        Me.Bilancio.Name = "Bilancio"
        '
        'BarSubItem2
        '
        Me.BarSubItem2.Caption = "Impostazioni"
        Me.BarSubItem2.Id = 92
        Me.BarSubItem2.LinksPersistInfo = New DorleMex.XtraBars.LinksInfo(New Object(-1) {})
        Me.BarSubItem2.Name = "BarSubItem2"
        '
        'BarSubItem4
        '
        Me.BarSubItem4.Caption = "?"
        Me.BarSubItem4.Id = 26
        Me.BarSubItem4.LinksPersistInfo = New DorleMex.XtraBars.LinksInfo(New Object() {New DorleMex.XtraBars.LinkPersistInfo(Me.BarButtonItem7)})
        Me.BarSubItem4.Name = "BarSubItem4"
        '
        'BarButtonItem7
        '
        Me.BarButtonItem7.Caption = "Informazioni"
        Me.BarButtonItem7.CategoryIndex = 3
        Me.BarButtonItem7.Id = 42
        Me.BarButtonItem7.Name = "BarButtonItem7"
        '
        'PeriodoA
        '
        Me.PeriodoA.Caption = "Periodo A"
        Me.PeriodoA.CategoryIndex = 4
        Me.PeriodoA.Edit = Me.RepositoryPeriodoA
        Me.PeriodoA.EditValue = Nothing
        Me.PeriodoA.Id = 88
        Me.PeriodoA.Name = "PeriodoA"
        Me.PeriodoA.PaintStyle = DorleMex.XtraBars.BarItemPaintStyle.Caption
        '
        'MeseA
        '
        Me.MeseA.Caption = "Mese Corrente"
        Me.MeseA.CategoryIndex = 4
        Me.MeseA.Edit = Me.RepositoryMeseA
        Me.MeseA.EditValue = Nothing
        Me.MeseA.Id = 61
        Me.MeseA.Name = "MeseA"
        '
        'PeriodoB
        '
        Me.PeriodoB.Caption = "Periodo B"
        Me.PeriodoB.CategoryIndex = 4
        Me.PeriodoB.Edit = Me.RepositoryPeriodoB
        Me.PeriodoB.EditValue = Nothing
        Me.PeriodoB.Id = 62
        Me.PeriodoB.Name = "PeriodoB"
        Me.PeriodoB.PaintStyle = DorleMex.XtraBars.BarItemPaintStyle.Caption
        '
        'MeseB
        '
        Me.MeseB.Caption = "Mese B"
        Me.MeseB.CategoryIndex = 4
        Me.MeseB.Edit = Me.RepositoryMeseB
        Me.MeseB.EditValue = Nothing
        Me.MeseB.Id = 63
        Me.MeseB.Name = "MeseB"
        '
        'PeriodoC
        '
        Me.PeriodoC.Caption = "Periodo C"
        Me.PeriodoC.CategoryIndex = 4
        Me.PeriodoC.Edit = Me.RepositoryPeriodoC
        Me.PeriodoC.EditValue = Nothing
        Me.PeriodoC.Id = 64
        Me.PeriodoC.Name = "PeriodoC"
        Me.PeriodoC.PaintStyle = DorleMex.XtraBars.BarItemPaintStyle.Caption
        '
        'MeseC
        '
        Me.MeseC.Caption = "Mese C"
        Me.MeseC.CategoryIndex = 4
        Me.MeseC.Edit = Me.RepositoryMeseC
        Me.MeseC.EditValue = Nothing
        Me.MeseC.Id = 65
        Me.MeseC.Name = "MeseC"
        '
        'Holding
        '
        Me.Holding.Caption = "Holding"
        Me.Holding.CategoryIndex = 5
        Me.Holding.Edit = Me.RepositoryHolding
        Me.Holding.EditValue = Nothing
        Me.Holding.Id = 66
        Me.Holding.Name = "Holding"
        Me.Holding.PaintStyle = DorleMex.XtraBars.BarItemPaintStyle.Caption
        '
        'Azienda
        '
        Me.Azienda.Caption = "Società"
        Me.Azienda.CategoryIndex = 5
        Me.Azienda.Edit = Me.RepositoryAzienda
        Me.Azienda.EditValue = Nothing
        Me.Azienda.Id = 67
        Me.Azienda.Name = "Azienda"
        Me.Azienda.PaintStyle = DorleMex.XtraBars.BarItemPaintStyle.Caption
        '
        'NewBilancio
        '
        Me.NewBilancio.Caption = "Bilancio Società"
        Me.NewBilancio.CategoryIndex = 6
        Me.NewBilancio.Id = 75
        Me.NewBilancio.Name = "NewBilancio"
        '
        'BarButtonItem9
        '
        Me.BarButtonItem9.Caption = "Tracciati"
        Me.BarButtonItem9.CategoryIndex = 2
        Me.BarButtonItem9.Id = 72
        Me.BarButtonItem9.Name = "BarButtonItem9"
        '
        'BarButtonItem11
        '
        Me.BarButtonItem11.Caption = "Strutture"
        Me.BarButtonItem11.CategoryIndex = 2
        Me.BarButtonItem11.Id = 78
        Me.BarButtonItem11.Name = "BarButtonItem11"
        '
        'BarButtonItem12
        '
        Me.BarButtonItem12.Caption = "Bilancio Rettificato"
        Me.BarButtonItem12.CategoryIndex = 6
        Me.BarButtonItem12.Id = 80
        Me.BarButtonItem12.Name = "BarButtonItem12"
        '
        'Stili
        '
        Me.Stili.Caption = "Stili"
        Me.Stili.CategoryIndex = 2
        Me.Stili.Id = 86
        Me.Stili.Name = "Stili"
        '
        'BarButtonItem10
        '
        Me.BarButtonItem10.Caption = "Utenti"
        Me.BarButtonItem10.CategoryIndex = 7
        Me.BarButtonItem10.Id = 90
        Me.BarButtonItem10.Name = "BarButtonItem10"
        '
        'BarButtonItem14
        '
        Me.BarButtonItem14.Caption = "Periodi"
        Me.BarButtonItem14.CategoryIndex = 7
        Me.BarButtonItem14.Id = 93
        Me.BarButtonItem14.Name = "BarButtonItem14"
        '
        'BarEditItem1
        '
        Me.BarEditItem1.Caption = "Periodo B"
        Me.BarEditItem1.CategoryIndex = 4
        Me.BarEditItem1.Edit = Me.RepositoryPeriodoB
        Me.BarEditItem1.EditValue = Nothing
        Me.BarEditItem1.Id = 62
        Me.BarEditItem1.Name = "BarEditItem1"
        Me.BarEditItem1.PaintStyle = DorleMex.XtraBars.BarItemPaintStyle.Caption
        '
        'BarButtonItem17
        '
        Me.BarButtonItem17.Caption = "Importa Dati"
        Me.BarButtonItem17.CategoryIndex = 1
        Me.BarButtonItem17.Id = 96
        Me.BarButtonItem17.Name = "BarButtonItem17"
        '
        'BarButtonItem18
        '
        Me.BarButtonItem18.Caption = "Holding"
        Me.BarButtonItem18.CategoryIndex = 2
        Me.BarButtonItem18.Id = 97
        Me.BarButtonItem18.Name = "BarButtonItem18"
        '
        'BarButtonItem19
        '
        Me.BarButtonItem19.Caption = "Riclassifiche"
        Me.BarButtonItem19.CategoryIndex = 2
        Me.BarButtonItem19.Id = 98
        Me.BarButtonItem19.Name = "BarButtonItem19"
        '
        'BarButtonItem20
        '
        Me.BarButtonItem20.Caption = "Esporta Info Holding"
        Me.BarButtonItem20.CategoryIndex = 2
        Me.BarButtonItem20.Id = 99
        Me.BarButtonItem20.Name = "BarButtonItem20"
        '
        'BarButtonItem21
        '
        Me.BarButtonItem21.Caption = "Bilancio Riclassificato"
        Me.BarButtonItem21.CategoryIndex = 6
        Me.BarButtonItem21.Id = 100
        Me.BarButtonItem21.Name = "BarButtonItem21"
        '
        'BarButtonItem22
        '
        Me.BarButtonItem22.Caption = "Bilancio Aggregato"
        Me.BarButtonItem22.CategoryIndex = 6
        Me.BarButtonItem22.Id = 102
        Me.BarButtonItem22.Name = "BarButtonItem22"
        '
        'BarButtonItem23
        '
        Me.BarButtonItem23.Caption = "Bilancio Consolidato"
        Me.BarButtonItem23.CategoryIndex = 6
        Me.BarButtonItem23.Id = 103
        Me.BarButtonItem23.Name = "BarButtonItem23"
        '
        'AppMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(784, 550)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.BarDockControl3, Me.BarDockControl4, Me.BarDockControl2, Me.BarDockControl1})
        Me.HelpButton = True
        Me.IsMdiContainer = True
        Me.Name = "AppMain"
        Me.Text = "Applicazione Base"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryPeriodoA, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryMeseA, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryPeriodoB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryMeseB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryPeriodoC, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryMeseC, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryHolding, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryAzienda, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryPeriodoD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemLookUpEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
