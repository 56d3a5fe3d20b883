''' <summary>
''' A window holding one AppGrid, as the screens of 001 hold theirs.
''' </summary>
Friend Class GridForm
    Inherits Form

    Public ReadOnly Grid As New AppGrid

    Public Sub New()
        Me.ClientSize = New Size(560, 360)
        Grid.Dock = DockStyle.Fill
        Me.Controls.Add(Grid)
    End Sub

    ''' <summary>
    ''' Accounts with a type, as the account screens list them.
    ''' </summary>
    Public Shared Function Conti() As MemoryTable
        Dim t As New MemoryTable("Conti", "Codice", New DataColumn("Codice", GetType(Integer)), New DataColumn("Descrizione", GetType(String)), New DataColumn("Tipo", GetType(Integer)))
        t.Table.Rows.Add(1, "Cassa", 1)
        t.Table.Rows.Add(2, "Banca", 1)
        t.Table.Rows.Add(3, "Capitale", 2)
        t.Table.Rows.Add(4, "O'Brien crediti", 1)
        t.Table.AcceptChanges()
        Return t
    End Function
End Class
