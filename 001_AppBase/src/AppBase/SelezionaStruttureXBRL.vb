' Exposes the DataRow at the focused row handle of ZoomGrid's GridView2 as the current selection.
Namespace AppBase
Partial Class SelezionaStruttureXBRL

    Public ReadOnly Property GetSelect() As DataRow
        Get
            Return Me.ZoomGrid.GridView2.GetDataRow(Me.ZoomGrid.GridView2.FocusedRowHandle)
        End Get
    End Property

End Class
End Namespace
