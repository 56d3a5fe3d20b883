Namespace AppBase
Partial Class frmNota
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Private components As System.ComponentModel.IContainer
    Friend WithEvents popupControlContainer1 As DorleMex.XtraBars.PopupControlContainer
    Friend WithEvents BarDockControl1 As DorleMex.XtraBars.BarDockControl
    Friend WithEvents BarDockControl2 As DorleMex.XtraBars.BarDockControl
    Friend WithEvents BarDockControl3 As DorleMex.XtraBars.BarDockControl
    Friend WithEvents BarDockControl4 As DorleMex.XtraBars.BarDockControl
    Protected WithEvents barManager1 As DorleMex.XtraBars.BarManager
    Friend WithEvents mFile As DorleMex.XtraBars.BarSubItem
    Friend WithEvents iOpen As DorleMex.XtraBars.BarButtonItem
    Friend WithEvents iSave As DorleMex.XtraBars.BarButtonItem
    Friend WithEvents iPrint As DorleMex.XtraBars.BarButtonItem
    Friend WithEvents iExit As DorleMex.XtraBars.BarButtonItem
    Friend WithEvents mEdit As DorleMex.XtraBars.BarSubItem
    Friend WithEvents iUndo As DorleMex.XtraBars.BarButtonItem
    Friend WithEvents iCut As DorleMex.XtraBars.BarButtonItem
    Friend WithEvents iCopy As DorleMex.XtraBars.BarButtonItem
    Friend WithEvents iPaste As DorleMex.XtraBars.BarButtonItem
    Friend WithEvents iClear As DorleMex.XtraBars.BarButtonItem
    Friend WithEvents iSelectAll As DorleMex.XtraBars.BarButtonItem
    Friend WithEvents iFind As DorleMex.XtraBars.BarButtonItem
    Friend WithEvents iReplace As DorleMex.XtraBars.BarButtonItem
    Friend WithEvents mFormat As DorleMex.XtraBars.BarSubItem
    Friend WithEvents iFont As DorleMex.XtraBars.BarButtonItem
    Friend WithEvents iFontColor As DorleMex.XtraBars.BarButtonItem
    Friend WithEvents iBullets As DorleMex.XtraBars.BarButtonItem
    Friend WithEvents iBold As DorleMex.XtraBars.BarButtonItem
    Friend WithEvents iItalic As DorleMex.XtraBars.BarButtonItem
    Friend WithEvents iUnderline As DorleMex.XtraBars.BarButtonItem
    Friend WithEvents iAlignLeft As DorleMex.XtraBars.BarButtonItem
    Friend WithEvents iCenter As DorleMex.XtraBars.BarButtonItem
    Friend WithEvents iAlignRight As DorleMex.XtraBars.BarButtonItem
    Friend WithEvents sPosition As DorleMex.XtraBars.BarStaticItem
    Friend WithEvents sModifier As DorleMex.XtraBars.BarStaticItem
    Friend WithEvents sDocName As DorleMex.XtraBars.BarStaticItem
    Friend WithEvents persistentRepository1 As DorleMex.XtraEditors.Repository.PersistentRepository
    Friend WithEvents popupMenu1 As DorleMex.XtraBars.PopupMenu
    Friend WithEvents imageList1 As System.Windows.Forms.ImageList
    Friend RepositoryItemSpinEdit1 As DorleMex.XtraEditors.Repository.RepositoryItemSpinEdit
    Friend WithEvents SaltoPagina As DorleMex.XtraBars.BarButtonItem
    Friend WithEvents Segnalibro As DorleMex.XtraBars.BarButtonItem
    Friend WithEvents Formula As DorleMex.XtraBars.BarButtonItem
    Friend WithEvents Tabella As DorleMex.XtraBars.BarButtonItem
    Protected WithEvents Inserisci As DorleMex.XtraBars.BarSubItem
    Friend WithEvents RepositoryItemLookUpEdit1 As DorleMex.XtraEditors.Repository.RepositoryItemLookUpEdit
    Friend WithEvents VaiSegnalibro As DorleMex.XtraBars.BarButtonItem
    Friend WithEvents SegnalibroSuccessivo As DorleMex.XtraBars.BarButtonItem
    Friend WithEvents GestioneCapitoli As DorleMex.XtraBars.BarButtonItem
    Friend WithEvents Segnalibri As DorleMex.XtraBars.BarSubItem
    Friend WithEvents RimuoviSegnalibri As DorleMex.XtraBars.BarButtonItem
    Friend WithEvents ElencoCapitoli As DorleMex.XtraBars.BarEditItem
    Friend WithEvents iProtected As DorleMex.XtraBars.BarButtonItem
    Friend WithEvents RimuoviTag As DorleMex.XtraBars.BarButtonItem
    Friend WithEvents Sezione As DorleMex.XtraBars.BarButtonItem
    Public WithEvents rtPad As AppComponents.EnhRichTextBox
    Protected WithEvents TabelleNota As DorleMex.XtraBars.BarButtonItem
    Friend WithEvents GeneraNota As DorleMex.XtraBars.BarButtonItem
    Friend WithEvents iAlignQJ As DorleMex.XtraBars.BarButtonItem
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmNota))
        Me.imageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.popupControlContainer1 = New DorleMex.XtraBars.PopupControlContainer()
        Me.barManager1 = New DorleMex.XtraBars.BarManager()
        Me.mFile = New DorleMex.XtraBars.BarSubItem()
        Me.iOpen = New DorleMex.XtraBars.BarButtonItem()
        Me.iSave = New DorleMex.XtraBars.BarButtonItem()
        Me.GeneraNota = New DorleMex.XtraBars.BarButtonItem()
        Me.iExit = New DorleMex.XtraBars.BarButtonItem()
        Me.mEdit = New DorleMex.XtraBars.BarSubItem()
        Me.iUndo = New DorleMex.XtraBars.BarButtonItem()
        Me.iCut = New DorleMex.XtraBars.BarButtonItem()
        Me.iCopy = New DorleMex.XtraBars.BarButtonItem()
        Me.iPaste = New DorleMex.XtraBars.BarButtonItem()
        Me.iClear = New DorleMex.XtraBars.BarButtonItem()
        Me.iSelectAll = New DorleMex.XtraBars.BarButtonItem()
        Me.iFind = New DorleMex.XtraBars.BarButtonItem()
        Me.iReplace = New DorleMex.XtraBars.BarButtonItem()
        Me.mFormat = New DorleMex.XtraBars.BarSubItem()
        Me.iFont = New DorleMex.XtraBars.BarButtonItem()
        Me.iFontColor = New DorleMex.XtraBars.BarButtonItem()
        Me.iBold = New DorleMex.XtraBars.BarButtonItem()
        Me.iItalic = New DorleMex.XtraBars.BarButtonItem()
        Me.iUnderline = New DorleMex.XtraBars.BarButtonItem()
        Me.iAlignLeft = New DorleMex.XtraBars.BarButtonItem()
        Me.iCenter = New DorleMex.XtraBars.BarButtonItem()
        Me.iAlignRight = New DorleMex.XtraBars.BarButtonItem()
        Me.iAlignQJ = New DorleMex.XtraBars.BarButtonItem()
        Me.iBullets = New DorleMex.XtraBars.BarButtonItem()
        Me.iProtected = New DorleMex.XtraBars.BarButtonItem()
        Me.Inserisci = New DorleMex.XtraBars.BarSubItem()
        Me.SaltoPagina = New DorleMex.XtraBars.BarButtonItem()
        Me.Sezione = New DorleMex.XtraBars.BarButtonItem()
        Me.Segnalibro = New DorleMex.XtraBars.BarButtonItem()
        Me.Tabella = New DorleMex.XtraBars.BarButtonItem()
        Me.Formula = New DorleMex.XtraBars.BarButtonItem()
        Me.Segnalibri = New DorleMex.XtraBars.BarSubItem()
        Me.VaiSegnalibro = New DorleMex.XtraBars.BarButtonItem()
        Me.SegnalibroSuccessivo = New DorleMex.XtraBars.BarButtonItem()
        Me.RimuoviSegnalibri = New DorleMex.XtraBars.BarButtonItem()
        Me.ElencoCapitoli = New DorleMex.XtraBars.BarEditItem()
        Me.RepositoryItemLookUpEdit1 = New DorleMex.XtraEditors.Repository.RepositoryItemLookUpEdit()
        Me.GestioneCapitoli = New DorleMex.XtraBars.BarButtonItem()
        Me.TabelleNota = New DorleMex.XtraBars.BarButtonItem()
        Me.sPosition = New DorleMex.XtraBars.BarStaticItem()
        Me.sModifier = New DorleMex.XtraBars.BarStaticItem()
        Me.sDocName = New DorleMex.XtraBars.BarStaticItem()
        Me.BarDockControl1 = New DorleMex.XtraBars.BarDockControl()
        Me.BarDockControl2 = New DorleMex.XtraBars.BarDockControl()
        Me.BarDockControl3 = New DorleMex.XtraBars.BarDockControl()
        Me.BarDockControl4 = New DorleMex.XtraBars.BarDockControl()
        Me.persistentRepository1 = New DorleMex.XtraEditors.Repository.PersistentRepository()
        Me.RepositoryItemSpinEdit1 = New DorleMex.XtraEditors.Repository.RepositoryItemSpinEdit()
        Me.iPrint = New DorleMex.XtraBars.BarButtonItem()
        Me.RimuoviTag = New DorleMex.XtraBars.BarButtonItem()
        Me.popupMenu1 = New DorleMex.XtraBars.PopupMenu()
        Me.rtPad = New AppComponents.EnhRichTextBox()
        CType(Me.barManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemLookUpEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemSpinEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.popupMenu1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'imageList1
        '
        Me.imageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit
        Me.imageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.imageList1.ImageStream = CType(resources.GetObject("imageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imageList1.TransparentColor = System.Drawing.Color.White
        '
        'popupControlContainer1
        '
        Me.popupControlContainer1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.popupControlContainer1.Location = New System.Drawing.Point(529, 163)
        Me.popupControlContainer1.Manager = Me.barManager1
        Me.popupControlContainer1.Name = "popupControlContainer1"
        Me.popupControlContainer1.Size = New System.Drawing.Size(44, 40)
        Me.popupControlContainer1.TabIndex = 8
        Me.popupControlContainer1.Visible = False
        '
        'barManager1
        '
        Me.barManager1.Bars.AddRange(New DorleMex.XtraBars.Bar() {New DorleMex.XtraBars.Bar(Me.barManager1, "MainMenu", DorleMex.XtraBars.BarDockStyle.Top, CType(62, DorleMex.XtraBars.BarOptionFlags), New System.Drawing.Rectangle(0, 0, 30, 22), New DorleMex.XtraBars.LinksInfo(New DorleMex.XtraBars.LinkPersistInfo() {New DorleMex.XtraBars.LinkPersistInfo(Me.mFile), New DorleMex.XtraBars.LinkPersistInfo(Me.mEdit), New DorleMex.XtraBars.LinkPersistInfo(Me.mFormat), New DorleMex.XtraBars.LinkPersistInfo(Me.Inserisci), New DorleMex.XtraBars.LinkPersistInfo(Me.Segnalibri)}), New System.Drawing.Point(0, 0), 0, CType(31, DorleMex.XtraBars.BarCanDockStyle), System.Drawing.Color.Empty, -1, -1), New DorleMex.XtraBars.Bar(Me.barManager1, "Format", DorleMex.XtraBars.BarDockStyle.Top, CType(88, DorleMex.XtraBars.BarOptionFlags), New System.Drawing.Rectangle(0, 0, 48, 26), New DorleMex.XtraBars.LinksInfo(New DorleMex.XtraBars.LinkPersistInfo() {New DorleMex.XtraBars.LinkPersistInfo(Me.iFont), New DorleMex.XtraBars.LinkPersistInfo(Me.iFontColor), New DorleMex.XtraBars.LinkPersistInfo(Me.iBold, True), New DorleMex.XtraBars.LinkPersistInfo(Me.iItalic), New DorleMex.XtraBars.LinkPersistInfo(Me.iUnderline), New DorleMex.XtraBars.LinkPersistInfo(Me.iCut, True), New DorleMex.XtraBars.LinkPersistInfo(Me.iCopy), New DorleMex.XtraBars.LinkPersistInfo(Me.iPaste), New DorleMex.XtraBars.LinkPersistInfo(Me.iUndo), New DorleMex.XtraBars.LinkPersistInfo(Me.iAlignLeft, True), New DorleMex.XtraBars.LinkPersistInfo(Me.iCenter), New DorleMex.XtraBars.LinkPersistInfo(Me.iAlignRight), New DorleMex.XtraBars.LinkPersistInfo(Me.iAlignQJ), New DorleMex.XtraBars.LinkPersistInfo(Me.iBullets, True), New DorleMex.XtraBars.LinkPersistInfo(178, Me.ElencoCapitoli), New DorleMex.XtraBars.LinkPersistInfo(Me.GestioneCapitoli), New DorleMex.XtraBars.LinkPersistInfo(Me.TabelleNota)}), New System.Drawing.Point(1, 0), 0, CType(31, DorleMex.XtraBars.BarCanDockStyle), System.Drawing.Color.Empty, -1, -1), New DorleMex.XtraBars.Bar(Me.barManager1, "StatusBar", DorleMex.XtraBars.BarDockStyle.Bottom, CType(56, DorleMex.XtraBars.BarOptionFlags), New System.Drawing.Rectangle(86, 499, 48, 26), New DorleMex.XtraBars.LinksInfo(New DorleMex.XtraBars.LinkPersistInfo() {New DorleMex.XtraBars.LinkPersistInfo(Me.sPosition), New DorleMex.XtraBars.LinkPersistInfo(Me.sModifier), New DorleMex.XtraBars.LinkPersistInfo(Me.sDocName)}), New System.Drawing.Point(0, 0), 0, CType(31, DorleMex.XtraBars.BarCanDockStyle), System.Drawing.Color.Empty, -1, -1)})
        Me.barManager1.Categories.Add("File")
        Me.barManager1.Categories.Add("Edit")
        Me.barManager1.Categories.Add("Format")
        Me.barManager1.Categories.Add("Status")
        Me.barManager1.Categories.Add("Built-in Menus")
        Me.barManager1.Categories.Add("Inserisci")
        Me.barManager1.Categories.Add("Segnalibro")
        Me.barManager1.Categories.Add("MenuCapitoli")
        Me.barManager1.DockControls.Add(Me.BarDockControl1)
        Me.barManager1.DockControls.Add(Me.BarDockControl2)
        Me.barManager1.DockControls.Add(Me.BarDockControl3)
        Me.barManager1.DockControls.Add(Me.BarDockControl4)
        Me.barManager1.DockingEnabled = True
        Me.barManager1.EditorsRepository = Me.persistentRepository1
        Me.barManager1.Form = Me
        Me.barManager1.Images = Me.imageList1
        Me.barManager1.Items.AddRange(New DorleMex.XtraBars.BarItem() {Me.iOpen, Me.iSave, Me.GeneraNota, Me.iPrint, Me.iExit, Me.mFile, Me.iUndo, Me.iCut, Me.iCopy, Me.iPaste, Me.iClear, Me.iSelectAll, Me.iFind, Me.iReplace, Me.mEdit, Me.iFont, Me.iFontColor, Me.mFormat, Me.iBold, Me.iItalic, Me.iUnderline, Me.iAlignLeft, Me.iCenter, Me.iAlignRight, Me.iAlignQJ, Me.iProtected, Me.iBullets, Me.sPosition, Me.sModifier, Me.sDocName, Me.SaltoPagina, Me.Segnalibro, Me.Sezione, Me.Formula, Me.Tabella, Me.Inserisci, Me.VaiSegnalibro, Me.SegnalibroSuccessivo, Me.ElencoCapitoli, Me.GestioneCapitoli, Me.Segnalibri, Me.RimuoviSegnalibri, Me.RimuoviTag, Me.TabelleNota})
        Me.barManager1.MaxItemId = 64
        '
        'mFile
        '
        Me.mFile.Caption = "&File"
        Me.mFile.CategoryIndex = 4
        Me.mFile.Id = 7
        Me.mFile.LinksPersistInfo = New DorleMex.XtraBars.LinksInfo(New DorleMex.XtraBars.LinkPersistInfo() {New DorleMex.XtraBars.LinkPersistInfo(Me.iOpen), New DorleMex.XtraBars.LinkPersistInfo(Me.iSave), New DorleMex.XtraBars.LinkPersistInfo(Me.GeneraNota, True), New DorleMex.XtraBars.LinkPersistInfo(Me.iExit, True)})
        Me.mFile.Name = "mFile"
        '
        'iOpen
        '
        Me.iOpen.Caption = "&Apri..."
        Me.iOpen.Hint = "Apri"
        Me.iOpen.Id = 1
        Me.iOpen.ImageIndex = 7
        Me.iOpen.Name = "iOpen"
        Me.iOpen.ShortCut = System.Windows.Forms.Shortcut.CtrlO
        '
        'iSave
        '
        Me.iSave.Caption = "&Salva"
        Me.iSave.Hint = "Salva"
        Me.iSave.Id = 3
        Me.iSave.ImageIndex = 10
        Me.iSave.Name = "iSave"
        '
        'GeneraNota
        '
        Me.GeneraNota.Caption = "Genera Nota"
        Me.GeneraNota.Hint = "Genera Nota"
        Me.GeneraNota.Id = 60
        Me.GeneraNota.Name = "GeneraNota"
        '
        'iExit
        '
        Me.iExit.Caption = "E&sci"
        Me.iExit.Hint = "Esci"
        Me.iExit.Id = 6
        Me.iExit.Name = "iExit"
        '
        'mEdit
        '
        Me.mEdit.Caption = "&Modifica"
        Me.mEdit.CategoryIndex = 4
        Me.mEdit.Id = 16
        Me.mEdit.LinksPersistInfo = New DorleMex.XtraBars.LinksInfo(New DorleMex.XtraBars.LinkPersistInfo() {New DorleMex.XtraBars.LinkPersistInfo(Me.iUndo), New DorleMex.XtraBars.LinkPersistInfo(Me.iCut, True), New DorleMex.XtraBars.LinkPersistInfo(Me.iCopy), New DorleMex.XtraBars.LinkPersistInfo(Me.iPaste), New DorleMex.XtraBars.LinkPersistInfo(Me.iClear, True, "Ca&ncella", 13, 0, False, True), New DorleMex.XtraBars.LinkPersistInfo(Me.iSelectAll), New DorleMex.XtraBars.LinkPersistInfo(Me.iFind, True), New DorleMex.XtraBars.LinkPersistInfo(Me.iReplace)})
        Me.mEdit.Name = "mEdit"
        '
        'iUndo
        '
        Me.iUndo.Caption = "&Annulla"
        Me.iUndo.CategoryIndex = 1
        Me.iUndo.Hint = "Annulla"
        Me.iUndo.Id = 8
        Me.iUndo.ImageIndex = 11
        Me.iUndo.Name = "iUndo"
        Me.iUndo.ShortCut = System.Windows.Forms.Shortcut.CtrlZ
        '
        'iCut
        '
        Me.iCut.Caption = "T&aglia"
        Me.iCut.CategoryIndex = 1
        Me.iCut.Hint = "Taglia"
        Me.iCut.Id = 9
        Me.iCut.ImageIndex = 2
        Me.iCut.Name = "iCut"
        Me.iCut.ShortCut = System.Windows.Forms.Shortcut.CtrlX
        '
        'iCopy
        '
        Me.iCopy.Caption = "&Copia"
        Me.iCopy.CategoryIndex = 1
        Me.iCopy.Hint = "Copia"
        Me.iCopy.Id = 10
        Me.iCopy.ImageIndex = 1
        Me.iCopy.Name = "iCopy"
        Me.iCopy.ShortCut = System.Windows.Forms.Shortcut.CtrlC
        '
        'iPaste
        '
        Me.iPaste.Caption = "&Incolla"
        Me.iPaste.CategoryIndex = 1
        Me.iPaste.Hint = "Incolla"
        Me.iPaste.Id = 11
        Me.iPaste.ImageIndex = 8
        Me.iPaste.Name = "iPaste"
        Me.iPaste.ShortCut = System.Windows.Forms.Shortcut.CtrlV
        '
        'iClear
        '
        Me.iClear.Caption = "Ca&ncella"
        Me.iClear.CategoryIndex = 1
        Me.iClear.Hint = "Cancella"
        Me.iClear.Id = 12
        Me.iClear.ImageIndex = 13
        Me.iClear.Name = "iClear"
        '
        'iSelectAll
        '
        Me.iSelectAll.Caption = "Seleziona &Tutto"
        Me.iSelectAll.CategoryIndex = 1
        Me.iSelectAll.Hint = "Seleziona Tutto"
        Me.iSelectAll.Id = 13
        Me.iSelectAll.Name = "iSelectAll"
        Me.iSelectAll.ShortCut = System.Windows.Forms.Shortcut.CtrlA
        '
        'iFind
        '
        Me.iFind.Caption = "&Trova..."
        Me.iFind.CategoryIndex = 1
        Me.iFind.Hint = "Trova"
        Me.iFind.Id = 14
        Me.iFind.ImageIndex = 3
        Me.iFind.Name = "iFind"
        Me.iFind.ShortCut = System.Windows.Forms.Shortcut.CtrlF
        '
        'iReplace
        '
        Me.iReplace.Caption = "&Sostituisci..."
        Me.iReplace.CategoryIndex = 1
        Me.iReplace.Hint = "Sostituisci"
        Me.iReplace.Id = 15
        Me.iReplace.ImageIndex = 14
        Me.iReplace.Name = "iReplace"
        Me.iReplace.ShortCut = System.Windows.Forms.Shortcut.CtrlH
        '
        'mFormat
        '
        Me.mFormat.Caption = "F&ormato"
        Me.mFormat.CategoryIndex = 4
        Me.mFormat.Id = 20
        Me.mFormat.LinksPersistInfo = New DorleMex.XtraBars.LinksInfo(New DorleMex.XtraBars.LinkPersistInfo() {New DorleMex.XtraBars.LinkPersistInfo(Me.iFont), New DorleMex.XtraBars.LinkPersistInfo(Me.iFontColor, False, "C&olore Font", 5, 0, False, True), New DorleMex.XtraBars.LinkPersistInfo(Me.iBold, True), New DorleMex.XtraBars.LinkPersistInfo(Me.iItalic), New DorleMex.XtraBars.LinkPersistInfo(Me.iUnderline), New DorleMex.XtraBars.LinkPersistInfo(Me.iAlignLeft, True), New DorleMex.XtraBars.LinkPersistInfo(Me.iCenter), New DorleMex.XtraBars.LinkPersistInfo(Me.iAlignRight), New DorleMex.XtraBars.LinkPersistInfo(Me.iAlignQJ), New DorleMex.XtraBars.LinkPersistInfo(Me.iBullets, True), New DorleMex.XtraBars.LinkPersistInfo(Me.iProtected, True)})
        Me.mFormat.Name = "mFormat"
        '
        'iFont
        '
        Me.iFont.Caption = "&Font..."
        Me.iFont.CategoryIndex = 2
        Me.iFont.Hint = "Font"
        Me.iFont.Id = 17
        Me.iFont.ImageIndex = 4
        Me.iFont.Name = "iFont"
        '
        'iFontColor
        '
        Me.iFontColor.ButtonStyle = DorleMex.XtraBars.BarButtonStyle.DropDown
        Me.iFontColor.Caption = "C&olore Font"
        Me.iFontColor.CategoryIndex = 2
        Me.iFontColor.DropDownControl = Me.popupControlContainer1
        Me.iFontColor.Hint = "Colore Font"
        Me.iFontColor.Id = 30
        Me.iFontColor.ImageIndex = 5
        Me.iFontColor.Name = "iFontColor"
        '
        'iBold
        '
        Me.iBold.ButtonStyle = DorleMex.XtraBars.BarButtonStyle.Check
        Me.iBold.Caption = "&Grassetto"
        Me.iBold.CategoryIndex = 2
        Me.iBold.Hint = "Grassetto"
        Me.iBold.Id = 24
        Me.iBold.ImageIndex = 15
        Me.iBold.Name = "iBold"
        Me.iBold.ShortCut = System.Windows.Forms.Shortcut.CtrlB
        '
        'iItalic
        '
        Me.iItalic.ButtonStyle = DorleMex.XtraBars.BarButtonStyle.Check
        Me.iItalic.Caption = "&Corsivo"
        Me.iItalic.CategoryIndex = 2
        Me.iItalic.Hint = "Corsivo"
        Me.iItalic.Id = 25
        Me.iItalic.ImageIndex = 16
        Me.iItalic.Name = "iItalic"
        Me.iItalic.ShortCut = System.Windows.Forms.Shortcut.CtrlI
        '
        'iUnderline
        '
        Me.iUnderline.ButtonStyle = DorleMex.XtraBars.BarButtonStyle.Check
        Me.iUnderline.Caption = "So&ttolineato"
        Me.iUnderline.CategoryIndex = 2
        Me.iUnderline.Hint = "Sottolineato"
        Me.iUnderline.Id = 26
        Me.iUnderline.ImageIndex = 17
        Me.iUnderline.Name = "iUnderline"
        Me.iUnderline.ShortCut = System.Windows.Forms.Shortcut.CtrlU
        '
        'iAlignLeft
        '
        Me.iAlignLeft.ButtonStyle = DorleMex.XtraBars.BarButtonStyle.Check
        Me.iAlignLeft.Caption = "Allinea &Sinistra"
        Me.iAlignLeft.CategoryIndex = 2
        Me.iAlignLeft.GroupIndex = 1
        Me.iAlignLeft.Hint = "Allinea a Sinistra"
        Me.iAlignLeft.Id = 27
        Me.iAlignLeft.ImageIndex = 18
        Me.iAlignLeft.Name = "iAlignLeft"
        Me.iAlignLeft.ShortCut = System.Windows.Forms.Shortcut.CtrlL
        '
        'iCenter
        '
        Me.iCenter.ButtonStyle = DorleMex.XtraBars.BarButtonStyle.Check
        Me.iCenter.Caption = "&Centra"
        Me.iCenter.CategoryIndex = 2
        Me.iCenter.GroupIndex = 1
        Me.iCenter.Hint = "Centra"
        Me.iCenter.Id = 28
        Me.iCenter.ImageIndex = 19
        Me.iCenter.Name = "iCenter"
        Me.iCenter.ShortCut = System.Windows.Forms.Shortcut.CtrlE
        '
        'iAlignRight
        '
        Me.iAlignRight.ButtonStyle = DorleMex.XtraBars.BarButtonStyle.Check
        Me.iAlignRight.Caption = "Allinea &Destra"
        Me.iAlignRight.CategoryIndex = 2
        Me.iAlignRight.GroupIndex = 1
        Me.iAlignRight.Hint = "Allinea a Destra"
        Me.iAlignRight.Id = 29
        Me.iAlignRight.ImageIndex = 20
        Me.iAlignRight.Name = "iAlignRight"
        Me.iAlignRight.ShortCut = System.Windows.Forms.Shortcut.CtrlR
        '
        'iAlignQJ
        '
        Me.iAlignQJ.ButtonStyle = DorleMex.XtraBars.BarButtonStyle.Check
        Me.iAlignQJ.Caption = "Giustifica"
        Me.iAlignQJ.CategoryIndex = 2
        Me.iAlignQJ.GroupIndex = 1
        Me.iAlignQJ.Hint = "Giustifica"
        Me.iAlignQJ.Id = 62
        Me.iAlignQJ.ImageIndex = 29
        Me.iAlignQJ.Name = "iAlignQJ"
        Me.iAlignQJ.ShortCut = System.Windows.Forms.Shortcut.CtrlJ
        '
        'iBullets
        '
        Me.iBullets.ButtonStyle = DorleMex.XtraBars.BarButtonStyle.Check
        Me.iBullets.Caption = "&Elenco Puntato"
        Me.iBullets.CategoryIndex = 2
        Me.iBullets.Hint = "Elenco Puntato"
        Me.iBullets.Id = 18
        Me.iBullets.ImageIndex = 0
        Me.iBullets.Name = "iBullets"
        '
        'iProtected
        '
        Me.iProtected.ButtonStyle = DorleMex.XtraBars.BarButtonStyle.Check
        Me.iProtected.Caption = "P&rotetto"
        Me.iProtected.CategoryIndex = 2
        Me.iProtected.Hint = "Protetto"
        Me.iProtected.Id = 58
        Me.iProtected.Name = "iProtected"
        '
        'Inserisci
        '
        Me.Inserisci.Caption = "Inserisci"
        Me.Inserisci.CategoryIndex = 4
        Me.Inserisci.Id = 48
        Me.Inserisci.LinksPersistInfo = New DorleMex.XtraBars.LinksInfo(New DorleMex.XtraBars.LinkPersistInfo() {New DorleMex.XtraBars.LinkPersistInfo(Me.SaltoPagina), New DorleMex.XtraBars.LinkPersistInfo(Me.Sezione), New DorleMex.XtraBars.LinkPersistInfo(Me.Tabella, True), New DorleMex.XtraBars.LinkPersistInfo(Me.Formula), New DorleMex.XtraBars.LinkPersistInfo(Me.Segnalibro, True)})
        Me.Inserisci.Name = "Inserisci"
        '
        'SaltoPagina
        '
        Me.SaltoPagina.Caption = "Interruzione di Pagina"
        Me.SaltoPagina.CategoryIndex = 5
        Me.SaltoPagina.Hint = "Interruzione di Pagina"
        Me.SaltoPagina.Id = 43
        Me.SaltoPagina.Name = "SaltoPagina"
        '
        'Sezione
        '
        Me.Sezione.Caption = "Sezione"
        Me.Sezione.CategoryIndex = 5
        Me.Sezione.Hint = "Sezione"
        Me.Sezione.Id = 45
        Me.Sezione.Name = "Sezione"
        '
        'Segnalibro
        '
        Me.Segnalibro.Caption = "Segnalibro"
        Me.Segnalibro.CategoryIndex = 5
        Me.Segnalibro.Hint = "Segnalibro"
        Me.Segnalibro.Id = 44
        Me.Segnalibro.Name = "Segnalibro"
        '
        'Tabella
        '
        Me.Tabella.Caption = "Tabella"
        Me.Tabella.CategoryIndex = 5
        Me.Tabella.Hint = "Tabella"
        Me.Tabella.Id = 47
        Me.Tabella.Name = "Tabella"
        '
        'Formula
        '
        Me.Formula.Caption = "Formula"
        Me.Formula.CategoryIndex = 5
        Me.Formula.Hint = "Formula"
        Me.Formula.Id = 46
        Me.Formula.Name = "Formula"
        '
        'Segnalibri
        '
        Me.Segnalibri.Caption = "Segnalibri"
        Me.Segnalibri.CategoryIndex = 4
        Me.Segnalibri.Id = 54
        Me.Segnalibri.LinksPersistInfo = New DorleMex.XtraBars.LinksInfo(New DorleMex.XtraBars.LinkPersistInfo() {New DorleMex.XtraBars.LinkPersistInfo(Me.VaiSegnalibro), New DorleMex.XtraBars.LinkPersistInfo(Me.SegnalibroSuccessivo), New DorleMex.XtraBars.LinkPersistInfo(Me.RimuoviSegnalibri, True)})
        Me.Segnalibri.Name = "Segnalibri"
        '
        'VaiSegnalibro
        '
        Me.VaiSegnalibro.Caption = "Vai a Segnalibro"
        Me.VaiSegnalibro.CategoryIndex = 6
        Me.VaiSegnalibro.Hint = "Vai a Segnalibro"
        Me.VaiSegnalibro.Id = 50
        Me.VaiSegnalibro.ImageIndex = 26
        Me.VaiSegnalibro.Name = "VaiSegnalibro"
        '
        'SegnalibroSuccessivo
        '
        Me.SegnalibroSuccessivo.Caption = "Segnalibro Successivo"
        Me.SegnalibroSuccessivo.CategoryIndex = 6
        Me.SegnalibroSuccessivo.Hint = "Segnalibro Successivo"
        Me.SegnalibroSuccessivo.Id = 51
        Me.SegnalibroSuccessivo.ImageIndex = 27
        Me.SegnalibroSuccessivo.Name = "SegnalibroSuccessivo"
        '
        'RimuoviSegnalibri
        '
        Me.RimuoviSegnalibri.Caption = "Rimuovi Segnalibri"
        Me.RimuoviSegnalibri.CategoryIndex = 6
        Me.RimuoviSegnalibri.Hint = "Rimuovi Segnalibri"
        Me.RimuoviSegnalibri.Id = 55
        Me.RimuoviSegnalibri.ImageIndex = 25
        Me.RimuoviSegnalibri.Name = "RimuoviSegnalibri"
        '
        'ElencoCapitoli
        '
        Me.ElencoCapitoli.Caption = "Sezioni"
        Me.ElencoCapitoli.CategoryIndex = 7
        Me.ElencoCapitoli.Edit = Me.RepositoryItemLookUpEdit1
        Me.ElencoCapitoli.EditValue = Nothing
        Me.ElencoCapitoli.Hint = "Sezioni"
        Me.ElencoCapitoli.Id = 49
        Me.ElencoCapitoli.Name = "ElencoCapitoli"
        '
        'RepositoryItemLookUpEdit1
        '
        Me.RepositoryItemLookUpEdit1.Name = "RepositoryItemLookUpEdit1"
        Me.RepositoryItemLookUpEdit1.Properties.AllowFocused = False
        Me.RepositoryItemLookUpEdit1.Properties.BorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.RepositoryItemLookUpEdit1.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton(DorleMex.XtraEditors.Controls.ButtonPredefines.Combo))
        Me.RepositoryItemLookUpEdit1.Properties.ButtonsBorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.RepositoryItemLookUpEdit1.Properties.NullString = "- Seleziona Sezione -"
        Me.RepositoryItemLookUpEdit1.Properties.PopupWidth = 250
        '
        'GestioneCapitoli
        '
        Me.GestioneCapitoli.Caption = "Gestione Sezioni"
        Me.GestioneCapitoli.CategoryIndex = 7
        Me.GestioneCapitoli.Hint = "Gestione Sezioni"
        Me.GestioneCapitoli.Id = 53
        Me.GestioneCapitoli.ImageIndex = 22
        Me.GestioneCapitoli.Name = "GestioneCapitoli"
        '
        'TabelleNota
        '
        Me.TabelleNota.Caption = "Tabelle"
        Me.TabelleNota.CategoryIndex = 7
        Me.TabelleNota.Hint = "Gestione Tabelle"
        Me.TabelleNota.Id = 59
        Me.TabelleNota.ImageIndex = 28
        Me.TabelleNota.Name = "TabelleNota"
        '
        'sPosition
        '
        Me.sPosition.AutoSize = DorleMex.XtraBars.BarStaticItemSize.None
        Me.sPosition.Caption = "Posizione"
        Me.sPosition.CategoryIndex = 3
        Me.sPosition.Id = 32
        Me.sPosition.Name = "sPosition"
        Me.sPosition.RightIndent = 2
        Me.sPosition.TextAlignment = System.Drawing.StringAlignment.Center
        Me.sPosition.Width = 145
        '
        'sModifier
        '
        Me.sModifier.AutoSize = DorleMex.XtraBars.BarStaticItemSize.None
        Me.sModifier.Caption = "Modifica"
        Me.sModifier.CategoryIndex = 3
        Me.sModifier.Id = 33
        Me.sModifier.Name = "sModifier"
        Me.sModifier.RightIndent = 2
        Me.sModifier.TextAlignment = System.Drawing.StringAlignment.Center
        Me.sModifier.Width = 60
        '
        'sDocName
        '
        Me.sDocName.AutoSize = DorleMex.XtraBars.BarStaticItemSize.Spring
        Me.sDocName.Caption = "Nome"
        Me.sDocName.CategoryIndex = 3
        Me.sDocName.Id = 34
        Me.sDocName.Name = "sDocName"
        Me.sDocName.TextAlignment = System.Drawing.StringAlignment.Near
        Me.sDocName.Width = 697
        '
        'persistentRepository1
        '
        Me.persistentRepository1.Items.AddRange(New DorleMex.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemSpinEdit1, Me.RepositoryItemLookUpEdit1})
        '
        'RepositoryItemSpinEdit1
        '
        Me.RepositoryItemSpinEdit1.Name = "RepositoryItemSpinEdit1"
        Me.RepositoryItemSpinEdit1.Properties.AllowFocused = False
        Me.RepositoryItemSpinEdit1.Properties.BorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.RepositoryItemSpinEdit1.Properties.Buttons.Add(New DorleMex.XtraEditors.Controls.EditorButton())
        Me.RepositoryItemSpinEdit1.Properties.ButtonsBorderStyle = DorleMex.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.RepositoryItemSpinEdit1.Properties.MaxValue = New Decimal(New Integer() {255, 0, 0, 0})
        Me.RepositoryItemSpinEdit1.Properties.UseCtrlIncrement = True
        '
        'iPrint
        '
        Me.iPrint.Caption = "S&tampa"
        Me.iPrint.Hint = "Stampa"
        Me.iPrint.Id = 5
        Me.iPrint.ImageIndex = 9
        Me.iPrint.Name = "iPrint"
        '
        'RimuoviTag
        '
        Me.RimuoviTag.Caption = "Rimuovi Interruzione"
        Me.RimuoviTag.CategoryIndex = 5
        Me.RimuoviTag.Hint = "Rimuovi Interruzione"
        Me.RimuoviTag.Id = 57
        Me.RimuoviTag.Name = "RimuoviTag"
        '
        'popupMenu1
        '
        Me.popupMenu1.LinksPersistInfo = New DorleMex.XtraBars.LinksInfo(New DorleMex.XtraBars.LinkPersistInfo() {New DorleMex.XtraBars.LinkPersistInfo(Me.iUndo), New DorleMex.XtraBars.LinkPersistInfo(Me.iCut, True), New DorleMex.XtraBars.LinkPersistInfo(Me.iCopy), New DorleMex.XtraBars.LinkPersistInfo(Me.iPaste), New DorleMex.XtraBars.LinkPersistInfo(Me.iFont, True), New DorleMex.XtraBars.LinkPersistInfo(Me.iBullets), New DorleMex.XtraBars.LinkPersistInfo(Me.VaiSegnalibro, True), New DorleMex.XtraBars.LinkPersistInfo(Me.SegnalibroSuccessivo), New DorleMex.XtraBars.LinkPersistInfo(Me.RimuoviTag, True), New DorleMex.XtraBars.LinkPersistInfo(Me.RimuoviSegnalibri)})
        Me.popupMenu1.Manager = Me.barManager1
        '
        'rtPad
        '
        Me.rtPad.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtPad.Location = New System.Drawing.Point(0, 49)
        Me.rtPad.Name = "rtPad"
        Me.rtPad.Size = New System.Drawing.Size(936, 488)
        Me.rtPad.TabIndex = 7
        Me.rtPad.Text = ""
        '
        'frmNota
        '
        Me.AutoScale = False
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(936, 558)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.rtPad, Me.BarDockControl3, Me.BarDockControl4, Me.BarDockControl2, Me.BarDockControl1})
        Me.Name = "frmNota"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Gestione Nota"
        CType(Me.barManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemLookUpEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemSpinEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.popupMenu1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
