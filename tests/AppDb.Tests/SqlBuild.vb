''' <summary>
''' Lets the tests build a table's commands the way its own operations do, without a database:
''' no schema is read and the connection is never opened.
''' </summary>
Friend Module SqlBuild

    Public Function Table(ByVal Provider As ProviderSupported, ByVal Name As String) As AppDbTable
        Return New AppDbTable(New AppDbConnection(Provider), Name)
    End Function

    ''' <summary>
    ''' Runs the table's BuildSQlStr for the operation and returns the adapter command it filled.
    ''' </summary>
    Public Function Build(ByVal Tbl As AppDbTable, ByVal Op As AppDbTable.AvaiableOperationType) As AppDbCommand
        Dim Flags As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
        GetType(AppDbTable).GetMethod("BuildSQlStr", Flags, Nothing, New Type() {GetType(AppDbTable.AvaiableOperationType)}, Nothing).Invoke(Tbl, New Object() {Op})
        Dim Adapter As AppDbDataAdapter = CType(GetType(AppDbTable).GetMethod("GetIntDataAdapter", Flags).Invoke(Tbl, Nothing), AppDbDataAdapter)
        Select Case Op
            Case AppDbTable.AvaiableOperationType.DB_SELECT
                Return Adapter.SelectCommand
            Case AppDbTable.AvaiableOperationType.DB_INSERT
                Return Adapter.InsertCommand
            Case AppDbTable.AvaiableOperationType.DB_UPDATE
                Return Adapter.UpdateCommand
            Case Else
                Return Adapter.DeleteCommand
        End Select
    End Function

    ''' <summary>
    ''' The command's parameter names in order, comma separated.
    ''' </summary>
    Public Function Names(ByVal Cmd As AppDbCommand) As String
        Dim List As New ArrayList
        For i As Integer = 0 To Cmd.Parameters.Count - 1
            List.Add(Cmd.Parameters(i).ParameterName)
        Next
        Return Join(List.ToArray, ",")
    End Function

    ''' <summary>
    ''' The number of ? markers in a command text.
    ''' </summary>
    Public Function Markers(ByVal Text As String) As Integer
        Return Text.Split("?"c).Length - 1
    End Function

End Module
