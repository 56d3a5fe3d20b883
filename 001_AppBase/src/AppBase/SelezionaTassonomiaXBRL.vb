Namespace AppBase
    ''' <summary>
    ''' Zoom that picks an XBRL taxonomy item to insert into a note as a tag; CheckBox1 asks for the closing tag. The chosen row comes
    ''' with that option in SelectedTassonomia.
    ''' </summary>
    Public Class SelezionaTassonomiaXBRL

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        Public Event SelectedTassonomia(ByVal RowSelected As DataRow, ByVal TagChiusura As Boolean)

        Private Sub SelezionaTassonomiaXBRL_SelectedRow(ByVal RowSelected As DataRow) Handles MyBase.SelectedRow
            RaiseEvent SelectedTassonomia(RowSelected, CheckBox1.Checked)
        End Sub

    End Class
End Namespace
