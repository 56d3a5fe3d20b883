Public Class AppDbTable

    ''' <summary>
    ''' Values are bit indexes into SQlStrBuildState and ExternalCommand: 0 select, 1 insert, 2
    ''' update, 4 delete. Index 3 is unused, which is why both arrays hold five bits.
    ''' Update(DataTable, Boolean, ...) also tests them as flags, so insert, update and delete may
    ''' be Or-ed there. DB_SELECT is zero and cannot be tested as a flag.
    ''' </summary>
    Public Enum AvaiableOperationType As Integer
        DB_SELECT = &H0
        DB_INSERT = &H1
        DB_UPDATE = &H2
        DB_DELETE = &H4
    End Enum

    Public Enum ParameterTypeAvaiable
        INTERNAL = &H0
        EXTERNAL = &H1
    End Enum

#Region " private member variables "

    Private CurrDbAdapter As AppDbDataAdapter           ' current db adapter object
    Private CurrParam As AppDbDataParameter             ' helper object used to create table command parameter
    Private SelectCmd As AppDbCommand                   ' select command
    Private InsertCmd As AppDbCommand                   ' insert command
    Private UpdateCmd As AppDbCommand                   ' update command
    Private DeleteCmd As AppDbCommand                   ' delete command
    Private SchemaSelectCmd As AppDbCommand             ' schema select command
    ''' <summary>
    ''' One bit per AvaiableOperationType value. True means that command's text and parameters are
    ''' current. Setters that change fields, keys, where or from text clear the bits they affect, so
    ''' the next use rebuilds.
    ''' </summary>
    Private SQlStrBuildState As New BitArray(5, False)  ' build state of the SQL commands
    Private ExternalCommand As New BitArray(5, False)   ' true if is used an external command
    Private BuildState As Boolean = False               ' table schema load state
    Private prvFieldsName As New ArrayList              ' select fields name
    Private prvUpdateFields As New ArrayList            ' update fields
    Private prvInsertFields As New ArrayList            ' insert fields
    Private prvKeyFields As New ArrayList               ' key fields list
    Private prvOrderFields As New ArrayList             ' order by fields name
    Private prvParam As New ArrayList                   ' create list parameter update, insert, delete
    Private prvDefaultValues As New SortedList          ' store default value from table schema
    Private prvFromString As String                     ' from string
    Private prvWhereString As String                    ' where string
    Private prvUseWhereForUpdate As Boolean = False     ' true if replace the where for update
    Private prvUseIndexForUpdate As Boolean = True      ' true if use index for update
    Private prvTableName As String                      ' table name
    Private RecordPos As Integer                        ' current record position
    Private WithEvents CurrTable As DataTable           ' datatable object
    Private CurrRow As DataRow                          ' store the current row
    Private prvNoMoreRows As Boolean = True             ' true if no more rows available
    Private prvCheckDataBeforeUpdate As Boolean = False ' true if check data before update
    Private prvErrorCode As Integer                     ' internal error code
    Private prvParameterType As ParameterTypeAvaiable   ' parameter type
    Private BookMark As Integer                         ' position saved for next use
    Private prvSetPrimaryKey As Boolean = False         ' true if use KeyField for set Table primary key
    Private prvLoadDefaultValue As Boolean = False      ' load default value from schema
    Private disposedValue As Boolean                    ' true if the object is already disposed

#End Region

#Region " public member variables "

    Public ReadOnly Property TableName() As String
        Get
            Return prvTableName
        End Get
    End Property

    Public Property WhereString() As String
        ' read the where string
        Get
            Return prvWhereString
        End Get
        ' set the where string
        Set(ByVal Value As String)
            prvWhereString = Value
            ' invalidate the string builder bit array because the where condition
            ' can have different values respect to previous one
            SQlStrBuildState.SetAll(False)
        End Set
    End Property

    Public Overridable Property FromString() As String
        ' read the from string
        Get
            Return prvFromString
        End Get
        ' insert the from condition and remove the subsequent selection
        ' (or filter condition if ParameterType = .EXTERNAL) and set the command string
        ' to "" for the string builder
        Set(ByVal Value As String)
            ' An empty value restores the table name. Changing the source drops the DataTable
            ' columns and rows, every command parameter (including values set through Param) and
            ' the field list. Param values must be set again afterwards.
            If Value = "" Then
                prvFromString = prvTableName
            Else
                prvFromString = Value
            End If
            ' remove the value of datatable
            CurrTable.Reset()
            ' remove the parameters
            SelectCmd.Parameters.Clear()
            InsertCmd.Parameters.Clear()
            DeleteCmd.Parameters.Clear()
            UpdateCmd.Parameters.Clear()
            ' set the buildstate to false in order set parameter again
            BuildState = False                 ' invalidate the table schema
            SQlStrBuildState.SetAll(False)     ' invalidate the string builder bit array
            prvFieldsName.Clear()              ' remove the current fields selected that are no more valid
            prvParam.Clear()                   ' remove the param list
        End Set
    End Property

    Public Property FieldsName(ByVal index As Integer) As String
        ' read the field name at index
        Get
            Return CType(prvFieldsName.Item(index), String)
        End Get
        ' set at field name at index
        Set(ByVal Value As String)
            ' Gaps are filled with empty names: setting index 3 on an empty list gives "", "", "",
            ' Value. Only the schema is invalidated; BuildDataTable then clears the SQL bits.
            If index >= prvFieldsName.Count Then
                ' fill unused field with empty string
                For i As Integer = prvFieldsName.Count To index
                    prvFieldsName.Add("")
                Next
            End If
            ' if the ArrayList capacity is not sufficient it 
            ' will automatically allocate new memory
            prvFieldsName.Item(index) = Value
            ' invalidate the table schema. Need to call BuildDataTable for update it
            BuildState = False
        End Set
    End Property

    Public Property FieldsNameList() As String
        ' read the fieldsname list
        Get
            Return Join(prvFieldsName.ToArray, ",")
        End Get
        ' reset the fields list and fill the list with the new value
        Set(ByVal Value As String)
            ' clear the list
            prvFieldsName.Clear()
            ' set to false in order to build the new DataTable Schema
            BuildState = False
            ' An empty value leaves the field list empty, so the schema and the select use every
            ' column ("*").
            If Value <> "" Then
                Dim AStr() As String = Split(Value, ",")
                For i As Integer = AStr.GetLowerBound(0) To AStr.GetUpperBound(0)
                    FieldsName(i) = AStr(i)
                Next
            End If
        End Set
    End Property

    Public Property UpdateFields(ByVal index As Integer) As String
        ' read the update field name at index
        Get
            Return CType(prvUpdateFields.Item(index), String)
        End Get
        ' set the UpdateFields collection
        Set(ByVal Value As String)
            If index >= prvUpdateFields.Count Then
                ' fill unused fields with empty string
                For i As Integer = prvUpdateFields.Count To index
                    prvUpdateFields.Add("")
                Next
            End If
            prvUpdateFields.Item(index) = Value
            ' the ArrayList capacity is not sufficient for the new index value will automatically increased.
            ' Force the UpdateCmd.CommandText reconstruction for the next use.
            SQlStrBuildState.Set(AvaiableOperationType.DB_UPDATE, False)
        End Set
    End Property

    Public WriteOnly Property UpdateFiledsList() As String
        Set(ByVal Value As String)
            Dim AStr() As String

            ' An empty value still yields one empty entry, because Split returns one zero-length
            ' element. It is not treated as a clear.
            prvUpdateFields.Clear()
            AStr = Split(Value, ",")
            ' build the new update list
            For i As Integer = AStr.GetLowerBound(0) To AStr.GetUpperBound(0)
                prvUpdateFields.Add(AStr(i))
            Next
            ' Force the UpdateCmd.CommandText reconstruction for the next use.
            SQlStrBuildState.Set(AvaiableOperationType.DB_UPDATE, False)
        End Set
    End Property

    Public Property InsertFields(ByVal index As Integer) As String
        ' read the insert field name at index
        Get
            Return CType(prvInsertFields.Item(index), String)
        End Get
        ' set the update insert collection
        Set(ByVal Value As String)
            If index >= prvInsertFields.Count Then
                ' fill unused field with empty string
                For i As Integer = prvInsertFields.Count To index
                    prvInsertFields.Add("")
                Next
            End If
            prvInsertFields.Item(index) = Value
            ' the ArrayList capacity is not sufficient for the new index value will automatically increased.
            ' Force the InsertCmd.CommandText reconstruction for the next use.
            SQlStrBuildState.Set(AvaiableOperationType.DB_INSERT, False)
        End Set
    End Property

    Public WriteOnly Property InsertFieldsList()
        Set(ByVal Value)
            Dim AStr() As String

            ' Appends to the current insert list; it does not clear it first.
            AStr = Split(CType(Value, String), ",")
            For i As Integer = AStr.GetLowerBound(0) To AStr.GetUpperBound(0)
                prvInsertFields.Add(AStr(i))
            Next
            ' Force the InsertCmd.CommandText reconstruction for the next use.
            SQlStrBuildState.Set(AvaiableOperationType.DB_INSERT, False)
        End Set
    End Property

    Public Property KeyFields(ByVal index As Integer) As String
        ' read the key field name at index
        Get
            Return CType(prvKeyFields.Item(index), String)
        End Get
        ' set the key collection
        Set(ByVal Value As String)
            If index >= prvKeyFields.Count Then
                ' fill unused field with empty string
                For i As Integer = prvKeyFields.Count To index
                    prvKeyFields.Add("")
                Next
            End If
            prvKeyFields.Item(index) = Value
            ' the ArrayList capacity is not sufficient for the new index value will automatically increased.
            ' Force the InsertCmd.CommandText and UpdateCmd.CommandText reconstruction for the next use.
            SQlStrBuildState.Set(AvaiableOperationType.DB_INSERT, False)
            SQlStrBuildState.Set(AvaiableOperationType.DB_UPDATE, False)
        End Set
    End Property

    Public Property KeyFieldsList() As String
        ' read the keyfields list
        Get
            Return Join(prvKeyFields.ToArray, ",")
        End Get
        ' reset the key list and fill the list with the new value
        Set(ByVal Value As String)
            Dim AStr() As String

            prvKeyFields.Clear()
            AStr = Split(Value, ",")
            For i As Integer = AStr.GetLowerBound(0) To AStr.GetUpperBound(0)
                prvKeyFields.Add(AStr(i))
            Next
            ' Force the DeleteCmd and UpdateCmd commands reconstruction for the next use.
            SQlStrBuildState.Set(AvaiableOperationType.DB_DELETE, False)
            SQlStrBuildState.Set(AvaiableOperationType.DB_UPDATE, False)
        End Set
    End Property

    Public ReadOnly Property KeyFieldsCount()
        Get
            Return prvKeyFields.Count
        End Get
    End Property

    Public Property OrderFields(ByVal index As Integer) As String
        ' read the List of Columns used to sort the records of the table
        Get
            Return CType(prvOrderFields.Item(index), String)
        End Get
        ' set the order collection
        Set(ByVal Value As String)
            If index >= prvOrderFields.Count Then
                ' fill unused field with empty string
                For i As Integer = prvOrderFields.Count To index
                    prvOrderFields.Add("")
                Next
            End If
            prvOrderFields.Item(index) = Value
            ' the ArrayList capacity is not sufficient for the new index value will automatically increased.
            ' Force the SelectCmd.CommandText reconstruction for the next use.
            SQlStrBuildState.Set(AvaiableOperationType.DB_SELECT, False)
        End Set
    End Property

    Public Property OrderFieldsList() As String
        ' read the OrderField list
        Get
            Return Join(prvOrderFields.ToArray, ",")
        End Get
        ' reset the order list and fill the list with the new value. Set "" to delete
        ' an existing value
        Set(ByVal Value As String)
            Dim AStr() As String

            prvOrderFields.Clear()
            SQlStrBuildState.Set(AvaiableOperationType.DB_SELECT, False)
            If Value <> "" Then
                AStr = Split(Value, ",")
                For i As Integer = AStr.GetLowerBound(0) To AStr.GetUpperBound(0)
                    prvOrderFields.Add(AStr(i))
                Next
            End If
        End Set
    End Property

    Public Property UseWhereForUpdate() As Boolean
        Get
            Return prvUseWhereForUpdate
        End Get
        Set(ByVal Value As Boolean)
            ' The two modes are complements: setting one sets the other to the opposite. Both
            ' discard all parameters, including Param values.
            prvUseWhereForUpdate = Value
            prvUseIndexForUpdate = Not Value
            SelectCmd.Parameters.Clear()
            InsertCmd.Parameters.Clear()
            DeleteCmd.Parameters.Clear()
            UpdateCmd.Parameters.Clear()
            prvParam.Clear()
            SQlStrBuildState.Set(AvaiableOperationType.DB_DELETE, False)
            SQlStrBuildState.Set(AvaiableOperationType.DB_UPDATE, False)
        End Set
    End Property

    Public Property UseIndexForUpdate() As Boolean
        Get
            Return prvUseIndexForUpdate
        End Get
        Set(ByVal Value As Boolean)
            prvUseIndexForUpdate = Value
            prvUseWhereForUpdate = Not Value
            SelectCmd.Parameters.Clear()
            InsertCmd.Parameters.Clear()
            DeleteCmd.Parameters.Clear()
            UpdateCmd.Parameters.Clear()
            prvParam.Clear()
            SQlStrBuildState.Set(AvaiableOperationType.DB_DELETE, False)
            SQlStrBuildState.Set(AvaiableOperationType.DB_UPDATE, False)
        End Set
    End Property

    Public Property Param(ByVal index As Integer) As Object
        Get
            Return prvParam(index)
        End Get
        Set(ByVal Value As Object)
            Dim ParameterName As String

            ' Index 2 gives "@_param2".
            ParameterName = "@_param" + index.ToString
            ' Each new index adds one slot, so indexes must be set in order 0, 1, 2 and so on. The
            ' same parameter is added to all four commands, so a value set once applies to every
            ' command that uses it.
            If prvParam.Count <= index Then
                prvParam.Add(Nothing)
                BuildParameter(SelectCmd, ParameterName)
                BuildParameter(InsertCmd, ParameterName)
                BuildParameter(UpdateCmd, ParameterName)
                BuildParameter(DeleteCmd, ParameterName)
            End If
            prvParam(index) = Value
            SelectCmd.Parameters(ParameterName).Value = Value
            InsertCmd.Parameters(ParameterName).Value = Value
            UpdateCmd.Parameters(ParameterName).Value = Value
            DeleteCmd.Parameters(ParameterName).Value = Value
        End Set
    End Property

    Public Property Param(ByVal index As Integer, ByVal ParamType As DbType, ByVal Size As Integer) As Object
        Get
            Return prvParam(index)
        End Get
        Set(ByVal Value As Object)
            Dim ParameterName As String

            ' build the parameter name
            ParameterName = "@_param" + index.ToString
            If prvParam.Count <= index Then
                prvParam.Add(Nothing)
                BuildParameter(SelectCmd, ParameterName, ParamType, Size)
                BuildParameter(InsertCmd, ParameterName, ParamType, Size)
                BuildParameter(UpdateCmd, ParameterName, ParamType, Size)
                BuildParameter(DeleteCmd, ParameterName, ParamType, Size)
            End If
            prvParam(index) = Value
            SelectCmd.Parameters(ParameterName).Value = Value
            InsertCmd.Parameters(ParameterName).Value = Value
            UpdateCmd.Parameters(ParameterName).Value = Value
            DeleteCmd.Parameters(ParameterName).Value = Value
        End Set
    End Property

    Public Property Param(ByVal index As Integer, ByVal ParamType As DbType, ByVal Precision As Integer, ByVal Scale As Integer) As Object
        Get
            Return prvParam(index)
        End Get
        Set(ByVal Value As Object)
            Dim ParameterName As String

            ' build the parameter name
            ParameterName = "@_param" + index.ToString
            If prvParam.Count <= index Then
                prvParam.Add(Nothing)
                BuildParameter(SelectCmd, ParameterName, ParamType, Precision, Scale)
                BuildParameter(InsertCmd, ParameterName, ParamType, Precision, Scale)
                BuildParameter(UpdateCmd, ParameterName, ParamType, Precision, Scale)
                BuildParameter(DeleteCmd, ParameterName, ParamType, Precision, Scale)
            End If
            prvParam(index) = Value
            SelectCmd.Parameters(ParameterName).Value = Value
            InsertCmd.Parameters(ParameterName).Value = Value
            UpdateCmd.Parameters(ParameterName).Value = Value
            DeleteCmd.Parameters(ParameterName).Value = Value
        End Set
    End Property

    Public Property Param(ByVal index As Integer, ByVal ParamType As DbType) As Object
        ' read the parameter value
        Get
            Return prvParam(index)
        End Get
        Set(ByVal Value As Object)
            ' Delegates with Size 0.
            Param(index, ParamType, 0) = Value
        End Set
    End Property

    Public Property ParameterType() As ParameterTypeAvaiable
        Get
            Return prvParameterType
        End Get
        Set(ByVal Value As ParameterTypeAvaiable)
            ' The same value returns early, so already built commands are kept.
            If prvParameterType = Value Then
                Exit Property
            End If
            prvParameterType = Value
            ' set the SelectCmd.CommandText, InsertCmd.CommandText, UpdateCmd.CommandText and
            ' DeleteCmd.CommandText to "" for the automatic update that will be happen
            ' for the next use
            SelectCmd.CommandText = ""
            InsertCmd.CommandText = ""
            UpdateCmd.CommandText = ""
            DeleteCmd.CommandText = ""
            ' force the reconstruction of all the commands for the next usage
            SQlStrBuildState.Set(AvaiableOperationType.DB_DELETE, False)
            SQlStrBuildState.Set(AvaiableOperationType.DB_UPDATE, False)
            SQlStrBuildState.Set(AvaiableOperationType.DB_INSERT, False)
            SQlStrBuildState.Set(AvaiableOperationType.DB_SELECT, False)
        End Set
    End Property

    Public WriteOnly Property SetExternalCommand(ByVal CommandType As AvaiableOperationType) As AppDbCommand
        Set(ByVal Value As AppDbCommand)
            ' Nothing gives the operation back to the internal command and lets BuildSQlStr build
            ' it again.
            If Value Is Nothing Then
                ' restore the internal command setted by AppDbTable object
                Select Case CommandType
                    Case AvaiableOperationType.DB_DELETE
                        CurrDbAdapter.DeleteCommand = DeleteCmd
                    Case AvaiableOperationType.DB_INSERT
                        CurrDbAdapter.InsertCommand = InsertCmd
                    Case AvaiableOperationType.DB_SELECT
                        CurrDbAdapter.SelectCommand = SelectCmd
                    Case AvaiableOperationType.DB_UPDATE
                        CurrDbAdapter.UpdateCommand = UpdateCmd
                End Select
                ' The enum value is used directly as the bit index.
                ExternalCommand.Set(CType(CommandType, Integer), False)
            Else
                ' set the table command with an external command
                Select Case CommandType
                    Case AvaiableOperationType.DB_DELETE
                        CurrDbAdapter.DeleteCommand = Value
                    Case AvaiableOperationType.DB_INSERT
                        CurrDbAdapter.InsertCommand = Value
                    Case AvaiableOperationType.DB_SELECT
                        CurrDbAdapter.SelectCommand = Value
                    Case AvaiableOperationType.DB_UPDATE
                        CurrDbAdapter.UpdateCommand = Value
                End Select
                ExternalCommand.Set(CType(CommandType, Integer), True)
            End If
        End Set
    End Property

    Public ReadOnly Property NoMoreRows()
        ' read if there are more rows in table.
        ' Return True if no more rows have to be read.
        Get
            Return prvNoMoreRows
        End Get
    End Property

    Public Property CheckDataBeforeUpdate() As Boolean
        ' read if the data have to be checked before update
        Get
            Return prvCheckDataBeforeUpdate
        End Get
        ' set if the data have to be checked before update
        Set(ByVal Value As Boolean)
            prvCheckDataBeforeUpdate = Value
        End Set
    End Property

    ''' <summary>
    ''' Rows marked Deleted but not yet saved are still counted. Rows from GetNewRow are not counted
    ''' until Insert.
    ''' </summary>
    Public ReadOnly Property RecordCount()
        ' return the number of records. The value won't change when a field value is modified
        Get
            Return CurrTable.Rows.Count
        End Get
    End Property

    Default Public Property Item(ByVal FieldName As String)
        ' set/get the value of specified FieldName
        Get
            ' Reading with no current row gives Nothing; writing then throws.
            If CurrRow Is Nothing Then
                Return Nothing
            End If
            Return CurrRow.Item(FieldName)
        End Get
        Set(ByVal Value)
            CurrRow.Item(FieldName) = Value
        End Set
    End Property

    Public Property DefaultValues(ByVal FieldName As String)
        Get
            Return prvDefaultValues(FieldName)
        End Get
        Set(ByVal Value)
            ' SortedList returns Nothing for a missing key; that decides between Add and replace.
            If prvDefaultValues.Item(FieldName) Is Nothing Then
                prvDefaultValues.Add(FieldName, Value)
            Else
                prvDefaultValues(FieldName) = Value
            End If
        End Set
    End Property

    Default Public ReadOnly Property Item(ByVal FieldName As String, ByVal Version As DataRowVersion)
        ' read the value of specified FieldName in the specified row version
        Get
            Return CurrRow.Item(FieldName, Version)
        End Get
    End Property

    Public ReadOnly Property GetFieldInfo(ByVal Fieldname As String, ByVal PropertyName As String) As Object
        ' read the value of the named property of the column Fieldname
        Get
            ' PropertyName must name a public property of DataColumn, such as "MaxLength" or
            ' "AllowDBNull".
            Return GetType(DataColumn).GetProperty(PropertyName).GetValue(CurrTable.Columns(Fieldname), Nothing)
        End Get
    End Property

    Public ReadOnly Property MaxLength(ByVal ColumnName As String) As Integer
        ' read the max length of the column
        Get
            Return CurrTable.Columns(ColumnName).MaxLength
        End Get
    End Property

    Protected Friend ReadOnly Property RowState() As DataRowState
        ' read the state of the current row
        Get
            Return CurrRow.RowState
        End Get
    End Property

    ''' <summary>
    ''' Setting False makes the next operation reload the schema.
    ''' </summary>
    Protected Friend Property TableBuildState() As Boolean
        Get
            Return BuildState
        End Get
        Set(ByVal Value As Boolean)
            BuildState = Value
        End Set
    End Property

    Public Property LoadDefaultValue() As Boolean
        Get
            Return prvLoadDefaultValue
        End Get
        Set(ByVal Value As Boolean)
            prvLoadDefaultValue = Value
        End Set
    End Property

#End Region

#Region " Constructor/Destructor "

    ''' <summary>
    ''' Builds its own adapter and four commands on the given connection. SetPrimaryKey decides
    ''' whether the key fields become the DataTable primary key when the schema is built.
    ''' </summary>
    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, ByVal SetPrimaryKey As Boolean)
        CurrDbAdapter = New AppDbDataAdapter(DataAdapterConn.ProviderType)
        CurrTable = New DataTable(Name)
        prvTableName = Name
        prvFromString = Name
        SelectCmd = New AppDbCommand(DataAdapterConn.ProviderType)
        SelectCmd.Connection = DataAdapterConn
        InsertCmd = New AppDbCommand(DataAdapterConn.ProviderType)
        InsertCmd.Connection = DataAdapterConn
        UpdateCmd = New AppDbCommand(DataAdapterConn.ProviderType)
        UpdateCmd.Connection = DataAdapterConn
        DeleteCmd = New AppDbCommand(DataAdapterConn.ProviderType)
        DeleteCmd.Connection = DataAdapterConn
        SchemaSelectCmd = New AppDbCommand(DataAdapterConn.ProviderType)
        SchemaSelectCmd.Connection = DataAdapterConn
        ' set the dataAdapter command with internal command
        CurrDbAdapter.SelectCommand = SelectCmd
        CurrDbAdapter.InsertCommand = InsertCmd
        CurrDbAdapter.UpdateCommand = UpdateCmd
        CurrDbAdapter.DeleteCommand = DeleteCmd
        prvSetPrimaryKey = SetPrimaryKey
    End Sub

    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String)
        Me.New(DataAdapterConn, Name, False)
    End Sub

    ''' <summary>
    ''' Shares the adapter's existing commands. Dispose disposes those commands as well.
    ''' </summary>
    Public Sub New(ByRef DataAdapterObj As AppDbDataAdapter, ByVal Name As String)
        CurrDbAdapter = DataAdapterObj
        CurrTable = New DataTable(Name)
        prvTableName = Name
        prvFromString = Name
        SelectCmd = CurrDbAdapter.SelectCommand
        InsertCmd = CurrDbAdapter.InsertCommand
        UpdateCmd = CurrDbAdapter.UpdateCommand
        DeleteCmd = CurrDbAdapter.DeleteCommand
        ' prvSetPrimaryKey keep the default value
    End Sub

    ''' <summary>
    ''' Shares the adapter, and so the commands, of another AppDbTable.
    ''' </summary>
    Private Sub New(ByRef AppDbTableObj As AppDbTable, ByVal Name As String)
        CurrDbAdapter = AppDbTableObj.GetIntDataAdapter
        CurrTable = New DataTable(Name)
        prvTableName = Name
        prvFromString = Name
        SelectCmd = CurrDbAdapter.SelectCommand
        InsertCmd = CurrDbAdapter.InsertCommand
        UpdateCmd = CurrDbAdapter.UpdateCommand
        DeleteCmd = CurrDbAdapter.DeleteCommand
        ' prvSetPrimaryKey keep the default value
    End Sub

#End Region

#Region " Method "

    Public Overridable Function GetTable(ByVal ClearTable As Boolean) As Integer
        ' perform select opertion and retrieve the row count.
        ' if ClearTable parameter set to true the datatable will
        ' be cleared using clear method otherwise retrive only new rows.
        ' 
        ' if SQLStrBuildState for SELECT OPERATION is not set
        ' the select command was not build or some features are modified
        ' and a new buiding phase is required
        ' the code is more simply setting BuildState to false but I prefer to
        ' use more low calling in order to speedup the operation because the
        ' table schema will be rebuilded only when necessary
        If Not BuildState Then
            ' The schema step must come before the select is built. BuildDataTable leaves a TOP 1
            ' text in SelectCmd and clears every build bit.
            BuildDataTable()
        End If
        If Not SQlStrBuildState.Get(AvaiableOperationType.DB_SELECT) Then
            BuildSQlStr(AvaiableOperationType.DB_SELECT)
        End If
        ' With ClearTable False the loaded rows stay. Fill refreshes rows that match on a primary
        ' key and appends the rest.
        If ClearTable Then
            CurrTable.Clear()
        End If
        ' return the number of rows succesfully inserted in data table
        GetTable = CurrDbAdapter.Fill(CurrTable)
        ' Navigation restarts at position 0. CurrRow is left unchanged when the table is empty.
        RecordPos = 0
        ' move to the first available row
        If CurrTable.Rows.Count > 0 Then
            CurrRow = CurrTable.Rows(0)
            prvNoMoreRows = False
        Else
            prvNoMoreRows = True
        End If
    End Function

    Public Overridable Function GetTable()
        GetTable(True)
    End Function


    Protected Friend Function GetTableSchema()
        BuildDataTable()
    End Function


    ''' <summary>
    ''' Positions run from 0 to Rows.Count - 1. With 3 rows, a call at position 2 returns False and
    ''' sets NoMoreRows. A row marked Deleted can become current.
    ''' </summary>
    Public Function GetNextRow() As Boolean
        ' return true if was read the next row in the table
        If RecordPos >= CurrTable.Rows.Count - 1 Then
            GetNextRow = False
            prvNoMoreRows = True
        Else
            RecordPos = RecordPos + 1
            CurrRow = CurrTable.Rows.Item(RecordPos)
            GetNextRow = True
            prvNoMoreRows = False
        End If
    End Function

    Public Function Compute(ByVal expression As String, ByVal filter As String)
        ' see Framework documentation for DataTable.Compute()
        Compute = CurrTable.Compute(expression, filter)
    End Function

    Public Function MoveToFirst() As Boolean
        ' move to the first row of table
        RecordPos = 0
        If CurrTable.Rows.Count > 0 Then
            CurrRow = CurrTable.Rows(0)
            prvNoMoreRows = False
        Else
            prvNoMoreRows = True
        End If
    End Function

    Protected Friend Sub uncheckedMoveTo(ByRef CurrentRow As DataRow)
        CurrRow = CurrentRow
    End Sub

    Public Function SetBookMark()
        ' set the current position as a bookmark
        BookMark = RecordPos
    End Function

    ''' <summary>
    ''' Only CurrRow moves; RecordPos stays, so GetNextRow continues from the position held before
    ''' the jump. BookMark must still be a valid row index.
    ''' </summary>
    Public Function GoToBookMark()
        ' moves table to the row previously marked by the bookmark.
        CurrRow = CurrTable.Rows.Item(BookMark)
    End Function

    ''' <summary>
    ''' Value must list the key values in KeyFields order. When nothing matches, Find returns
    ''' Nothing and there is no current row. Setting the primary key throws if loaded rows repeat a
    ''' key.
    ''' </summary>
    Public Function SeekRow(ByRef Value() As Object)
        ' search the row matching Value with KeyField

        ' set the primary key if is not already setted
        If CurrTable.PrimaryKey.Length = 0 Then
            Dim Key(prvKeyFields.Count - 1) As DataColumn
            For i As Integer = 0 To prvKeyFields.Count - 1
                Key(i) = CurrTable.Columns.Item(prvKeyFields.Item(i))
            Next
            CurrTable.PrimaryKey = Key
        End If
        CurrRow = CurrTable.Rows.Find(Value)
    End Function

    ''' <summary>
    ''' The new row is detached: it is not counted or saved until Insert adds it.
    ''' </summary>
    Public Function GetNewRow() As Boolean
        ' create a new row. In order to really add the new row use
        ' AppDbtable.Insert method
        If Not BuildState Then
            BuildDataTable()
        End If
        CurrRow = CurrTable.NewRow
        ' if prvLoadDefaultValue is setted load the default value
        ' on the new row from the table schema
        If prvLoadDefaultValue Then
            LoadDefaultValueFromSchema()
        End If
    End Function

    Public Overridable Function Update()
        ' perform update of data table changes in order to update
        ' the database.
        Update(prvFromString)
    End Function

    ''' <summary>
    ''' Insert, update and delete are all built first, because the adapter picks a command by each
    ''' row's state.
    ''' </summary>
    Protected Overridable Function Update(ByRef FromString As String)
        ' perform update of data table changes in order to update
        ' the database passing a from string. This function
        ' can be used for update a dataset.
        prvErrorCode = 0
        ' if is necessary the datatable structure is extracted from source database
        If Not BuildState Then
            BuildDataTable()
        End If
        If Not SQlStrBuildState.Get(AvaiableOperationType.DB_INSERT) Then
            BuildSQlStr(AvaiableOperationType.DB_INSERT, FromString)
        End If
        If Not SQlStrBuildState.Get(AvaiableOperationType.DB_UPDATE) Then
            BuildSQlStr(AvaiableOperationType.DB_UPDATE, FromString)
        End If
        If Not SQlStrBuildState.Get(AvaiableOperationType.DB_DELETE) Then
            BuildSQlStr(AvaiableOperationType.DB_DELETE, FromString)
        End If
        CurrDbAdapter.Update(CurrTable)
    End Function

    ''' <summary>
    ''' Runs this table's commands row by row against another DataTable: modified rows first, then
    ''' deleted, then added. Parameter values come from each row's SourceColumn and SourceVersion,
    ''' so deleted rows still supply their original values. Row states change only when
    ''' AcceptChanges is True.
    ''' </summary>
    Public Function Update(ByRef ExternalDataTable As DataTable, ByVal AcceptChanges As Boolean, ByVal CommandType As AvaiableOperationType)
        ' perform manual update of external datatable changes in order to update the
        ' database using the commands associated/built by this AppDbTable object without
        ' change the state of ExternalDataTable rows.
        '
        Dim record As DataRow
        Dim row As DataRow()
        Dim i As Integer
        Dim k As Integer
        Dim Current As AppDbDataParameter

        ' construct the command for this data table for the
        ' correct building of insert,update and delete command
        BuildCommands()
        If (CommandType And AvaiableOperationType.DB_UPDATE) <> 0 Then
            row = ExternalDataTable.Select("", "", DataViewRowState.ModifiedCurrent)
            For i = 0 To row.Length - 1
                record = row(i)
                For k = 0 To UpdateCmd.Parameters.Count - 1
                    Current = UpdateCmd.Parameters(k)
                    Current.Value = record.Item(Current.SourceColumn, Current.SourceVersion)
                Next
                CurrDbAdapter.UpdateCommand.ExecuteNonQuery()
                record = Nothing
            Next
        End If

        If (CommandType And AvaiableOperationType.DB_DELETE) <> 0 Then
            row = ExternalDataTable.Select("", "", DataViewRowState.Deleted)
            For i = 0 To row.Length - 1
                With DeleteCmd.Parameters
                    For k = 0 To .Count - 1
                        .Item(k).Value = row(i).Item(.Item(k).SourceColumn, .Item(k).SourceVersion)
                    Next
                    CurrDbAdapter.DeleteCommand.ExecuteNonQuery()
                End With
            Next
        End If

        If (CommandType And AvaiableOperationType.DB_INSERT) <> 0 Then
            row = ExternalDataTable.Select("", "", DataViewRowState.Added)
            For i = 0 To row.Length - 1
                With InsertCmd.Parameters
                    For k = 0 To .Count - 1
                        .Item(k).Value = row(i).Item(.Item(k).SourceColumn, .Item(k).SourceVersion)
                    Next
                    CurrDbAdapter.InsertCommand.ExecuteNonQuery()
                End With
            Next
        End If

        ' update the source rows
        If AcceptChanges Then
            Dim currentrows As DataRow()
            ' AcceptChanges on a Deleted row removes it from ExternalDataTable. Added and modified
            ' rows become Unchanged.
            currentrows = ExternalDataTable.Select("", "", DataViewRowState.Added Or DataViewRowState.Deleted Or DataViewRowState.ModifiedCurrent)
            For i = 0 To currentrows.Length - 1
                record = currentrows(i)
                record.AcceptChanges()
            Next
        End If
    End Function

    ''' <summary>
    ''' Sends up to packetsize UPDATE statements, separated by ";", in one command. Only
    ''' ModifiedCurrent rows are sent, and their row states are left as they are. packetsize must be
    ''' at least 1, because i only advances inside the inner loop. Example: 7 modified rows,
    ''' packetsize 3, two fields and one key give three round trips of 3, 3 and 1 statements, the
    ''' first with 9 parameters.
    ''' </summary>
    Public Function UpdateMult(ByRef externaldatatable As DataTable, ByVal packetsize As Integer)
        ' perform updates making a group of sended statements during
        ' one database roundtrip with one string command. 
        Dim M As String
        Dim T As String
        Dim i As Integer
        Dim j As Integer
        Dim where As String
        Dim rows As DataRow() = externaldatatable.Select("", "", DataViewRowState.ModifiedCurrent)
        ' The adapter's update command is borrowed for the batch. Its parameters and text are saved
        ' here and put back in the Finally block, even when a statement fails.
        Dim MultCmd As AppDbCommand = CurrDbAdapter.UpdateCommand
        Dim SavedParams As New ArrayList
        Dim SavedText As String = MultCmd.CommandText
        Dim Values As New ArrayList
        Dim MultParam As AppDbDataParameter

        For p As Integer = 0 To MultCmd.Parameters.Count - 1
            SavedParams.Add(MultCmd.Parameters.Item(p))
        Next
        Try
            i = 0
            Do While i < rows.Length
                For j = 0 To packetsize - 1
                    Dim row As DataRow = rows(i)
                    T = "UPDATE " & prvFromString & " SET "
                    For y As Integer = 0 To prvFieldsName.Count - 1
                        T = T & prvFieldsName.Item(y) & "=?,"
                        ' Values are collected in the same order as the ? markers: each row's SET
                        ' fields with current values, then its key fields with original values.
                        Values.Add(row.Item(prvFieldsName.Item(y), DataRowVersion.Current))
                    Next
                    where = " WHERE "
                    For y As Integer = 0 To prvKeyFields.Count - 1
                        where = where & prvKeyFields.Item(y) & "=? And "
                        Values.Add(row.Item(prvKeyFields.Item(y), DataRowVersion.Original))
                    Next
                    ' Drops the trailing comma of the SET list and the trailing " And " (5
                    ' characters) of the key list.
                    T = T.Substring(0, T.Length - 1) & where.Substring(0, where.Length - 5)
                    M = M & T & ";"
                    row = Nothing
                    i += 1
                    If i >= rows.Length Then
                        Exit For
                    End If
                Next
                MultCmd.Parameters.Clear()
                For p As Integer = 0 To Values.Count - 1
                    MultParam = CType(MultCmd.CreateParameter, AppDbDataParameter)
                    ' Names only need to be distinct; binding follows the order of addition.
                    MultParam.ParameterName = "@_mult" & p.ToString
                    MultParam.Value = Values.Item(p)
                    MultCmd.Parameters.Add(MultParam)
                Next
                MultCmd.CommandText = M
                MultCmd.ExecuteNonQuery()
                M = ""
                Values.Clear()
            Loop
        Finally
            ' restore the parameters of the update command
            MultCmd.Parameters.Clear()
            For p As Integer = 0 To SavedParams.Count - 1
                MultCmd.Parameters.Add(CType(SavedParams.Item(p), AppDbDataParameter))
            Next
            MultCmd.CommandText = SavedText
        End Try
    End Function

    ''' <summary>
    ''' Saves only CurrRow, using the command that matches its state.
    ''' </summary>
    Public Function UpdateCurrent()
        ' perform update on the current row
        Dim row(0) As DataRow

        ' rebuild command if necessary
        If Not BuildState Then
            BuildDataTable()
        End If
        If Not SQlStrBuildState.Get(AvaiableOperationType.DB_DELETE) Then
            BuildSQlStr(AvaiableOperationType.DB_DELETE)
        End If
        If Not SQlStrBuildState.Get(AvaiableOperationType.DB_INSERT) Then
            BuildSQlStr(AvaiableOperationType.DB_INSERT)
        End If
        If Not SQlStrBuildState.Get(AvaiableOperationType.DB_UPDATE) Then
            BuildSQlStr(AvaiableOperationType.DB_UPDATE)
        End If
        row(0) = CurrRow
        CurrDbAdapter.Update(row)
    End Function

    ''' <summary>
    ''' Adding checks the table's constraints. A duplicate key surfaces as AppDbViolatedIndex
    ''' carrying the table name.
    ''' </summary>
    Public Overridable Function Insert()
        ' add the current row at the end of the row collection
        Try
            CurrTable.Rows.Add(CurrRow)
        Catch oException As System.Data.ConstraintException
            Throw (New AppDbViolatedIndex(oException, TableName))
        End Try
    End Function

    ''' <summary>
    ''' A row added since the last save is removed outright. A loaded row is only marked Deleted
    ''' until Update.
    ''' </summary>
    Public Overridable Function Delete()
        ' delete the current row
        CurrRow.Delete()
        CurrRow = Nothing
    End Function

    ''' <summary>
    ''' Rows added since the last accept are removed, so CurrRow may be left on a detached row.
    ''' </summary>
    Public Function Undo()
        ' Reject all changes in the data table. See the relative
        ' RejectChanges method of DataTable class
        CurrTable.RejectChanges()
    End Function

    ''' <summary>
    ''' The cast relies on matching numeric values: Unchanged, Added and Deleted map to themselves,
    ''' and Modified maps to ModifiedCurrent.
    ''' </summary>
    Public Function SelectRowChanged(ByVal Type As System.Data.DataRowState) As DataRow()
        ' return rows that are changed. The type is one of datarowstate enumeration
        SelectRowChanged = CurrTable.Select("", "", CType(Type, System.Data.DataViewRowState))
    End Function

    Public Function SelectRow(ByRef Filter As String) As DataRow()
        ' Get an array of DataRow objects, filtered,
        ' sorted and matching against the current dataviewrowstate
        SelectRow = CurrTable.Select(Filter)
    End Function

    ''' <summary>
    ''' Overwrites, on the current row, every field that has a stored default.
    ''' </summary>
    Friend Sub LoadDefaultValueFromSchema()
        ' load default value from schema
        For i As Integer = 0 To prvDefaultValues.Count - 1
            CurrRow.Item(prvDefaultValues.GetKey(i)) = prvDefaultValues.GetByIndex(i)
        Next
    End Sub

    Public Function BuildCommands()
        ' rebuild the commands in order to use the correct number of parameters
        If Not SQlStrBuildState.Get(AvaiableOperationType.DB_DELETE) Then
            BuildSQlStr(AvaiableOperationType.DB_DELETE)
        End If
        If Not SQlStrBuildState.Get(AvaiableOperationType.DB_INSERT) Then
            BuildSQlStr(AvaiableOperationType.DB_INSERT)
        End If
        If Not SQlStrBuildState.Get(AvaiableOperationType.DB_UPDATE) Then
            BuildSQlStr(AvaiableOperationType.DB_UPDATE)
        End If
    End Function

    ''' <summary>
    ''' Runs whichever command the adapter holds, internal or external, with the parameter values
    ''' already set. Returns -1 for select and 0 for any other value.
    ''' </summary>
    Public Function ExecDirectCommand(ByVal CommandType As AvaiableOperationType) As Integer
        ' execute immediately one of the commands INSERT/UPDATE/DELETE

        If Not BuildState Then
            BuildDataTable()
        End If
        Select Case CommandType
            Case AvaiableOperationType.DB_DELETE
                If Not SQlStrBuildState.Get(AvaiableOperationType.DB_DELETE) Then
                    BuildSQlStr(AvaiableOperationType.DB_DELETE)
                End If
                ' execute the current command
                ExecDirectCommand = CurrDbAdapter.DeleteCommand.ExecuteNonQuery
            Case AvaiableOperationType.DB_INSERT
                If Not SQlStrBuildState.Get(AvaiableOperationType.DB_INSERT) Then
                    BuildSQlStr(AvaiableOperationType.DB_INSERT)
                End If
                ' execute the current command
                ExecDirectCommand = CurrDbAdapter.InsertCommand.ExecuteNonQuery
            Case AvaiableOperationType.DB_UPDATE
                If Not SQlStrBuildState.Get(AvaiableOperationType.DB_UPDATE) Then
                    BuildSQlStr(AvaiableOperationType.DB_UPDATE)
                End If
                ' execute the current command
                ExecDirectCommand = CurrDbAdapter.UpdateCommand.ExecuteNonQuery
            Case AvaiableOperationType.DB_SELECT
                ' unable to execute select operation; select only update schema
                ExecDirectCommand = -1
                Exit Function
            Case Else
                Exit Function
        End Select
    End Function

    Protected Friend Function GetIntDataTable() As DataTable
        GetIntDataTable = CurrTable
    End Function

    Public Function GetDefaultView() As DataView
        GetDefaultView = CurrTable.DefaultView
    End Function

    ''' <summary>
    ''' Override to check the data before saving. The base version always returns True.
    ''' </summary>
    Public Overridable Function Validating()
        ' main validating function. Insert here the
        ' instruction for control the data before update
        ' Return True if the data is correct 
        Validating = True
    End Function

    ''' <summary>
    ''' Disposes the table and the four commands; the adapter and SchemaSelectCmd are not disposed.
    ''' A second call does nothing.
    ''' </summary>
    Public Sub Dispose()
        If Not disposedValue Then
            CurrTable.Dispose()
            CurrTable = Nothing
            ' remove command object
            SelectCmd.Dispose()
            SelectCmd = Nothing
            InsertCmd.Dispose()
            InsertCmd = Nothing
            UpdateCmd.Dispose()
            UpdateCmd = Nothing
            DeleteCmd.Dispose()
            DeleteCmd = Nothing
            SQlStrBuildState = Nothing
            ExternalCommand = Nothing
            disposedValue = True
        End If
    End Sub

    Protected Friend Function GetIntDataAdapter() As AppDbDataAdapter
        ' return the reference of the internal CurrDbAdapter
        GetIntDataAdapter = CurrDbAdapter
    End Function

    Public Function GetCurrentRow() As DataRow
        ' return the reference to current row
        GetCurrentRow = CurrRow
    End Function

    Public Overridable Sub ImportFrom(ByRef SourceTable As AppDbTable)
        Dim IntAcceptChangesDuringFill As Boolean
        Dim IntSelectCommand As AppDbCommand
        ' if is necessary the select string is constructed
        If Not SourceTable.SQlStrBuildState.Get(AvaiableOperationType.DB_SELECT) Then
            SourceTable.BuildSQlStr(AvaiableOperationType.DB_SELECT)
        End If
        ' if is necessary the datatable structure is extracted from source database 
        If Not BuildState Then
            BuildDataTable()
        End If
        ' With AcceptChangesDuringFill off, imported rows stay Added, so a later Update inserts
        ' them into this table. The source's select command is swapped in only for this Fill and
        ' then put back.
        IntAcceptChangesDuringFill = CurrDbAdapter.AcceptChangesDuringFill
        CurrDbAdapter.AcceptChangesDuringFill = False
        IntSelectCommand = CurrDbAdapter.SelectCommand
        CurrDbAdapter.SelectCommand = SourceTable.CurrDbAdapter.SelectCommand
        CurrDbAdapter.Fill(CurrTable)
        CurrDbAdapter.AcceptChangesDuringFill = IntAcceptChangesDuringFill
        CurrDbAdapter.SelectCommand = IntSelectCommand
    End Sub

#End Region

#Region " Private Method "

    Protected Function BuildSQlStr(ByVal SQLOpType As AvaiableOperationType)
        BuildSQlStr(SQLOpType, prvFromString)
    End Function

    Private Function BuildSQlStr(ByVal SQLOpType As AvaiableOperationType, ByRef FromString As String)
        Dim AndStr As String = ""
        Dim SQLStr As String
        Dim SQLStrInsert As String
        Dim SQLStrSelect As String
        Dim SQLStrUpdate As String
        Dim SQLFields As String
        Dim SQLParamList As String = ""
        Dim WhereParam As String
        Dim WhereIndex As String
        Dim i As Integer
        Dim hasWhere As Boolean = False
        Dim Items As ArrayList

        ' if the commandObject is defined by user is not necessary
        ' build the statement because the statement is built by user
        If ExternalCommand.Get(CType(SQLOpType, Integer)) Then
            SQlStrBuildState.Set(CType(SQLOpType, Integer), True)
            Exit Function
        End If
        Select Case SQLOpType
            ' build the correct sql statement
            Case AvaiableOperationType.DB_DELETE
                ' this build field the DeleteCmd with the parameter
                SQLStr = "DELETE FROM " & FromString
                ' The user where text and the key constraint are joined with AND. When no key
                ' constraint is used, AndStr is reset so only the where text remains.
                If prvUseWhereForUpdate And prvWhereString <> "" Then
                    AndStr = " AND "
                    WhereParam = prvWhereString
                    hasWhere = True
                End If
                ' write the constraint
                If prvUseIndexForUpdate And prvKeyFields.Count > 0 Then
                    WhereIndex = BuildWhereIndexString(DeleteCmd, prvKeyFields, 0)
                    hasWhere = True
                Else
                    AndStr = ""
                End If
                If hasWhere Then
                    SQLStr = SQLStr & " WHERE " & WhereParam & AndStr & WhereIndex
                End If
                DeleteCmd.CommandText = SQLStr
            Case AvaiableOperationType.DB_INSERT
                ' The select field list is used when no insert fields are given.
                If prvInsertFields.Count > 0 Then
                    Items = prvInsertFields
                Else
                    Items = prvFieldsName
                End If
                SQLFields = Join(Items.ToArray, ",")
                ' build the param list
                For i = 0 To Items.Count - 1
                    Select Case prvParameterType
                        Case ParameterTypeAvaiable.INTERNAL
                            ' insert the parameters in order
                            If i > InsertCmd.Parameters.Count - 1 OrElse _
                                (i < InsertCmd.Parameters.Count AndAlso _
                                InsertCmd.Parameters.Item(i).ParameterName <> "@" & Items.Item(i)) Then
                                CurrParam = CType(InsertCmd.CreateParameter, AppDbDataParameter)
                                CurrParam.ParameterName = "@" & Items.Item(i)
                                CurrParam.SourceColumn = CType(Items.Item(i), String)
                                CurrParam.SourceVersion = DataRowVersion.Current
                                InsertCmd.Parameters.Insert(i, CurrParam)
                            End If
                        Case ParameterTypeAvaiable.EXTERNAL
                    End Select
                    ' The markers are positional ?, so values bind by their place in
                    ' InsertCmd.Parameters, not by name. The name check above only decides whether
                    ' the parameter at index i can be reused.
                    SQLParamList += "?,"
                Next
                ' The trailing comma is cut: three fields give VALUES (?,?,?).
                SQLStrInsert = "INSERT INTO " & FromString & "(" & SQLFields & ") VALUES (" & _
                SQLParamList.Substring(0, SQLParamList.Length - 1) & ")"
                InsertCmd.CommandText = SQLStrInsert
            Case AvaiableOperationType.DB_SELECT
                ' the fields list for select
                If prvFieldsName.Count = 0 Then
                    SQLFields = "*"
                Else
                    SQLFields = Join(prvFieldsName.ToArray, ",")
                End If
                ' base select statement
                SQLStrSelect = "SELECT " + SQLFields + " FROM " + FromString
                ' add the where constraint
                If prvWhereString <> "" Then
                    SQLStrSelect += " WHERE " + prvWhereString
                End If
                ' add the order constraint
                If prvOrderFields.Count > 0 Then
                    SQLStrSelect += " ORDER BY " + Join(prvOrderFields.ToArray, ",")
                End If
                ' associate the select command text
                SelectCmd.CommandText = SQLStrSelect
            Case AvaiableOperationType.DB_UPDATE
                ' used the fields list for the update if no fields will be specified
                ' is used the fields list for select statement
                If prvUpdateFields.Count > 0 Then
                    Items = prvUpdateFields
                Else
                    Items = prvFieldsName
                End If
                ' build the strings
                SQLFields = Join(Items.ToArray, "=?,")
                ' build the param list if the UpdateCmd.Parameters already exists will be
                ' found with the same name and not added
                Select Case prvParameterType
                    Case ParameterTypeAvaiable.INTERNAL
                        ' insert the parameters in order
                        For i = 0 To Items.Count - 1
                            If i > UpdateCmd.Parameters.Count - 1 OrElse _
                            (i < UpdateCmd.Parameters.Count AndAlso _
                            UpdateCmd.Parameters.Item(i).ParameterName <> "@" & Items.Item(i)) Then
                                UpdateCmd.Parameters.RemoveAt("@" & Items.Item(i))
                                CurrParam = CType(UpdateCmd.CreateParameter, AppDbDataParameter)
                                CurrParam.ParameterName = "@" & Items.Item(i)
                                CurrParam.SourceColumn = CType(Items.Item(i), String)
                                CurrParam.SourceVersion = DataRowVersion.Current
                                UpdateCmd.Parameters.Insert(i, CurrParam)
                            End If
                        Next
                    Case ParameterTypeAvaiable.EXTERNAL
                        ' parameters are built externally
                End Select
                SQLFields += "=?"
                ' construct sql update statement with parameters
                SQLStrUpdate = "UPDATE " & FromString & " SET " & SQLFields
                ' add the constraint
                If prvUseWhereForUpdate And prvWhereString <> "" Then
                    WhereParam = prvWhereString
                    AndStr = " AND "
                    hasWhere = True
                End If
                If prvUseIndexForUpdate And prvKeyFields.Count > 0 Then
                    ' After the loop i equals Items.Count, so key parameters go right after the
                    ' SET parameters, in the same order as the ? markers. With fields a,b and key
                    ' id the text is "UPDATE t SET a=?,b=? WHERE id=?" and the parameters are @a,
                    ' @b, @pk_id.
                    WhereIndex = BuildWhereIndexString(UpdateCmd, prvKeyFields, i)
                    hasWhere = True
                Else
                    AndStr = ""
                End If
                If hasWhere Then
                    SQLStrUpdate = SQLStrUpdate & " WHERE " & WhereParam & AndStr & WhereIndex
                End If
                ' associate the update command text
                UpdateCmd.CommandText = SQLStrUpdate
        End Select
        ' set the command is builded
        SQlStrBuildState.Set(CType(SQLOpType, Integer), True)
    End Function

    Private Sub BuildWhereString(ByRef Command As AppDbCommand)
        Dim j As Integer = 0
        Dim i As Integer = 1

        i = InStr(i, prvWhereString, "?")
        ' build the manual param where
        ' this function used always appdbtable is associated
        ' with a global ado connection
        Do While i > 0
            CurrParam = CType(Command.CreateParameter, AppDbDataParameter)
            CurrParam.ParameterName = "@_param" & j.ToString
            Command.Parameters.Add(CurrParam)
            i = InStr(i + 1, prvWhereString, "?")
            j = j + 1
        Loop
    End Sub

    Private Function BuildParameter(ByRef Command As AppDbCommand, ByVal ParameterName As String) As AppDbDataParameter
        Dim CurrentParam As AppDbDataParameter
        CurrentParam = CType(Command.CreateParameter, AppDbDataParameter)
        CurrentParam.ParameterName = ParameterName
        Command.Parameters.Add(CurrentParam)
        BuildParameter = CurrentParam
    End Function

    Private Function BuildParameter(ByRef Command As AppDbCommand, ByVal ParameterName As String, ByVal ParamType As DbType, _
                                                                   ByVal Size As Integer) As AppDbDataParameter
        Dim CurrentParam As AppDbDataParameter
        CurrentParam = CType(Command.CreateParameter, AppDbDataParameter)
        CurrentParam.ParameterName = ParameterName
        CurrentParam.DbType = ParamType
        CurrentParam.Size = Size
        Command.Parameters.Add(CurrentParam)
        BuildParameter = CurrentParam
    End Function

    Private Function BuildParameter(ByRef Command As AppDbCommand, ByVal ParameterName As String, ByVal ParamType As DbType, _
                                                      ByVal Precision As Integer, ByVal Scale As Integer) As AppDbDataParameter
        Dim CurrentParam As AppDbDataParameter
        CurrentParam = CType(Command.CreateParameter, AppDbDataParameter)
        CurrentParam.ParameterName = ParameterName
        CurrentParam.DbType = ParamType
        CurrentParam.Precision = CType(Precision, Byte)
        CurrentParam.Scale = CType(Scale, Byte)
        Command.Parameters.Add(CurrentParam)
        BuildParameter = CurrentParam
    End Function

    Private Function BuildWhereIndexString(ByRef Command As AppDbCommand, ByRef KeyField As ArrayList) As String
        ' build the key constraint
        BuildWhereIndexString = BuildWhereIndexString(Command, KeyField, Command.Parameters.Count)
    End Function

    Private Function BuildWhereIndexString(ByRef Command As AppDbCommand, ByRef KeyField As ArrayList, ByVal BeforeIndex As Integer) As String
        Dim CurrentParam As AppDbDataParameter
        Dim i As Integer

        Select Case prvParameterType
            Case ParameterTypeAvaiable.INTERNAL
                For i = 0 To KeyField.Count - 1
                    ' insert the where parameters in order
                    If i + BeforeIndex > Command.Parameters.Count - 1 OrElse _
                    (i + BeforeIndex < Command.Parameters.Count AndAlso _
                    Command.Parameters.Item(i + BeforeIndex).ParameterName <> "@pk_" & KeyField.Item(i)) Then
                        CurrentParam = CType(Command.CreateParameter, AppDbDataParameter)
                        CurrentParam.ParameterName = "@pk_" & KeyField.Item(i)
                        CurrentParam.SourceColumn = CType(KeyField.Item(i), String)
                        ' The original version makes the WHERE match the row as it was read, even
                        ' when the key column was edited.
                        CurrentParam.SourceVersion = DataRowVersion.Original
                        Command.Parameters.Insert(BeforeIndex + i, CurrentParam)
                    End If
                Next
            Case ParameterTypeAvaiable.EXTERNAL
        End Select
        BuildWhereIndexString = Join(KeyField.ToArray, "=? AND ") & "=?"
    End Function

    Private Sub BuildDataTable()
        ' build a dataTable with same columns of the base table
        ' in other word build the table schema
        ' without data table. A good way for obtaining the schema without transfer
        ' any data is to use the where 0=1 clause or use  the top 1 clause that obtain
        ' only one row for the table
        Dim FieldsList As String

        ' Only the schema is read. The column names found become the field list, so insert and
        ' update then cover every column.
        If prvFieldsName.Count = 0 Then
            ' if the fields list is unknown take the number of columns
            ' from the schema and use the name of the fields taken from schema
            SelectCmd.CommandText = "SELECT TOP 1 * FROM " & prvFromString
            CurrDbAdapter.FillSchema(CurrTable, SchemaType.Source)
            With CurrTable.Columns
                For i As Integer = 0 To CurrTable.Columns.Count - 1
                    prvFieldsName.Add(.Item(i).ColumnName)
                Next
            End With
        Else
            ' the number of columns is choosen by the user
            FieldsList = Join(prvFieldsName.ToArray, ",")
            SelectCmd.CommandText = "SELECT TOP 1 " & FieldsList & " FROM " & prvFromString
            CurrDbAdapter.FillSchema(CurrTable, SchemaType.Source)
        End If
        ' now build the PrimaryKey constraint for the table
        ' if parameter is setted and there are a keyfield list specified
        If prvSetPrimaryKey And prvKeyFields.Count > 0 Then
            Dim PrimaryKeys(prvKeyFields.Count - 1) As DataColumn
            For i As Integer = 0 To prvKeyFields.Count - 1
                PrimaryKeys(i) = CurrTable.Columns.Item(prvKeyFields.Item(i))
            Next
            CurrTable.PrimaryKey = PrimaryKeys
        End If
        BuildState = True                   ' set the buildstate to true
        SQlStrBuildState.SetAll(False)      ' invalidate the string builder bit array
    End Sub

    Protected Friend Property ErrorCode() As Integer
        Get
            Return prvErrorCode
        End Get
        Set(ByVal Value As Integer)
            prvErrorCode = Value
        End Set
    End Property

    ''' <summary>
    ''' Also drops values set through Param. Build bits are left set, so the parameters BuildSQlStr
    ''' creates come back only after something invalidates them.
    ''' </summary>
    Public Sub ClearParameters()
        SelectCmd.Parameters.Clear()
        InsertCmd.Parameters.Clear()
        DeleteCmd.Parameters.Clear()
        UpdateCmd.Parameters.Clear()
        prvParam.Clear()
    End Sub

    ''' <summary>
    ''' Doubles every single quote for use inside a SQL literal: a'b becomes a''b, and ab' becomes
    ''' ab''.
    ''' </summary>
    Public Function TransformString(ByRef Current As String) As String
        Dim i As Integer
        Dim k As Integer

        i = Current.IndexOf("'"c, i)
        ' duplicate all ' characters
        Do While i >= 0
            ' compute the string from k to i and add the "'" character
            TransformString = TransformString + Current.Substring(k, i - k + 1) + "'"
            k = i + 1
            ' search if there are other "'" in string
            If i + 1 < Current.Length Then
                i = Current.IndexOf("'"c, i + 1)
            Else
                i = -1
            End If
        Loop
        ' write the remaining part of the string
        TransformString += Current.Substring(k)
    End Function

#End Region

End Class
