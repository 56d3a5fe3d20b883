Namespace AppBase
    ''' <summary>
    ''' Zoom that picks an XBRL taxonomy item to insert into a note as a tag; CheckBox1 asks for the closing tag. The chosen row comes
    ''' with that option in SelectedTassonomia. OrderFieldsList, set before ViewDef, sorts the rows.
    ''' </summary>
    Public Class SelezionaTassonomiaXBRL

        Private prvOrderFieldsList As String = ""

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        Public Event SelectedTassonomia(ByVal RowSelected As DataRow, ByVal TagChiusura As Boolean)

        Public WriteOnly Property OrderFieldsList() As String
            Set(ByVal Value As String)
                prvOrderFieldsList = Value
            End Set
        End Property

        Public Shadows WriteOnly Property ViewDef() As String
            Set(ByVal Value As String)
                MyBase.ViewDef = Value
                CType(ZoomGrid.DataSource, DataView).Sort = prvOrderFieldsList
            End Set
        End Property

        Private Sub SelezionaTassonomiaXBRL_SelectedRow(ByVal RowSelected As DataRow) Handles MyBase.SelectedRow
            RaiseEvent SelectedTassonomia(RowSelected, CheckBox1.Checked)
        End Sub

    End Class
End Namespace
