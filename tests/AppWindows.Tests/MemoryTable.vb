''' <summary>
''' A table class of the kind 003 holds, filled by the test instead of read from a database. Saving
''' accepts the changes, as a write to the database leaves them.
''' </summary>
Friend Class MemoryTable
    Inherits AppDbTable

    ''' <summary>
    ''' The number of saves.
    ''' </summary>
    Public Saved As Integer
    ''' <summary>
    ''' The answer of the row check made before a save.
    ''' </summary>
    Public Valid As Boolean = True

    Public Sub New(ByVal Name As String, ByVal Keys As String, ByVal ParamArray Columns() As DataColumn)
        MyBase.New(New AppDbConnection(ProviderSupported.MSSQL), Name)
        GetIntDataTable().Columns.AddRange(Columns)
        KeyFieldsList = Keys
    End Sub

    Public Function Table() As DataTable
        Return GetIntDataTable()
    End Function

    ''' <summary>
    ''' As after a read, the first row is the current one.
    ''' </summary>
    Public Overrides Function GetTable()
        MoveToFirst()
        Return Table.Rows.Count
    End Function

    Public Overrides Function Update()
        Table.AcceptChanges()
        Saved += 1
    End Function

    Public Overrides Function Validating()
        Return Valid
    End Function
End Class
