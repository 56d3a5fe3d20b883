' Checks whether a proposed merge of table cells is valid and keeps track of the merged regions
' already present. Each row becomes a Rectangle with X=PosCol, Y=PosRiga, Width=Larghezza and
' Height=Lunghezza. The RowChanged and RowDeleted handlers of the internal DataTable keep the
' CellRegion list in step with its rows, and Intersect tests a row against that list. Validating
' combines Intersect with two lookups through a TabelleCelle instance: one checks that the anchor
' cell exists, the other that the rest of the span is empty.
Imports AppDb
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Drawing
Public Class TabelleCelleUnione
    Inherits AppDb.AppDbTable

    ''' <summary>
    ''' Holds the rectangles of the merged regions recorded so far; only the event handlers below
    ''' change it.
    ''' </summary>
    Private CellRegion As New ArrayList
    Private WithEvents dt As DataTable
    Private prvCelle As TabelleCelle
    ''' <summary>
    ''' When True, RowChanged leaves CellRegion untouched; RowDeleted does not check this flag.
    ''' </summary>
    Private prvRemoveCHK As Boolean = False
    ''' <summary>
    ''' Defaults to False, which makes Validating accept every row with ErrorCode 0.
    ''' </summary>
    Public ActivateValidating As Boolean

    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)

        MyBase.FromString = "TabelleCelleUnione"
        KeyFieldsList = "Codice,PosRiga,PosCol"
        LoadDefaultValue = True
        DefaultValues("Larghezza") = 0
        DefaultValues("Lunghezza") = 0
        dt = GetIntDataTable()
        ' A separate TabelleCelle object that Validating uses to query the cells of the same
        ' Codice.
        prvCelle = New TabelleCelle(DataAdapterConn, "TCU_Celle")

    End Sub

    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, ByVal RemoveCHK As Boolean)
        Me.New(DataAdapterConn, Name)

        prvRemoveCHK = RemoveCHK
    End Sub

    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property

    Public ReadOnly Property GetDataTable() As DataTable
        Get
            Return GetIntDataTable()
        End Get
    End Property

    Public Overrides Function Validating()
        Dim RegioneOccupata As Boolean
        Dim Ok As Boolean

        If Not ActivateValidating Then
            ErrorCode = 0
            Return True
        End If

        ' ErrorCode 1 means the region overlaps another merge, 2 means no cell exists at the
        ' anchor, and 3 means other cells lie inside the span; 2 is reported before 3.
        If Not GetCurrentRow() Is Nothing Then
            If Intersect(GetCurrentRow) Then
                ErrorCode = 1 'Celle già unite
                Return False
            End If
            prvCelle.WhereString = "Codice=? And PosRiga=? And PosCol=?"
            prvCelle(0) = Item("Codice")
            prvCelle(1) = Item("PosRiga")
            prvCelle(2) = Item("PosCol")
            prvCelle.GetTable(True)
            If prvCelle.RecordCount > 0 Then Ok = True

            ' For PosRiga 2, Lunghezza 3, PosCol 1 and Larghezza 2, the span covers rows 2–4 and
            ' columns 1–2.
            prvCelle.WhereString = "Codice=? And PosRiga>=? And PosRiga<=? And PosCol>=? And PosCol<=?"
            prvCelle(0) = Item("Codice")
            prvCelle(1) = Item("PosRiga")
            prvCelle(2) = Item("PosRiga") + Item("Lunghezza") - 1
            prvCelle(3) = Item("PosCol")
            prvCelle(4) = Item("PosCol") + Item("Larghezza") - 1
            prvCelle.GetTable(True)
            If prvCelle.RecordCount > 0 Then

                ' When the anchor cell exists, this count includes it, so only a count above 1
                ' means other cells are inside; without the anchor, any count marks the region
                ' occupied.
                If Not Ok Or prvCelle.RecordCount > 1 Then
                    RegioneOccupata = True
                End If
            End If

            If Not Ok Then
                ErrorCode = 2  'Manca una cella
                Return False
            End If

            If RegioneOccupata Then
                ErrorCode = 3  'Cella non vuota
                Return False
            End If

            ErrorCode = 0
            Return True
        End If


    End Function

    ''' <summary>
    ''' For example, a region at column 1, row 2, 2 wide and 3 long meets a stored 1x1 rectangle at
    ''' column 2, row 4; a stored rectangle equal to the row's original values is skipped.
    ''' </summary>
    Public Function Intersect(ByRef CellUnion As DataRow) As Boolean
        Dim I As Boolean = False
        Dim Rettangolo As New Rectangle(CellUnion("PosCol"), CellUnion("PosRiga"), CellUnion("Larghezza"), CellUnion("Lunghezza"))
        ' The region a stored row already has is its own, not an overlap.
        Dim Proprio As Rectangle
        If CellUnion.HasVersion(DataRowVersion.Original) Then Proprio = New Rectangle(CellUnion("PosCol", DataRowVersion.Original), CellUnion("PosRiga", DataRowVersion.Original), CellUnion("Larghezza", DataRowVersion.Original), CellUnion("Lunghezza", DataRowVersion.Original))

        For Each Rettangolo1 As Rectangle In CellRegion
            If Rettangolo1.IntersectsWith(Rettangolo) And Not Rettangolo1.Equals(Proprio) Then
                I = True
            End If
        Next

        Return I
    End Function

    Public Function GetCellRegion() As ArrayList
        Return CellRegion
    End Function


    Private Sub dt_RowChanged(ByVal sender As Object, ByVal e As System.Data.DataRowChangeEventArgs) Handles dt.RowChanged
        If prvRemoveCHK Then Exit Sub

        Dim DRow As DataRow = e.Row
        Select Case e.Action
            ' A new row whose region overlaps an existing one is not recorded, so later Intersect
            ' calls ignore it.
            Case DataRowAction.Add
                If Intersect(DRow) = False Then
                    CellRegion.Add(New Rectangle(DRow("PosCol"), DRow("PosRiga"), DRow("Larghezza"), DRow("Lunghezza")))
                End If
            Case DataRowAction.Delete
                ' The rectangle must already be in the list; if IndexOf finds none, it returns -1
                ' and RemoveAt throws.
                CellRegion.RemoveAt(CellRegion.IndexOf(New Rectangle(DRow("PosCol"), DRow("PosRiga"), DRow("Larghezza"), DRow("Lunghezza"))))
            ' Swaps the rectangle built from the original values for one built from the current
            ' values; Remove does nothing if the old one is absent.
            Case DataRowAction.Commit
                If DRow.HasVersion(DataRowVersion.Original) Then
                    CellRegion.Remove(New Rectangle(DRow("PosCol", DataRowVersion.Original), DRow("PosRiga", DataRowVersion.Original), DRow("Larghezza", DataRowVersion.Original), DRow("Lunghezza", DataRowVersion.Original)))
                    If Intersect(DRow) = False Then
                        CellRegion.Add(New Rectangle(DRow("PosCol"), DRow("PosRiga"), DRow("Larghezza"), DRow("Lunghezza")))
                    End If
                End If
        End Select
    End Sub

    Private Sub dt_RowDeleted(ByVal sender As Object, ByVal e As System.Data.DataRowChangeEventArgs) Handles dt.RowDeleted
        Dim DRow As DataRow = e.Row

        If e.Action = DataRowAction.Delete Then
            ' A deleted row has no current version, so the rectangle is rebuilt from its original
            ' values.
            CellRegion.RemoveAt(CellRegion.IndexOf(New Rectangle(DRow("PosCol", DataRowVersion.Original), DRow("PosRiga", DataRowVersion.Original), DRow("Larghezza", DataRowVersion.Original), DRow("Lunghezza", DataRowVersion.Original))))
        End If
    End Sub

    Public Sub GetTableSchema()
        MyBase.GetTableSchema()
    End Sub

End Class
