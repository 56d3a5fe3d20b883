Namespace AppBase
Partial Public Class SelezionaAnagraficaXBRL

    Public Event SelezionaAnagraficaXBRL(ByVal RowSelected As System.Data.DataRow)

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Relays the base form's SelectedRow under this form's own event, so the caller receives the
    ''' picked row.
    ''' </summary>
    Private Sub SelezionaAnagraficaXBRL_SelectedRow(ByVal RowSelected As System.Data.DataRow) Handles Me.SelectedRow
        RaiseEvent SelezionaAnagraficaXBRL(RowSelected)
    End Sub

End Class
End Namespace
