''' <summary>
''' Shows the rows a change will touch before it is applied. ViewDef() reads them through
''' Connection, ZoomName, FromString, FieldsNameList and OrderFieldsList; ViewDef(Table) shows a
''' table already read. Button1 closes with OK, Button2 with Cancel; AnteprimaButton, hidden until a
''' caller shows it, raises AnteprimaButtonClick.
''' </summary>
Public Class PreviewForm
    Inherits DorleMex.XtraEditors.XtraForm

    Public Event AnteprimaButtonClick()

    Private prvConnection As AppDbConnection
    Private prvZoomName As String
    Private prvFromString As String
    Private prvFieldsNameList As String = ""
    Private prvOrderFieldsList As String = ""

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public WriteOnly Property SetTitolo() As String
        Set(ByVal Value As String)
            Titolo.Text = Value
        End Set
    End Property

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

    Public WriteOnly Property FromString() As String
        Set(ByVal Value As String)
            prvFromString = Value
        End Set
    End Property

    Public WriteOnly Property FieldsNameList() As String
        Set(ByVal Value As String)
            prvFieldsNameList = Value
        End Set
    End Property

    Public WriteOnly Property OrderFieldsList() As String
        Set(ByVal Value As String)
            prvOrderFieldsList = Value
        End Set
    End Property

    Public Sub ViewDef()
        Dim Table As New AppDbTable(prvConnection, prvZoomName)
        Table.FromString = prvFromString
        Table.FieldsNameList = prvFieldsNameList
        Table.OrderFieldsList = prvOrderFieldsList
        Table.GetTable()
        ViewDef(Table)
    End Sub

    Public Sub ViewDef(ByVal Table As AppDbTable)
        ZoomGrid.DataSource = Table.GetDefaultView()
    End Sub

    ''' <summary>
    ''' Shows only the listed columns, in the order given.
    ''' </summary>
    Public WriteOnly Property VisibleColumnList() As String
        Set(ByVal Value As String)
            ZoomForm.ShowColumns(ZoomGrid, Value)
        End Set
    End Property

    Private Sub AnteprimaButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AnteprimaButton.Click
        RaiseEvent AnteprimaButtonClick()
    End Sub

End Class
