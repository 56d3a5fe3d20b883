Partial Class AppGrid
   Inherits System.Windows.Forms.UserControl

   'UserControl esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
   Protected Overrides Sub Dispose(ByVal disposing As Boolean)
      If disposing Then
         If Not (components Is Nothing) Then
            components.Dispose()
         End If
      End If
      MyBase.Dispose(disposing)
   End Sub

   'Richiesto da Progettazione Win Form 
   Private components As System.ComponentModel.IContainer

   Public WithEvents ListDataGrid As DevExpress.XtraGrid.GridControl
   Public WithEvents PersistentRepository2 As DorleMex.XtraEditors.Repository.PersistentRepository
   Public WithEvents RepositoryItemTextEdit1 As DorleMex.XtraEditors.Repository.RepositoryItemTextEdit
   Public WithEvents RepositoryItemCheckEdit1 As DorleMex.XtraEditors.Repository.RepositoryItemCheckEdit
   Public WithEvents TextEditLocked As DorleMex.XtraEditors.Repository.RepositoryItemTextEdit
   Public WithEvents LookUpEdit_Interno As DorleMex.XtraEditors.Repository.RepositoryItemLookUpEdit
   Public WithEvents GridView2 As DevExpress.XtraGrid.Views.Grid.GridView
   Public WithEvents RepositoryItemTextEdit2 As DorleMex.XtraEditors.Repository.RepositoryItemTextEdit
   Friend WithEvents FilterMenu As System.Windows.Forms.ContextMenu
   Friend WithEvents DelAllFilter As System.Windows.Forms.MenuItem
   Friend WithEvents DelColFilter As System.Windows.Forms.MenuItem
   Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
   Friend WithEvents ShowSearchBarItem As System.Windows.Forms.MenuItem
   Public WithEvents SearchPanel As System.Windows.Forms.Panel
   Public WithEvents SearchEdit As DorleMex.XtraEditors.TextEdit
   Public WithEvents SearchCol As System.Windows.Forms.Label

   'NOTA: la procedura che segue è richiesta da Progettazione Win Form
   'Può essere modificata in Progettazione Windows Form.  
   'Non modificarla nell'editor del codice.
   <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
      Me.SearchPanel = New System.Windows.Forms.Panel
      Me.SearchCol = New System.Windows.Forms.Label
      Me.SearchEdit = New DorleMex.XtraEditors.TextEdit
      Me.ListDataGrid = New DevExpress.XtraGrid.GridControl
      Me.PersistentRepository2 = New DorleMex.XtraEditors.Repository.PersistentRepository
      Me.RepositoryItemCheckEdit1 = New DorleMex.XtraEditors.Repository.RepositoryItemCheckEdit
      Me.TextEditLocked = New DorleMex.XtraEditors.Repository.RepositoryItemTextEdit
      Me.LookUpEdit_Interno = New DorleMex.XtraEditors.Repository.RepositoryItemLookUpEdit
      Me.RepositoryItemTextEdit2 = New DorleMex.XtraEditors.Repository.RepositoryItemTextEdit
      Me.GridView2 = New DevExpress.XtraGrid.Views.Grid.GridView
      Me.RepositoryItemTextEdit1 = New DorleMex.XtraEditors.Repository.RepositoryItemTextEdit
      Me.FilterMenu = New System.Windows.Forms.ContextMenu
      Me.ShowSearchBarItem = New System.Windows.Forms.MenuItem
      Me.MenuItem1 = New System.Windows.Forms.MenuItem
      Me.DelColFilter = New System.Windows.Forms.MenuItem
      Me.DelAllFilter = New System.Windows.Forms.MenuItem
      Me.SearchPanel.SuspendLayout()
      CType(Me.SearchEdit, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.ListDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.TextEditLocked, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.LookUpEdit_Interno, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.RepositoryItemTextEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.GridView2, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).BeginInit()

      Me.SuspendLayout()
      '
      'SearchPanel
      '
      Me.SearchPanel.Controls.AddRange(New System.Windows.Forms.Control() {Me.SearchCol, Me.SearchEdit})
      Me.SearchPanel.Dock = System.Windows.Forms.DockStyle.Bottom
      Me.SearchPanel.Location = New System.Drawing.Point(0, 266)
      Me.SearchPanel.Name = "SearchPanel"
      Me.SearchPanel.Size = New System.Drawing.Size(400, 30)
      Me.SearchPanel.TabIndex = 2
      '
      'SearchCol
      '
      Me.SearchCol.Location = New System.Drawing.Point(0, 10)
      Me.SearchCol.Name = "SearchCol"
      Me.SearchCol.Size = New System.Drawing.Size(90, 21)
      Me.SearchCol.TabIndex = 1
      Me.SearchCol.Text = "Filtro : "
      Me.SearchCol.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
      '
      'SearchEdit
      '
      Me.SearchEdit.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.SearchEdit.Location = New System.Drawing.Point(90, 10)
      Me.SearchEdit.Name = "SearchEdit"
      Me.SearchEdit.Size = New System.Drawing.Size(311, 21)
      Me.SearchEdit.TabIndex = 0
      '
      'ListDataGrid
      '
      Me.ListDataGrid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.ListDataGrid.Cursor = System.Windows.Forms.Cursors.Default
      Me.ListDataGrid.EditorsRepository = Me.PersistentRepository2
      Me.ListDataGrid.MainView = Me.GridView2
      Me.ListDataGrid.Name = "ListDataGrid"
      Me.ListDataGrid.Size = New System.Drawing.Size(400, 256)
      Me.ListDataGrid.Styles.AddReplace("FocusedCell", New DorleMex.Utils.ViewStyle("FocusedCell", "GridView", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", CType(187, DorleMex.Utils.StyleOptions), True, False, False, CType(0, DorleMex.Utils.HorzAlignment), CType(2, DorleMex.Utils.VertAlignment), Nothing, System.Drawing.SystemColors.Highlight, System.Drawing.SystemColors.HighlightText))
      Me.ListDataGrid.TabIndex = 3
      '
      'PersistentRepository2
      '
      Me.PersistentRepository2.Items.AddRange(New DorleMex.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemCheckEdit1, Me.TextEditLocked, Me.LookUpEdit_Interno, Me.RepositoryItemTextEdit2})
      '
      'RepositoryItemCheckEdit1
      '
      Me.RepositoryItemCheckEdit1.Name = "RepositoryItemCheckEdit1"
      Me.RepositoryItemCheckEdit1.Properties.AllowFocused = False
      Me.RepositoryItemCheckEdit1.Properties.AutoHeight = False
      Me.RepositoryItemCheckEdit1.Properties.Border3D = True
      Me.RepositoryItemCheckEdit1.Properties.BorderStyle = CType(0, DorleMex.XtraEditors.Controls.BorderStyles)
      Me.RepositoryItemCheckEdit1.Properties.CheckAlign = CType(1, DorleMex.XtraEditors.Controls.CheckAlignStyles)
      Me.RepositoryItemCheckEdit1.Properties.CheckStyle = CType(0, DorleMex.XtraEditors.Controls.CheckStyles)
      '
      'TextEditLocked
      '
      Me.TextEditLocked.Name = "TextEditLocked"
      Me.TextEditLocked.Properties.AllowFocused = False
      Me.TextEditLocked.Properties.AutoHeight = False
      Me.TextEditLocked.Properties.BorderStyle = CType(0, DorleMex.XtraEditors.Controls.BorderStyles)
      Me.TextEditLocked.Properties.ReadOnly = True
      Me.TextEditLocked.Properties.TextEditStyle = CType(1, DorleMex.XtraEditors.Controls.TextEditStyles)
      '
      'LookUpEdit_Interno
      '
      Me.LookUpEdit_Interno.Name = "LookUpEdit_Interno"
      Me.LookUpEdit_Interno.Properties.AllowFocused = False
      Me.LookUpEdit_Interno.Properties.AutoHeight = False
      Me.LookUpEdit_Interno.Properties.BorderStyle = CType(0, DorleMex.XtraEditors.Controls.BorderStyles)
      Me.LookUpEdit_Interno.Properties.ButtonsBorderStyle = CType(3, DorleMex.XtraEditors.Controls.BorderStyles)
      Me.LookUpEdit_Interno.Properties.ReadOnly = True
      Me.LookUpEdit_Interno.Properties.ShowDropDown = CType(0, DorleMex.XtraEditors.Controls.ShowDropDown)
      Me.LookUpEdit_Interno.Properties.Style = New DorleMex.Utils.ViewStyle("ControlStyle", "BaseEdit", New System.Drawing.Font("Microsoft Sans Serif", 8.0!), "", CType(1023, DorleMex.Utils.StyleOptions), True, False, False, CType(1, DorleMex.Utils.HorzAlignment), CType(0, DorleMex.Utils.VertAlignment), Nothing, System.Drawing.SystemColors.Window, System.Drawing.SystemColors.WindowText)
      '
      'RepositoryItemTextEdit2
      '
      Me.RepositoryItemTextEdit2.Name = "RepositoryItemTextEdit2"
      Me.RepositoryItemTextEdit2.Properties.AllowFocused = False
      Me.RepositoryItemTextEdit2.Properties.AutoHeight = False
      Me.RepositoryItemTextEdit2.Properties.BorderStyle = CType(0, DorleMex.XtraEditors.Controls.BorderStyles)
      '
      'GridView2
      '
      Me.GridView2.BehaviorOptions = CType(1179972, DevExpress.XtraGrid.Views.Grid.BehaviorOptionsFlags)
      Me.GridView2.DefaultEdit = Me.RepositoryItemTextEdit2
      Me.GridView2.FocusRectStyle = CType(0, DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle)
      Me.GridView2.Name = "GridView2"
      Me.GridView2.ViewOptions = CType(14470, DevExpress.XtraGrid.Views.Grid.ViewOptionsFlags)
      '
      'RepositoryItemTextEdit1
      '
      Me.RepositoryItemTextEdit1.Name = "RepositoryItemTextEdit1"
      Me.RepositoryItemTextEdit1.Properties.AllowFocused = False
      Me.RepositoryItemTextEdit1.Properties.AutoHeight = False
      Me.RepositoryItemTextEdit1.Properties.BorderStyle = CType(0, DorleMex.XtraEditors.Controls.BorderStyles)
      '
      'FilterMenu
      '
      Me.FilterMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.ShowSearchBarItem, Me.MenuItem1, Me.DelColFilter, Me.DelAllFilter})
      '
      'ShowSearchBarItem
      '
      Me.ShowSearchBarItem.Index = 0
      Me.ShowSearchBarItem.Text = "Attiva filtro righe"
      '
      'MenuItem1
      '
      Me.MenuItem1.Index = 1
      Me.MenuItem1.Text = "-"
      '
      'DelColFilter
      '
      Me.DelColFilter.Index = 2
      Me.DelColFilter.Text = "Annulla filtro colonna"
      '
      'DelAllFilter
      '
      Me.DelAllFilter.Index = 3
      Me.DelAllFilter.Text = "Annulla tutti i filtri"
      '
      'AppGrid
      '
      Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.ListDataGrid, Me.SearchPanel})
      Me.Name = "AppGrid"
      Me.Size = New System.Drawing.Size(400, 296)
      Me.SearchPanel.ResumeLayout(False)
      CType(Me.SearchEdit, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.ListDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.TextEditLocked, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.LookUpEdit_Interno, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.RepositoryItemTextEdit2, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.GridView2, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).EndInit()
      Me.ResumeLayout(False)

   End Sub

End Class
