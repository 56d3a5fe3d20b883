''' <summary>
''' A table class of the kind 003 holds, filled in memory instead of from the database.
''' </summary>
Friend Class MemoryTable
    Inherits AppDbTable

    Public Sub New(ByVal Name As String, ByVal Keys As String, ByVal ParamArray Columns() As DataColumn)
        MyBase.New(New AppDbConnection(ProviderSupported.MSSQL), Name)
        GetIntDataTable().Columns.AddRange(Columns)
        KeyFieldsList = Keys
    End Sub

    Public Function Table() As DataTable
        Return GetIntDataTable()
    End Function
End Class
