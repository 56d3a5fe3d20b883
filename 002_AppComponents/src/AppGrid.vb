' Wraps a DevExpress XtraGrid in a user control that shows a master view, GridView2, with optional
' detail levels, an optional search bar and per-view context menus, and exposes it through the
' AppDb.IAppBindingManagerManageable interface. Setting DataSource binds the grid through the
' parent form's BindingContext and wires the master view's handlers. Each DetailDataSource call
' adds a detail view under a relation name, and per-relation settings stored in sorted lists are
' applied to each detail view as the grid registers it. Focus, expand and collapse handlers keep
' RowType current and raise RowChanged, while LoadStyles fills the named styles that the
' cell-style and row-height handlers look up by code. Clicking a column header while the search
' bar is shown picks the column that typed search text then filters.
Imports System.ComponentModel
Imports DorleMex.XtraEditors.Repository
Imports DorleMex.XtraEditors
Imports DevExpress.XtraGrid.Views
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid
Imports DorleMex.Utils
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.VisualStyles
Imports System.Security.Policy
Imports AppComponents.AppMessageBox

Public Class AppGrid
   Implements AppDb.IAppBindingManagerManageable

   Private prvShowSearchBar As Boolean
   ''' <summary>
   ''' Vertical space kept free below the grid for the search panel; the Height setter subtracts it
   ''' from the grid's height, so it equals the panel's height while the search bar is shown and 0
   ''' otherwise.
   ''' </summary>
   Private ListGridBottomOffset As Integer = 0
   Private CurrentRow As Integer
   ''' <summary>
   ''' Set by CellValueChanging when the edited cell is on the new item row and cleared by
   ''' CellValueChanged, so BeginNewRow is raised once for the first committed edit of a new row.
   ''' </summary>
   Private IsNewRow As Boolean = False
   Private oldRowHandle As Integer
   Private prvAutoCellStyle As Boolean = False
   ''' <summary>
   ''' Column whose value gives the style code for a cell; it is only set through
   ''' AutoCellStyleColumnIndex while AutoCellStyle is on.
   ''' </summary>
   Private prvAutoCellStyleColumnIndex As DevExpress.XtraGrid.Columns.GridColumn
   ''' <summary>
   ''' Column of each data row that holds the style code ViewCalcRowHeight looks up in the grid's
   ''' styles.
   ''' </summary>
   Private prvStyleColumnName As String = "CodStile"
   ''' <summary>
   ''' Becomes True after the first detail view is added, so the master view's expand, collapse and
   ''' registration handlers are attached only once.
   ''' </summary>
   Private prvUseChildDataSource As Boolean = False
   Private prvChildDataSource As Object
   Private prvMasterFields() As String
   Private prvChildFields() As String
   ''' <summary>
   ''' Latest detail view created by DetailDataSource; because it is declared WithEvents, the
   ''' RowCellStyle handler follows only this view, while earlier detail views keep just the
   ''' handlers added with AddHandler.
   ''' </summary>
   Private WithEvents prvChildView As DevExpress.XtraGrid.Views.Grid.GridView
   Private prvDataSet As DataSet
   ''' <summary>
   ''' Kind of the focused row as last computed by the focus, expand and registration handlers; read
   ''' through RowType.
   ''' </summary>
   Private prvGridRowType As GridRowType = GridRowType.UNEXPANDABLE
   ''' <summary>
   ''' These lists are keyed by relation (level) name and hold comma-split column names or widths,
   ''' per-view flags, or menus; the master view uses the key __GridView2 in the row-height and menu
   ''' lists.
   ''' </summary>
   Private prvColumnVisible As New SortedList
   Private prvColumnLocked As New SortedList
   Private prvColumnWidth As New SortedList
   Private prvAutoRowHeight As New SortedList
   Private prvViewContextMenu As New SortedList
   Private prvUseFilterMenu As Boolean = True
   Private prvUseNativeGridMenu As Boolean = False
   ''' <summary>
   ''' Absolute index of the column picked by the last header click with the search bar shown; it
   ''' stays 0 until then, so the filter methods that take no column name act on the first column.
   ''' </summary>
   Dim CurrColumnPos As Integer

#Region " Costruttori"

   Public Sub New()
      MyBase.New()

      'Chiamata richiesta da Progettazione Windows Form.
      InitializeComponent()

      'Aggiungere il codice di inizializzazione successivo alla chiamata InitializeComponent

   End Sub

#End Region

#Region " Member della classe "
   Public Event RowValidating As AppDb.IAppBindingManagerManageable.RowValidatingEventHandler Implements AppDb.IAppBindingManagerManageable.RowValidating
   Public Event InvalidRowException(ByRef e As Exception, ByRef Cancel As Boolean)
   Public Event BeginNewRow()
   Public Event RowChanged As AppDb.IAppBindingManagerManageable.RowChangedEventHandler Implements AppDb.IAppBindingManagerManageable.RowChanged
   Public Event ExpandingDetailView(ByVal e As DevExpress.XtraGrid.ViewOperationEventArgs)


#Region " Gestione Proprieta' "

#Region " Proprieta' Standard "

   ''' <summary>
   ''' Setting the width through this property also gives the inner grid the same width.
   ''' </summary>
   Public Shadows Property Width() As Integer
      Get
         Return MyBase.Width
      End Get
      Set(ByVal Value As Integer)
         MyBase.Width = Value
         Me.ListDataGrid.Width = Value
      End Set
   End Property

   ''' <summary>
   ''' Setting the height through this property gives the inner grid the control's height minus
   ''' ListGridBottomOffset, e.g. 300 with a 40-pixel search panel leaves 260 for the grid; the Load
   ''' and Resize handlers route through here to keep the two in step.
   ''' </summary>
   Public Shadows Property Height() As Integer
      Get
         Return MyBase.Height
      End Get
      Set(ByVal Value As Integer)
         MyBase.Height = Value
         Me.ListDataGrid.Height = Value - ListGridBottomOffset
      End Set
   End Property

   Public Property ShowSearchBar() As Boolean
      Get
         Return prvShowSearchBar
      End Get
      Set(ByVal Value As Boolean)
         ' Showing the bar reserves the panel's height below the grid and sets the view option
         ' flag with value 8 on GridView2; hiding clears both, and the grid is then resized at
         ' once against the current control height.
         If Value Then
            ListGridBottomOffset = SearchPanel.Height
            Me.GridView2.ViewOptions = Me.GridView2.ViewOptions Or CType(8, DevExpress.XtraGrid.Views.Grid.ViewOptionsFlags)
         Else
            ListGridBottomOffset = 0
            Me.GridView2.ViewOptions = Me.GridView2.ViewOptions And (Not CType(8, DevExpress.XtraGrid.Views.Grid.ViewOptionsFlags))
         End If
         Me.ListDataGrid.Height = MyBase.Height - ListGridBottomOffset
         prvShowSearchBar = Value
      End Set
   End Property


   Public Property DataSource() As Object Implements AppDb.IAppBindingManagerManageable.DataSource
      Get
         Return Me.ListDataGrid.DataSource
      End Get
      Set(ByVal Value As Object)
         Dim ts As DataGridTableStyle = New DataGridTableStyle
         If Not IsNothing(Value) Then
            ' Uses the parent form's BindingContext so the grid shares currency managers with
            ' other controls bound to the same source, which requires the control to already sit
            ' on a form. A Nothing value leaves the current binding untouched.
            Me.ListDataGrid.BindingContext = Me.ParentForm.BindingContext
            Me.ListDataGrid.DataSource = Value
            If Me.ListDataGrid.DataSource.GetType Is GetType(DataTable) Then
               ts.MappingName = Me.ListDataGrid.DataSource.TableName
            End If
            ' Detached first, so a second source leaves each handler attached once.
            RemoveHandler Me.GridView2.InvalidRowException, AddressOf wInvalidRowException
            RemoveHandler Me.GridView2.FocusedRowChanged, AddressOf CheckRowType
            RemoveHandler Me.GridView2.ShowGridMenu, AddressOf ViewShowGridMenu
            AddHandler Me.GridView2.InvalidRowException, AddressOf wInvalidRowException
            AddHandler Me.GridView2.FocusedRowChanged, AddressOf CheckRowType
            AddHandler Me.GridView2.ShowGridMenu, AddressOf ViewShowGridMenu
            ' Recreates the master view's columns from the new source; caption, width and
            ' visibility settings by column name depend on these columns, so they are applied
            ' after this.
            Me.ListDataGrid.DefaultView.PopulateColumns()
         End If
      End Set
   End Property

   ''' <summary>
   ''' The getter always returns Nothing. Setting Nothing only clears the detail flag; any other
   ''' value adds a new GridView as the default view for the named relation level, copies the
   ''' master's behavior, view and focus-rectangle options, and attaches the row, expand and menu
   ''' handlers.
   ''' </summary>
   Public Property DetailDataSource(ByVal RelationName As String) As Object Implements AppDb.IAppBindingManagerManageable.DetailDataSource
      Get
         Return Nothing
      End Get
      Set(ByVal Value As Object)
         If IsNothing(Value) Then
            Me.prvUseChildDataSource = False
         Else
            Dim ChildDs As Object
            ChildDs = Me.ListDataGrid.DataSource
            Me.prvChildView = New DevExpress.XtraGrid.Views.Grid.GridView
            ListDataGrid.LevelDefaults.Add(RelationName, Me.prvChildView)
            Me.prvChildView.BehaviorOptions = Me.GridView2.BehaviorOptions
            Me.prvChildView.ViewOptions = Me.GridView2.ViewOptions
            Me.prvChildView.FocusRectStyle = Me.GridView2.FocusRectStyle
            AddHandler prvChildView.InvalidRowException, AddressOf wInvalidRowException
            AddHandler prvChildView.FocusedRowChanged, AddressOf CheckRowType
            AddHandler prvChildView.MasterRowCollapsed, AddressOf CheckRowTypeOnExpChanged
            AddHandler prvChildView.MasterRowExpanded, AddressOf CheckRowTypeOnExpChanged
            AddHandler prvChildView.MasterRowEmpty, AddressOf CheckViewEmpty
            AddHandler prvChildView.ShowGridMenu, AddressOf ViewShowGridMenu
            ' Master-view and grid-level handlers are attached only for the first detail source
            ' and are reused by later relations; detaching CheckRowType first keeps it from being
            ' attached twice when DataSource has already added it.
            If Not prvUseChildDataSource Then
               'Devo verificare se l'estensione a livello della view master e' stata implementata
               'prima dell'impostazione del DataSource detail e annullare la strategia sostituitiva
               RemoveHandler Me.GridView2.FocusedRowChanged, AddressOf CheckRowType
               AddHandler Me.GridView2.FocusedRowChanged, AddressOf CheckRowType
               AddHandler Me.GridView2.MasterRowCollapsed, AddressOf CheckRowTypeOnExpChanged
               AddHandler Me.GridView2.MasterRowExpanded, AddressOf CheckRowTypeOnExpChanged
               AddHandler Me.GridView2.MasterRowEmpty, AddressOf CheckViewEmpty
               AddHandler ListDataGrid.ViewRegistered, AddressOf CustomizeDetailView
               AddHandler ListDataGrid.KeyboardFocusViewChanged, AddressOf CheckRowTypeOnGotFocus
            End If
            prvChildDataSource = Value
            ' CustomizeDetailView and the search-bar focus handler recognise detail views by this
            ' name, so every detail view carries the same name whatever its relation.
            prvChildView.Name = "ChildView"
            prvUseChildDataSource = True
         End If
      End Set
   End Property

   Public ReadOnly Property ChildView() As DevExpress.XtraGrid.Views.Grid.GridView
      Get
         Return prvChildView
      End Get
   End Property

   ''' <summary>
   ''' Returns the view registered for the relation in LevelDefaults, which serves as the template
   ''' for the detail views the grid shows for expanded rows.
   ''' </summary>
   Public ReadOnly Property ChildView(ByVal RelationName As String) As DevExpress.XtraGrid.Views.Grid.GridView
      Get
         Return CType(Me.ListDataGrid.LevelDefaults(RelationName), DevExpress.XtraGrid.Views.Grid.GridView)
      End Get
   End Property

   Public ReadOnly Property MasterView() As DevExpress.XtraGrid.Views.Grid.GridView
      Get
         Return Me.GridView2
      End Get
   End Property

   ''' <summary>
   ''' The view holding keyboard focus, which may be a detail view; the cast assumes that view is a
   ''' GridView.
   ''' </summary>
   Public ReadOnly Property FocusedView() As DevExpress.XtraGrid.Views.Grid.GridView
      Get
         Return CType(Me.ListDataGrid.KeyboardFocusView, DevExpress.XtraGrid.Views.Grid.GridView)
      End Get
   End Property

   Public WriteOnly Property MasterColumnFieldList() As Object
      Set(ByVal Value As Object)
         prvMasterFields = Split(CType(Value, String), ",")
      End Set
   End Property

   Public WriteOnly Property ChildColumnFieldList() As Object
      Set(ByVal Value As Object)
         prvChildFields = Split(CType(Value, String), ",")
      End Set
   End Property

   Public Enum GridRowType
      UNEXPANDABLE
      EXPANDABLE
      EXPANDED
   End Enum

   ''' <summary>
   ''' Set by CheckRowType, CheckRowTypeOnExpChanged and CustomizeDetailView, so it describes the
   ''' most recently handled view, master or detail.
   ''' </summary>
   Public ReadOnly Property RowType() As GridRowType
      Get
         Return prvGridRowType
      End Get
   End Property

   Public Overloads Property ColumnVisible(ByVal ColumnName As String) As Boolean
      Get
         Return Me.ColumnVisible(GridView2, ColumnName)
      End Get
      Set(ByVal Value As Boolean)
         Me.ColumnVisible(GridView2, ColumnName) = Value
      End Set
   End Property

   Public ReadOnly Property Styles(ByVal StyleName As String) As DorleMex.Utils.ViewStyle
      Get
         Return Me.ListDataGrid.Styles(StyleName)
      End Get
   End Property

   Public Property MainView() As DevExpress.XtraGrid.Views.Base.BaseView
      Get
         Return Me.GridView2
      End Get
      Set(ByVal Value As DevExpress.XtraGrid.Views.Base.BaseView)
         Me.ListDataGrid.MainView = Value
      End Set
   End Property

   ''' <summary>
   ''' A VisibleIndex of -1 means hidden; showing a column places it at the position equal to its
   ''' ColumnHandle rather than where it was before.
   ''' </summary>
   Private Overloads Property ColumnVisible(ByVal view As Grid.GridView, ByVal ColumnName As String) As Boolean
      Get
         If view.Columns.Item(ColumnName).VisibleIndex = -1 Then
            Return False
         Else
            Return True
         End If
      End Get
      Set(ByVal Value As Boolean)
         If Value = True Then
            view.Columns.Item(ColumnName).VisibleIndex = view.Columns.Item(ColumnName).ColumnHandle
         Else
            view.Columns.Item(ColumnName).VisibleIndex = -1
         End If
      End Set
   End Property

   ''' <summary>
   ''' Columns named here are hidden in detail views of this relation when CustomizeDetailView runs;
   ''' setting the list again replaces the earlier one.
   ''' </summary>
   Public WriteOnly Property ColumnVisibleList(ByVal RelationName As String) As String
      Set(ByVal Value As String)
         If Not prvColumnVisible.Contains(RelationName) Then
            prvColumnVisible.Add(RelationName, Split(Value, ","))
         Else
            prvColumnVisible.Item(RelationName) = Split(Value, ",")
         End If
      End Set
   End Property

   ''' <summary>
   ''' Columns named here get the TextEditLocked editor in detail views of this relation.
   ''' </summary>
   Public WriteOnly Property ColumnLockedList(ByVal RelationName As String) As String
      Set(ByVal Value As String)
         If Not prvColumnLocked.Contains(RelationName) Then
            prvColumnLocked.Add(RelationName, Split(Value, ","))
         Else
            prvColumnLocked.Item(RelationName) = Split(Value, ",")
         End If
      End Set
   End Property

   ''' <summary>
   ''' Widths here are matched to the columns of the relation's detail views by visible position,
   ''' the same way as in the master-view ColumnWidthList.
   ''' </summary>
   Public WriteOnly Property ColumnWidthList(ByVal RelationName As String) As String
      Set(ByVal Value As String)
         If Not prvColumnWidth.Contains(RelationName) Then
            prvColumnWidth.Add(RelationName, Split(Value, ","))
         Else
            prvColumnWidth.Item(RelationName) = Split(Value, ",")
         End If
      End Set
   End Property


   Public Property ColumnCaption(ByVal ColumnName As String) As String

      Get
         Return Me.GridView2.Columns.Item(ColumnName).Caption
      End Get

      Set(ByVal Value As String)
         Me.GridView2.Columns.Item(ColumnName).Caption = Value
      End Set


   End Property

   ''' <summary>
   ''' Takes alternating column names and captions separated by semicolons, so the item count must
   ''' be even: "Cod;Code;Des;Description" has upper bound 3, Int(3/2) gives 1, and passes 0 and 1
   ''' apply item 1 to column 0's name and item 3 to column 2's name.
   ''' </summary>
   Public WriteOnly Property ColumnCaptionList() As String
      Set(ByVal Value As String)
         Dim capList() As String = Split(Value, ";")
         Dim count As Integer
         Dim upbound As Integer
         upbound = Int(capList.GetUpperBound(0) / 2)
         For count = capList.GetLowerBound(0) To upbound
            Me.GridView2.Columns.Item(capList(count * 2)).Caption = capList(count * 2 + 1)
         Next
      End Set
   End Property


#End Region

   Public Property AutoCellStyle() As Boolean
      Get
         Return prvAutoCellStyle
      End Get
      Set(ByVal Value As Boolean)
         prvAutoCellStyle = Value
      End Set
   End Property

   ''' <summary>
   ''' The setter only takes effect while AutoCellStyle is True, so AutoCellStyle must be set first;
   ''' with AutoCellStyle off the getter returns 0.
   ''' </summary>
   Public Property AutoCellStyleColumnIndex() As Integer
      Get
         If prvAutoCellStyle Then
            Return prvAutoCellStyleColumnIndex.AbsoluteIndex
         End If
      End Get
      Set(ByVal Value As Integer)
         If prvAutoCellStyle Then
            prvAutoCellStyleColumnIndex = Me.GridView2.Columns.Item(Value)
         End If
      End Set
   End Property

   Public Property StyleColumnName() As String
      Get
         Return prvStyleColumnName
      End Get
      Set(ByVal Value As String)
         prvStyleColumnName = Value
      End Set
   End Property

   ''' <summary>
   ''' The master view's flag is stored under __GridView2, and the CalcRowHeight handler is added or
   ''' removed only when the value changes, so setting the same value twice does not attach the
   ''' handler again.
   ''' </summary>
   Public Property AutoRowHeight() As Boolean
      Get
         Return Me.AutoRowHeight("__GridView2")
      End Get

      Set(ByVal Value As Boolean)
         If Me.AutoRowHeight("__GridView2") <> Value Then
            Me.AutoRowHeight("__GridView2") = Value
            If Value Then
               AddHandler Me.GridView2.CalcRowHeight, AddressOf ViewCalcRowHeight
            Else
               RemoveHandler Me.GridView2.CalcRowHeight, AddressOf ViewCalcRowHeight
            End If
         End If
      End Set

   End Property

   ''' <summary>
   ''' For a relation not yet set, the SortedList returns Nothing, which converts to False; this is
   ''' what lets the master property's first comparison work.
   ''' </summary>
   Public Property AutoRowHeight(ByVal RelationName As String) As Boolean
      Get
         Return prvAutoRowHeight.Item(RelationName)
      End Get
      Set(ByVal Value As Boolean)
         If Not prvAutoRowHeight.Contains(RelationName) Then
            prvAutoRowHeight.Add(RelationName, Value)
         Else
            prvAutoRowHeight.Item(RelationName) = Value
         End If
      End Set
   End Property

   ''' <summary>
   ''' Stored under __GridView2 next to the per-relation menus, and handed out by ViewShowGridMenu.
   ''' </summary>
   Public Property ViewContextMenu() As ContextMenu
      Get
         Return Me.ViewContextMenu("__GridView2")
      End Get

      Set(ByVal Value As ContextMenu)
         If Me.ViewContextMenu("__GridView2") Is Nothing OrElse Not Me.ViewContextMenu("__GridView2").Equals(Value) Then
            Me.ViewContextMenu("__GridView2") = Value
         End If
      End Set

   End Property

   Public Property ViewContextMenu(ByVal RelationName As String) As ContextMenu
      Get
         Return CType(prvViewContextMenu.Item(RelationName), ContextMenu)
      End Get
      Set(ByVal Value As ContextMenu)
         If Not prvViewContextMenu.Contains(RelationName) Then
            prvViewContextMenu.Add(RelationName, Value)
         Else
            prvViewContextMenu.Item(RelationName) = Value
         End If
      End Set
   End Property

   ''' <summary>
   ''' When no menu is assigned to the master view, right-clicking it shows FilterMenu; detail views
   ''' do not get this menu.
   ''' </summary>
   Public Property UseFilterMenu() As Boolean
      Get
         Return prvUseFilterMenu
      End Get
      Set(ByVal Value As Boolean)
         prvUseFilterMenu = Value
      End Set
   End Property

   ''' <summary>
   ''' When False, views that have no assigned menu and do not get the filter menu show no grid menu
   ''' at all.
   ''' </summary>
   Public Property UseNativeGridMenu() As Boolean
      Get
         Return prvUseNativeGridMenu
      End Get
      Set(ByVal Value As Boolean)
         prvUseNativeGridMenu = Value
      End Set
   End Property

#End Region

#Region " Gestione metodi di binding "

   ''' <summary>
   ''' Reassigning Height through the shadowing property sizes the inner grid against the search-bar
   ''' offset once the control loads.
   ''' </summary>
   Private Sub AppGrid_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
      Me.SuspendLayout()
      Me.Height = MyBase.Height
      Me.ResumeLayout()
   End Sub

   ''' <summary>
   ''' Acts on the binding manager that the grid's BindingContext keeps for the current data source,
   ''' so DataSource must be set first.
   ''' </summary>
   Public Sub SuspendBinding()
      Me.ListDataGrid.BindingContext.Item(Me.ListDataGrid.DataSource).SuspendBinding()
   End Sub

   Public Sub ResumeBinding()
      Me.ListDataGrid.BindingContext.Item(Me.ListDataGrid.DataSource).ResumeBinding()
   End Sub

   ''' <summary>
   ''' Stops the grid from showing its own error dialog and leaves handling to InvalidRowException
   ''' subscribers, who receive the exception and the row-update cancel flag by reference.
   ''' </summary>
   Private Sub wInvalidRowException(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.InvalidRowExceptionEventArgs)
      Dim ec As New CancelEventArgs(False)
      e.DisplayError = False
      RaiseEvent InvalidRowException(e.Exception, e.CancelRowUpdate)
   End Sub

#End Region

#Region " Gestione del binding on-the-fly "

   ''' <summary>
   ''' Records that the edit is on the new item row; the event itself is raised later, in
   ''' CellValueChanged, once the value has been committed.
   ''' </summary>
   Private Sub GridView2_CellValueChanging(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles GridView2.CellValueChanging
      If GridView2.IsNewItemRow(e.RowHandle) Then
         IsNewRow = True
      End If
   End Sub

   Private Sub GridView2_CellValueChanged(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles GridView2.CellValueChanged
      If IsNewRow Then
         IsNewRow = False
         RaiseEvent BeginNewRow()
      End If
   End Sub

#End Region

#Region " Gestione interfaccia grafica "

   ''' <summary>
   ''' Widths are matched by visible position, not by column order: with "80,120,60" the column at
   ''' VisibleIndex 1 gets 120, while hidden columns and positions past the end of the list keep
   ''' their width. A non-numeric item makes CInt throw.
   ''' </summary>
   Public WriteOnly Property ColumnWidthList() As Object
      Set(ByVal Value As Object)
         Dim cl() As String
         Dim col As DevExpress.XtraGrid.Columns.GridColumn
         cl = Split(CType(Value, String), ",")
         For Each col In Me.GridView2.Columns
            If col.VisibleIndex > -1 AndAlso col.VisibleIndex < cl.Length Then
               Me.GridView2.Columns.Item(col.AbsoluteIndex).Width = CInt(cl(col.VisibleIndex))
            End If
         Next
      End Set
   End Property

   ''' <summary>
   ''' Recomputes RowType and raises RowChanged for the focused row of whichever view has keyboard
   ''' focus, by passing CheckRowType a synthetic focus change from handle -1.
   ''' </summary>
   Public Sub InvokeRowChanged()
      Dim CurrView As GridView = CType(Me.ListDataGrid.KeyboardFocusView, GridView)
      Dim e As New DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs(-1, CurrView.FocusedRowHandle)
      CheckRowType(CurrView, e)
   End Sub

   Private Sub GridView2_RowCellStyle(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.RowCellStyleEventArgs)
      If prvAutoCellStyle Then
         Dim val As Object
         val = sender.GetRowCellValue(e.RowHandle, prvAutoCellStyleColumnIndex)
         If val IsNot DBNull.Value AndAlso val <> 0 Then
            e.CellStyle = Me.ListDataGrid.Styles(Convert.ToString(val))
         End If
         Me.oldRowHandle = e.RowHandle
      End If
   End Sub

   ''' <summary>
   ''' Handles only the latest detail view: a non-null, non-zero code in the chosen column selects
   ''' the grid style that LoadStyles registered under that code.
   ''' </summary>
   Private Sub prvChildView_RowCellStyle(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.RowCellStyleEventArgs) Handles prvChildView.RowCellStyle
      If prvAutoCellStyle Then
         Dim val As Object
         val = sender.GetRowCellValue(e.RowHandle, prvAutoCellStyleColumnIndex)
         If val IsNot DBNull.Value AndAlso val <> 0 Then
            e.CellStyle = Me.ListDataGrid.Styles(Convert.ToString(val))
         End If
         Me.oldRowHandle = e.RowHandle
      End If
   End Sub

   ''' <summary>
   ''' Classifies the newly focused row as unexpandable, collapsed with details, or expanded.
   ''' RowChanged is raised only when the handle is below RowCount, so a handle past the last data
   ''' row does not raise it, while negative handles still pass this test.
   ''' </summary>
   Private Sub CheckRowType(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs)
      Dim view As DevExpress.XtraGrid.Views.Grid.GridView = CType(sender, GridView)

      If view.CanExpandMasterRow(e.FocusedRowHandle) Then
         If view.GetMasterRowExpanded(e.FocusedRowHandle) Then
            prvGridRowType = GridRowType.EXPANDED
         Else
            prvGridRowType = GridRowType.EXPANDABLE
         End If
      Else
         prvGridRowType = GridRowType.UNEXPANDABLE
      End If
      If e.FocusedRowHandle < view.RowCount Then
         RaiseEvent RowChanged(view, view.GetDataRow(e.FocusedRowHandle))
      End If
   End Sub

   ''' <summary>
   ''' Handles focus moving between master and detail views. The previous view's focused row is
   ''' reclassified first and the new view's last, so RowType and the final RowChanged describe the
   ''' view that now has focus.
   ''' </summary>
   Private Sub CheckRowTypeOnGotFocus(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.ViewFocusEventArgs)
      If Not e.View Is Nothing Then
         Dim view As DevExpress.XtraGrid.Views.Grid.GridView = CType(e.View, GridView)
         If Not e.PreviousView Is Nothing Then
            Dim newe As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs
            newe = New DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs(CType(e.PreviousView, GridView).FocusedRowHandle, CType(e.PreviousView, GridView).FocusedRowHandle)
            CheckRowType(e.PreviousView, newe)
         End If
         Dim ev As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs = New DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs(view.FocusedRowHandle, view.FocusedRowHandle)
         CheckRowType(view, ev)
      End If
   End Sub

   ''' <summary>
   ''' RowType changes only when the expanded or collapsed row is the focused one, but RowChanged is
   ''' raised for that row either way.
   ''' </summary>
   Private Sub CheckRowTypeOnExpChanged(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.CustomMasterRowEventArgs)
      Dim view As DevExpress.XtraGrid.Views.Grid.GridView = CType(sender, DevExpress.XtraGrid.Views.Grid.GridView)

      If view.FocusedRowHandle = e.RowHandle Then
         If view.CanExpandMasterRow(e.RowHandle) Then
            If view.GetMasterRowExpanded(e.RowHandle) Then
               prvGridRowType = GridRowType.EXPANDED
            Else
               prvGridRowType = GridRowType.EXPANDABLE
            End If
         Else
            prvGridRowType = GridRowType.UNEXPANDABLE
         End If
      End If
      RaiseEvent RowChanged(view, view.GetDataRow(e.RowHandle))
   End Sub

   ''' <summary>
   ''' Runs for every view the grid registers. Only views named ChildView get the per-relation
   ''' settings keyed by their level name, and these are applied between BeginUpdate and EndUpdate
   ''' so the view redraws once. If the master view has the behavior flag with value 16 set, it is
   ''' copied onto the detail view.
   ''' </summary>
   Private Sub CustomizeDetailView(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.ViewOperationEventArgs)
      If e.View.Name = "ChildView" Then
         Dim i As Integer
         e.View.BeginUpdate()
         Dim cView As GridView = CType(e.View, DevExpress.XtraGrid.Views.Grid.GridView)
         If (GridView2.BehaviorOptions And CType(16, DevExpress.XtraGrid.Views.Grid.BehaviorOptionsFlags)) <> 0 Then
            cView.BehaviorOptions = cView.BehaviorOptions Or CType(16, DevExpress.XtraGrid.Views.Grid.BehaviorOptionsFlags)
         End If

         If prvColumnVisible.Contains(e.View.LevelName) Then
            Dim cl As Object
            Dim lb As Integer
            Dim ub As Integer
            cl = prvColumnVisible.Item(cView.LevelName)
            lb = cl.GetLowerBound(0)
            ub = cl.GetUpperBound(0)
            For i = lb To ub
               ColumnVisible(cView, cl.GetValue(i)) = False
            Next
            cl = Nothing
         End If

         If prvColumnLocked.Contains(e.View.LevelName) Then
            Dim cl As Object
            Dim lb As Integer
            Dim ub As Integer
            cl = prvColumnLocked.Item(cView.LevelName)
            lb = cl.GetLowerBound(0)
            ub = cl.GetUpperBound(0)
            For i = lb To ub
               cView.Columns.Item(cl.Getvalue(i)).columnedit = Me.TextEditLocked
            Next
            cl = Nothing
         End If

         If prvColumnWidth.Contains(e.View.LevelName) Then
            Dim cl As Object
            Dim col As DevExpress.XtraGrid.Columns.GridColumn
            cl = prvColumnWidth.Item(cView.LevelName)
            For Each col In cView.Columns
               If col.VisibleIndex > -1 AndAlso col.VisibleIndex < cl.Length Then
                  cView.Columns.Item(col.AbsoluteIndex).Width = CInt(cl.getvalue(col.VisibleIndex))
               End If
            Next
            cl = Nothing
         End If

         If prvAutoRowHeight.Contains(e.View.LevelName) Then
            If CType(prvAutoRowHeight.Item(e.View.LevelName), Boolean) Then
               ' Attached to each registered detail view whose relation has the row-height flag
               ' set.
               AddHandler cView.CalcRowHeight, AddressOf ViewCalcRowHeight
            Else
               RemoveHandler cView.CalcRowHeight, AddressOf ViewCalcRowHeight
            End If
         End If
         ' Raised before EndUpdate so that changes made by subscribers fall inside the same update
         ' batch.
         RaiseEvent ExpandingDetailView(e)
         e.View.EndUpdate()
      End If
      ' Set for every registered view, including views not named ChildView.
      prvGridRowType = GridRowType.EXPANDED
   End Sub

   ''' <summary>
   ''' Builds one style from each row of StyleTab and adds it to the grid's styles under the row's
   ''' Codice value, which is the code the cell-style and row-height handlers look up. Colors are
   ''' stored as comma-separated red, green and blue values, e.g. "255,128,0" gives
   ''' Color.FromArgb(255,128,0).
   ''' </summary>
   Public Sub LoadStyles(ByRef StyleTab As AppDb.AppDbTable)
      Dim CurrStyle As DorleMex.Utils.ViewStyle
      Dim wFS As FontStyle = System.Drawing.FontStyle.Regular
      Dim wFont As Font
      Dim colorKey() As String
      'seleziono da db tabella stili e li metto nello style france

      StyleTab.MoveToFirst()
      While Not (StyleTab.NoMoreRows)
         CurrStyle = New DorleMex.Utils.ViewStyle
         CurrStyle.Options = DorleMex.Utils.StyleOptions.StyleEnabled

         ' Reset for each row so that font flags from one style do not carry into the next.
         wFS = FontStyle.Regular

         ' A font is built only when NomeFont is set; bold, italic, underline and strikeout are
         ' each added when their column holds T.
         If StyleTab.Item("NomeFont") IsNot DBNull.Value Then
            'costruisci font
            If StyleTab.Item("Grassetto") IsNot DBNull.Value AndAlso StyleTab.Item("Grassetto") = "T" Then wFS = wFS Or FontStyle.Bold
            If StyleTab.Item("Corsivo") IsNot DBNull.Value AndAlso StyleTab.Item("Corsivo") = "T" Then wFS = wFS Or FontStyle.Italic
            If StyleTab.Item("Sottolineato") IsNot DBNull.Value AndAlso StyleTab.Item("Sottolineato") = "T" Then wFS = wFS Or FontStyle.Underline
            If StyleTab.Item("Barrato") IsNot DBNull.Value AndAlso StyleTab.Item("Barrato") = "T" Then wFS = wFS Or FontStyle.Strikeout

            ' SizeFont must be present and convertible to Single whenever NomeFont is set,
            ' otherwise the conversion throws.
            wFont = New Font(StyleTab.Item("NomeFont").ToString(), CType(StyleTab.Item("SizeFont"), Single), wFS, GraphicsUnit.Point)

            CurrStyle.Font = wFont
            CurrStyle.Options = CurrStyle.Options Or DorleMex.Utils.StyleOptions.UseFont
         End If

         If Not StyleTab.Item("BackColor") Is DBNull.Value Then
            colorKey = Split(CType(StyleTab.Item("BackColor"), String), ",")
            CurrStyle.BackColor = System.Drawing.Color.FromArgb(CInt(colorKey(0)), CInt(colorKey(1)), CInt(colorKey(2)))
            CurrStyle.Options = CurrStyle.Options Or DorleMex.Utils.StyleOptions.UseBackColor
         End If

         If Not StyleTab.Item("ForeColor") Is DBNull.Value Then
            colorKey = Split(CType(StyleTab.Item("ForeColor"), String), ",")
            CurrStyle.ForeColor = System.Drawing.Color.FromArgb(CInt(colorKey(0)), CInt(colorKey(1)), CInt(colorKey(2)))
            CurrStyle.Options = CurrStyle.Options Or DorleMex.Utils.StyleOptions.UseForeColor
         End If

         Me.ListDataGrid.Styles.Add(StyleTab.Item("Codice").ToString(), CurrStyle)
         StyleTab.GetNextRow()
      End While
   End Sub


   ''' <summary>
   ''' Keeps the inner grid sized to the control minus the search-bar offset after each resize.
   ''' </summary>
   Private Sub AppGrid_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
      Me.Height = MyBase.Height
   End Sub

   ''' <summary>
   ''' With the search bar shown, the panel is disabled while a detail view or no view has focus,
   ''' because the search filter always acts on GridView2.
   ''' </summary>
   Private Sub ListDataGrid_KeyboardFocusViewChanged(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.ViewFocusEventArgs) Handles ListDataGrid.KeyboardFocusViewChanged
      If prvShowSearchBar AndAlso (e.View Is Nothing OrElse e.View.Name = "ChildView") Then
         Me.SearchPanel.Enabled = False
      Else
         Me.SearchPanel.Enabled = True
      End If
   End Sub

   Private Sub GridView2_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
   End Sub

   ''' <summary>
   ''' Collapses a master row that the grid reports as having no detail rows, so empty rows do not
   ''' stay open.
   ''' </summary>
   Private Sub CheckViewEmpty(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.MasterRowEmptyEventArgs)
      Dim view As DevExpress.XtraGrid.Views.Grid.GridView = CType(sender, DevExpress.XtraGrid.Views.Grid.GridView)
      If e.IsEmpty Then
         view.SetMasterRowExpanded(e.RowHandle, False)
      End If

   End Sub
   ''' <summary>
   ''' Sets each row's height from the font of the style named in its StyleColumnName column; rows
   ''' with no data row or an unknown style keep the default height. The Single font height is
   ''' rounded when stored in RowHeight, e.g. 15.6 becomes 16.
   ''' </summary>
   Private Sub ViewCalcRowHeight(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.RowHeightEventArgs)
      Dim view As DevExpress.XtraGrid.Views.Grid.GridView = CType(sender, DevExpress.XtraGrid.Views.Grid.GridView)
      Dim StyleFont As Font
      Dim row As DataRow = view.GetDataRow(e.RowHandle)
      If row Is Nothing Then Return
      Dim styleName As String = row(Me.prvStyleColumnName).ToString
      If Me.ListDataGrid.Styles.Contains(styleName) Then
         StyleFont = Me.ListDataGrid.Styles(styleName).Font
         e.RowHeight = StyleFont.GetHeight
      End If
   End Sub

   ''' <summary>
   ''' Chooses the menu in this order: a menu assigned to the view's key (__GridView2 for the
   ''' master, the level name for details), then FilterMenu for the master when UseFilterMenu is on,
   ''' then the grid's own menu only if UseNativeGridMenu is on; otherwise no menu appears.
   ''' </summary>
   Private Sub ViewShowGridMenu(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.GridMenuEventArgs)
      Dim view As DevExpress.XtraGrid.Views.Grid.GridView = CType(sender, DevExpress.XtraGrid.Views.Grid.GridView)
      Dim viewName As String
      If view.Equals(GridView2) Then
         viewName = "__GridView2"
      Else
         viewName = view.LevelName
      End If
      If prvViewContextMenu.Contains(viewName) Then
         e.Menu = CType(prvViewContextMenu.Item(viewName), Windows.Forms.ContextMenu)
      ElseIf prvUseFilterMenu And viewName = "__GridView2" Then
         e.Menu = FilterMenu
      ElseIf Not prvUseNativeGridMenu Then
         e.Allow = False
      End If
   End Sub


   ''' <summary>
   ''' Only a click on a column header changes the search column; the label then shows the chosen
   ''' caption and the previous search text is cleared.
   ''' </summary>
   Protected Sub ViewMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GridView2.MouseDown
      If prvShowSearchBar Then

         Dim view As DevExpress.XtraGrid.Views.Grid.GridView = CType(sender, DevExpress.XtraGrid.Views.Grid.GridView)
         Dim ghinfo As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo = view.CalcHitInfo(New System.Drawing.Point(e.X, e.Y))
         If ghinfo.HitTest = DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitTest.Column Then
            CurrColumnPos = ghinfo.Column.AbsoluteIndex
            SearchCol.Text = "Filtro : " & ghinfo.Column.Caption
            SearchEdit.Text = ""
         End If
      End If
   End Sub

   ''' <summary>
   ''' Enter applies the typed text to the selected column of GridView2.
   ''' </summary>
   Private Sub SearchEdit_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SearchEdit.KeyDown
      If e.KeyCode = Keys.Enter Then
         Me.ApplyColumnFilter(Me.GridView2, SearchEdit.Text)
      End If
   End Sub

   ''' <summary>
   ''' String columns get a prefix Like filter with single quotes doubled, so O'Br becomes Like
   ''' 'O''Br%'. Int16, Int32 and Decimal columns accept a number with an optional comparison
   ''' operator. Input that is not numeric leaves the current filter in place, and other column
   ''' types are ignored.
   ''' </summary>
   Private Sub ApplyColumnFilter(ByRef View As DevExpress.XtraGrid.Views.Grid.GridView, ByRef Parameter As String)
      If View.Columns.Item(CurrColumnPos).ColumnType.Name = "String" Then
         Dim CurrFilterInfo As ColumnFilterInfo
         CurrFilterInfo = New ColumnFilterInfo(ColumnFilterType.Custom, Nothing, View.Columns.Item(CurrColumnPos).FieldName & " Like '" & Replace(Parameter, "'", "''") & "%'")
         View.Columns.Item(CurrColumnPos).FilterInfo = CurrFilterInfo
      ElseIf View.Columns.Item(CurrColumnPos).ColumnType.Name = "Int16" Or View.Columns.Item(CurrColumnPos).ColumnType.Name = "Int32" Or View.Columns.Item(CurrColumnPos).ColumnType.Name = "Decimal" Then
         Dim CurrFilterInfo As ColumnFilterInfo
         Try
            Dim CustomIsNumber As Boolean
            ' Two-character operators are tested first: testing one character first would read
            ' >=10 as > followed by =10, which is not numeric, so no filter would be applied.
            CustomIsNumber = Parameter.StartsWith(">=") Or Parameter.StartsWith("<=") Or Parameter.StartsWith("<>")
            If CustomIsNumber Then
               CustomIsNumber = IsNumeric(Parameter.Substring(2))
               If CustomIsNumber Then
                  ' The operator and number are appended to the field name as typed, e.g. >=10
                  ' gives FieldName>=10.
                  CurrFilterInfo = New ColumnFilterInfo(ColumnFilterType.Custom, Nothing, View.Columns.Item(CurrColumnPos).FieldName & Parameter)
                  View.Columns.Item(CurrColumnPos).FilterInfo = CurrFilterInfo
               End If
            Else
               CustomIsNumber = Parameter.StartsWith(">") Or Parameter.StartsWith("<") Or Parameter.StartsWith("=")
               If CustomIsNumber Then
                  CustomIsNumber = IsNumeric(Parameter.Substring(1))
                  If CustomIsNumber Then
                     CurrFilterInfo = New ColumnFilterInfo(ColumnFilterType.Custom, Nothing, View.Columns.Item(CurrColumnPos).FieldName & Parameter)
                     View.Columns.Item(CurrColumnPos).FilterInfo = CurrFilterInfo
                  End If
               Else
                  ' A bare number becomes an equality test, e.g. 42 gives FieldName=42.
                  CustomIsNumber = IsNumeric(Parameter)
                  If CustomIsNumber Then
                     CurrFilterInfo = New ColumnFilterInfo(ColumnFilterType.Custom, Nothing, View.Columns.Item(CurrColumnPos).FieldName & "=" & Parameter)
                     View.Columns.Item(CurrColumnPos).FilterInfo = CurrFilterInfo
                  End If
               End If
            End If
         Catch ex As Exception
         End Try
      End If
   End Sub

   ''' <summary>
   ''' Filters a named column. It sets option flag 8 on GridView2 whatever view is passed, handles
   ''' only Int16 and Int32 among numeric types, and appends Parameter after = as given.
   ''' </summary>
   Public Sub ApplyColumnFilter(ByRef View As DevExpress.XtraGrid.Views.Grid.GridView, ByRef ColumnName As String, ByRef Parameter As String)
      Dim CurrColumn As DevExpress.XtraGrid.Columns.GridColumn
      If Not View.Columns.Item(ColumnName) Is Nothing Then
         GridView2.ViewOptions = GridView2.ViewOptions Or CType(8, DevExpress.XtraGrid.Views.Grid.ViewOptionsFlags)
         CurrColumn = View.Columns.Item(ColumnName)
         If CurrColumn.ColumnType.Name = "String" Then
            Dim CurrFilterInfo As DevExpress.XtraGrid.Columns.ColumnFilterInfo
            CurrFilterInfo = New ColumnFilterInfo(ColumnFilterType.Custom, Nothing, CurrColumn.FieldName & " Like '" & Replace(Parameter, "'", "''") & "%'")
            CurrColumn.FilterInfo = CurrFilterInfo
         ElseIf CurrColumn.ColumnType.Name = "Int16" Or CurrColumn.ColumnType.Name = "Int32" Then
            Dim CurrFilterInfo As ColumnFilterInfo
            CurrFilterInfo = New ColumnFilterInfo(ColumnFilterType.Custom, Nothing, CurrColumn.FieldName & "=" & Parameter)
            CurrColumn.FilterInfo = CurrFilterInfo
         End If
      End If
   End Sub

   ''' <summary>
   ''' Clears the filter on the column last picked by a header click; before any click, that is the
   ''' first column.
   ''' </summary>
   Public Sub RemoveColumnFilter(ByRef View As DevExpress.XtraGrid.Views.Grid.GridView)
      View.Columns.Item(CurrColumnPos).ClearFilter()
   End Sub
   Public Sub RemoveColumnFilter(ByRef View As DevExpress.XtraGrid.Views.Grid.GridView, ByRef ColumnName As String)
      If Not View.Columns.Item(ColumnName) Is Nothing Then
         View.Columns.Item(ColumnName).ClearFilter()
      End If
   End Sub

   ''' <summary>
   ''' Clears the filter on every column of the view.
   ''' </summary>
   Public Sub RemoveAllFilter(ByRef View As DevExpress.XtraGrid.Views.Grid.GridView)
      Dim CurrColumn As DevExpress.XtraGrid.Columns.GridColumn
      For Each CurrColumn In View.Columns
         CurrColumn.ClearFilter()
      Next
   End Sub

   ''' <summary>
   ''' Flips the menu item's check mark and shows or hides the search bar to match.
   ''' </summary>
   Private Sub ShowSearchBarItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowSearchBarItem.Click
      ShowSearchBarItem.Checked = Not ShowSearchBarItem.Checked
      ShowSearchBar = ShowSearchBarItem.Checked
   End Sub

   Private Sub DelColFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DelColFilter.Click
      Me.RemoveColumnFilter(GridView2)
   End Sub

   Private Sub DelAllFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DelAllFilter.Click
      Me.RemoveAllFilter(GridView2)
   End Sub


#End Region

#End Region

End Class
