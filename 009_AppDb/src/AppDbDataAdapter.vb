' Wraps one provider-specific ADO.NET data adapter, created in the constructor from the provider
' type, and forwards filling, schema loading and updating to it. Members declared by
' IDbDataAdapter are forwarded through that interface. The extra Fill, FillSchema and Update
' overloads, which the interface lacks, cast the inner adapter to its concrete OLE DB, SQL Server
' or ODBC class and call that. Command properties come in two forms: the public ones keep the
' AppDbCommand wrappers and give the inner adapter their provider commands via getIntObj. The
' private interface ones pass IDbCommand objects straight through without touching the wrapper
' fields.
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Microsoft.Data.Odbc
Imports System.Data.Common

Public Class AppDbDataAdapter
	Implements IDbDataAdapter


	''' <summary>
	''' Picks the cast in each overload below; the casts rely on this value still matching the
	''' adapter class made in the constructor.
	''' </summary>
	Private prvProviderType As ProviderSupported
	Private prvDataAdapterObj As IDbDataAdapter
	''' <summary>
	''' Wrappers are kept so the public getters can return AppDbCommand; the inner adapter holds
	''' only their provider commands.
	''' </summary>
	Private prvDeletecmd As AppDbCommand
	Private prvInsertcmd As AppDbCommand
	Private prvSelectcmd As AppDbCommand
	Private prvUpdatecmd As AppDbCommand

	''' <summary>
	''' Cached copy returned by the getter; it starts True, the same default a new ADO.NET data
	''' adapter has.
	''' </summary>
	Private prvAcceptChangesDuringFill As Boolean = True

	' Properties
	' prvProviderType property
	Public Property ProviderType() As ProviderSupported
		Set(ByVal value As ProviderSupported)
			prvProviderType = value
		End Set
		Get
			Return prvProviderType
		End Get
	End Property

	Public Property AcceptChangesDuringFill() As Boolean
		Set(ByVal value As Boolean)
			' AcceptChangesDuringFill is not on IDbDataAdapter, so the inner adapter is cast to
			' its concrete class to set it.
			Select Case ProviderType
				Case ProviderSupported.OLEDB
					CType(prvDataAdapterObj, OleDbDataAdapter).AcceptChangesDuringFill = value
				Case ProviderSupported.MSSQL, ProviderSupported.MSDE
					CType(prvDataAdapterObj, SqlDataAdapter).AcceptChangesDuringFill = value
				Case ProviderSupported.ODBC
					CType(prvDataAdapterObj, OdbcDataAdapter).AcceptChangesDuringFill = value
			End Select
			' Cached after the inner adapter is set, so the getter returns the last value set
			' through this property.
			Me.prvAcceptChangesDuringFill = value
		End Set
		Get
			Return Me.prvAcceptChangesDuringFill
		End Get
	End Property
	Private Property IDbDataAdapter_DeleteCommand() As System.Data.IDbCommand Implements System.Data.IDbDataAdapter.DeleteCommand
		Set(ByVal Value As System.Data.IDbCommand)
			' prvDeletecmd is not updated here, so the public DeleteCommand getter keeps returning
			' the last wrapper set through it.
			prvDataAdapterObj.DeleteCommand = Value
		End Set
		Get
			Return prvDataAdapterObj.DeleteCommand
		End Get
	End Property
	Public Property DeleteCommand() As AppDbCommand
		Set(ByVal value As AppDbCommand)
			prvDeletecmd = value
			' The inner adapter receives the provider command, not the wrapper, while the wrapper
			' is kept for the getter.
			prvDataAdapterObj.DeleteCommand = value.getIntObj()
		End Set
		Get
			Return prvDeletecmd
		End Get
	End Property
	Private Property IDbDataAdapter_InsertCommand() As System.Data.IDbCommand Implements System.Data.IDbDataAdapter.InsertCommand
		Set(ByVal Value As System.Data.IDbCommand)
			prvDataAdapterObj.InsertCommand = Value
		End Set
		Get
			Return prvDataAdapterObj.InsertCommand
		End Get
	End Property
	Public Property InsertCommand() As AppDbCommand
		Set(ByVal value As AppDbCommand)
			prvInsertcmd = value
			prvDataAdapterObj.InsertCommand = value.getIntObj()
		End Set
		Get
			Return prvInsertcmd
		End Get
	End Property
	Private Property IDbDataAdapter_SelectCommand() As System.Data.IDbCommand Implements System.Data.IDbDataAdapter.SelectCommand
		Set(ByVal Value As System.Data.IDbCommand)
			prvDataAdapterObj.SelectCommand = Value
		End Set
		Get
			Return prvDataAdapterObj.SelectCommand
		End Get
	End Property
	Public Property SelectCommand() As AppDbCommand
		Set(ByVal value As AppDbCommand)
			prvSelectcmd = value
			' Fill runs this provider command, so settings made later on the same AppDbCommand
			' still apply, since they forward to the same inner object.
			prvDataAdapterObj.SelectCommand = value.getIntObj()
		End Set
		Get
			Return prvSelectcmd
		End Get
	End Property
	Private Property IDbDataAdapter_UpdateCommand() As System.Data.IDbCommand Implements System.Data.IDbDataAdapter.UpdateCommand
		Set(ByVal Value As System.Data.IDbCommand)
			prvDataAdapterObj.UpdateCommand = Value
		End Set
		Get
			Return prvDataAdapterObj.UpdateCommand
		End Get
	End Property
	Public Property UpdateCommand() As AppDbCommand
		Set(ByVal value As AppDbCommand)
			prvUpdatecmd = value
			prvDataAdapterObj.UpdateCommand = value.getIntObj()
		End Set
		Get
			Return prvUpdatecmd
		End Get
	End Property

	Public Property MissingMappingAction() As System.Data.MissingMappingAction Implements System.Data.IDataAdapter.MissingMappingAction
		Set(ByVal Value As System.Data.MissingMappingAction)
			prvDataAdapterObj.MissingMappingAction = Value
		End Set
		Get
			Return prvDataAdapterObj.MissingMappingAction
		End Get
	End Property

	Public Property MissingSchemaAction() As System.Data.MissingSchemaAction Implements System.Data.IDataAdapter.MissingSchemaAction
		Set(ByVal Value As System.Data.MissingSchemaAction)
			prvDataAdapterObj.MissingSchemaAction = Value
		End Set
		Get
			Return prvDataAdapterObj.MissingSchemaAction
		End Get
	End Property

	Public ReadOnly Property TableMappings() As System.Data.ITableMappingCollection Implements System.Data.IDataAdapter.TableMappings
		Get
			Return prvDataAdapterObj.TableMappings
		End Get
	End Property

	' Data Adapter initialization
	Public Sub New(ByVal ProviderType As ProviderSupported)
		' The adapter class is picked once, and no commands are attached, so SelectCommand must be
		' set before Fill.
		prvProviderType = ProviderType

		' Create specific data adapter object
		Select Case ProviderType
			Case ProviderSupported.OLEDB
				prvDataAdapterObj = New System.Data.OleDb.OleDbDataAdapter()
			Case ProviderSupported.MSSQL, ProviderSupported.MSDE
				prvDataAdapterObj = New System.Data.SqlClient.SqlDataAdapter()
			Case ProviderSupported.ODBC
				prvDataAdapterObj = New OdbcDataAdapter()
		End Select

	End Sub

	' Overloaded methods

	' Fill(DataSet)
	Public Function Fill(ByVal dataSet As System.Data.DataSet) As Integer Implements System.Data.IDataAdapter.Fill
		' Returns the count the provider adapter reports for rows added or refreshed.
		Return prvDataAdapterObj.Fill(dataSet)
	End Function

	' Fill(DataSet, String)
	Public Function Fill(ByVal dataSet As System.Data.DataSet, ByVal srcTable As String) As Integer
		' This overload is not on IDataAdapter, so the inner adapter is cast to its concrete class
		' to fill the table named srcTable. If no case matches, nothing is called and the default
		' 0 is returned.
		Select Case prvProviderType
			Case ProviderSupported.OLEDB
				Return CType(prvDataAdapterObj, OleDbDataAdapter).Fill(dataSet, srcTable)
			Case ProviderSupported.MSSQL, ProviderSupported.MSDE
				Return CType(prvDataAdapterObj, SqlDataAdapter).Fill(dataSet, srcTable)
			Case ProviderSupported.ODBC
				Return CType(prvDataAdapterObj, OdbcDataAdapter).Fill(dataSet, srcTable)
		End Select
	End Function

	' Fill(DataTable)
	Public Function Fill(ByVal dataTable As System.Data.DataTable) As Integer
		' Fills the given table directly rather than one inside a DataSet, using the same cast
		' scheme.
		Select Case prvProviderType
			Case ProviderSupported.OLEDB
				Return CType(prvDataAdapterObj, OleDbDataAdapter).Fill(dataTable)
			Case ProviderSupported.MSSQL, ProviderSupported.MSDE
				Return CType(prvDataAdapterObj, SqlDataAdapter).Fill(dataTable)
			Case ProviderSupported.ODBC
				Return CType(prvDataAdapterObj, OdbcDataAdapter).Fill(dataTable)
		End Select
	End Function

	' FillSchema
	Public Function FillSchema(ByVal dataSet As System.Data.DataSet, ByVal schemaType As System.Data.SchemaType) As System.Data.DataTable() Implements System.Data.IDataAdapter.FillSchema
		' Adds table structure without rows, going through the interface.
		Return prvDataAdapterObj.FillSchema(dataSet, schemaType)
	End Function

	' FillSchema(DataSet, SchemaType, string)
	Public Function FillSchema(ByVal dataSet As System.Data.DataSet, ByVal schemaType As System.Data.SchemaType, ByVal srcTable As String) As System.Data.DataTable()
		' Same cast scheme; with no matching provider the result is Nothing.
		Select Case prvProviderType
			Case ProviderSupported.OLEDB
				Return CType(prvDataAdapterObj, OleDbDataAdapter).FillSchema(dataSet, schemaType, srcTable)
			Case ProviderSupported.MSSQL, ProviderSupported.MSDE
				Return CType(prvDataAdapterObj, SqlDataAdapter).FillSchema(dataSet, schemaType, srcTable)
			Case ProviderSupported.ODBC
				Return CType(prvDataAdapterObj, OdbcDataAdapter).FillSchema(dataSet, schemaType, srcTable)
		End Select
	End Function

	' FillSchema(DataTable, scheamType)
	Public Function FillSchema(ByVal dataTable As System.Data.DataTable, ByVal schemaType As System.Data.SchemaType) As System.Data.DataTable
		' Returns the single table whose schema was filled, unlike the DataSet overloads, which
		' return an array.
		Select Case prvProviderType
			Case ProviderSupported.OLEDB
				Return CType(prvDataAdapterObj, OleDbDataAdapter).FillSchema(dataTable, schemaType)
			Case ProviderSupported.MSSQL, ProviderSupported.MSDE
				Return CType(prvDataAdapterObj, SqlDataAdapter).FillSchema(dataTable, schemaType)
			Case ProviderSupported.ODBC
				Return CType(prvDataAdapterObj, OdbcDataAdapter).FillSchema(dataTable, schemaType)
		End Select
	End Function

	' GetFillParameters
	Public Function GetFillParameters() As System.Data.IDataParameter() Implements System.Data.IDataAdapter.GetFillParameters
		' The returned parameters are the provider's own objects, not AppDbDataParameter wrappers.
		Return prvDataAdapterObj.GetFillParameters()
	End Function

	' Update(DataSet)
	Public Function Update(ByVal dataSet As System.Data.DataSet) As Integer Implements System.Data.IDataAdapter.Update
		' Runs the insert, update and delete commands set on the inner adapter, according to each
		' row's state, and returns the number of rows changed.
		Return prvDataAdapterObj.Update(dataSet)
	End Function

	' Update(DataTable)
	Public Function Update(ByVal dataTable As System.Data.DataTable) As Integer
		' Same cast scheme, limited to one table.
		Select Case prvProviderType
			Case ProviderSupported.OLEDB
				Return CType(prvDataAdapterObj, OleDbDataAdapter).Update(dataTable)
			Case ProviderSupported.MSSQL, ProviderSupported.MSDE
				Return CType(prvDataAdapterObj, SqlDataAdapter).Update(dataTable)
			Case ProviderSupported.ODBC
				Return CType(prvDataAdapterObj, OdbcDataAdapter).Update(dataTable)
		End Select
	End Function

	' Update(DataRow())
	Public Function Update(ByVal dataRows() As System.Data.DataRow) As Integer
		' Sends only the given rows; like the other overloads, it returns 0 when no provider case
		' matches.
		Select Case prvProviderType
			Case ProviderSupported.OLEDB
				Return CType(prvDataAdapterObj, OleDbDataAdapter).Update(dataRows)
			Case ProviderSupported.MSSQL, ProviderSupported.MSDE
				Return CType(prvDataAdapterObj, SqlDataAdapter).Update(dataRows)
			Case ProviderSupported.ODBC
				Return CType(prvDataAdapterObj, OdbcDataAdapter).Update(dataRows)
		End Select
	End Function

End Class
