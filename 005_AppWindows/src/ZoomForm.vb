''' <summary>
''' Pick-from-list window. Connection, ZoomName, FieldsNameList and WhereString are set first;
''' ViewDef (the FROM of the query) or ViewDefExtCmd (a whole select command) then fills the grid.
''' A double click or Enter on a row raises SelectedRow with that row and closes the window.
''' </summary>
Public Class ZoomForm
    Inherits System.Windows.Forms.Form

    Public Event SelectedRow(ByVal RowSelected As DataRow)

    ''' <summary>
    ''' Tipo of the Layout rows that open a note.
    ''' </summary>
    Public Enum ApertureLayout
        Nota = 2
    End Enum

    Private prvConnection As AppDbConnection
    Private prvZoomName As String
    Private prvFieldsNameList As String = ""
    Private prvWhereString As String = ""
    Private prvRowSelected As DataRow
    Private ZoomTable As AppDbTable

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public WriteOnly Property Connection() As AppDbConnection
        Set(ByVal Value As AppDbConnection)
            prvConnection = Value
        End Set
    End Property

    Public WriteOnly Property ZoomName() As String
        Set(ByVal Value As String)
            prvZoomName = Value
        End Set
    End Property

    Public WriteOnly Property FieldsNameList() As String
        Set(ByVal Value As String)
            prvFieldsNameList = Value
        End Set
    End Property

    Public WriteOnly Property WhereString() As String
        Set(ByVal Value As String)
            prvWhereString = Value
        End Set
    End Property

    Public WriteOnly Property ViewDef() As String
        Set(ByVal Value As String)
            ZoomTable = New AppDbTable(prvConnection, prvZoomName)
            ZoomTable.FromString = Value
            ZoomTable.FieldsNameList = prvFieldsNameList
            ZoomTable.WhereString = prvWhereString
            ZoomTable.GetTable()
            ZoomGrid.DataSource = ZoomTable.GetDefaultView()
        End Set
    End Property

    Public WriteOnly Property ViewDefExtCmd() As AppDbCommand
        Set(ByVal Value As AppDbCommand)
            ZoomTable = New AppDbTable(Value.Connection, prvZoomName)
            ZoomTable.SetExternalCommand(AppDbTable.AvaiableOperationType.DB_SELECT) = Value
            ZoomTable.GetTable()
            ZoomGrid.DataSource = ZoomTable.GetDefaultView()
        End Set
    End Property

    ''' <summary>
    ''' Shows only the listed columns, in the order given.
    ''' </summary>
    Public WriteOnly Property VisibleColumnList() As String
        Set(ByVal Value As String)
            ShowColumns(ZoomGrid, Value)
        End Set
    End Property

    Public ReadOnly Property RowSelected() As DataRow
        Get
            Return prvRowSelected
        End Get
    End Property

    Friend Shared Sub ShowColumns(ByVal Grid As AppComponents.AppGrid, ByVal ColumnList As String)
        Dim Column As DevExpress.XtraGrid.Columns.GridColumn
        Dim Names() As String = Split(ColumnList, ",")
        Dim i As Integer

        For Each Column In Grid.MasterView.Columns
            Column.VisibleIndex = -1
        Next
        For i = 0 To Names.Length - 1
            If Not Grid.MasterView.Columns(Names(i)) Is Nothing Then Grid.MasterView.Columns(Names(i)).VisibleIndex = i
        Next
    End Sub

    Private Sub SelectFocusedRow()
        Dim Row As DataRow = ZoomGrid.GridView2.GetDataRow(ZoomGrid.GridView2.FocusedRowHandle)

        ' Group rows and an empty list select nothing.
        If Row Is Nothing Then Return
        prvRowSelected = Row
        RaiseEvent SelectedRow(Row)
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub GridView2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridView2.DoubleClick
        SelectFocusedRow()
    End Sub

    Private Sub GridView2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles GridView2.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.Handled = True
            SelectFocusedRow()
        End If
    End Sub

End Class
