' Holds a provider choice and a connection string, and builds the matching ADO.NET connection (OLE
' DB, SQL Server or ODBC) only when Open is called. Until then no inner connection exists: State
' reports Closed, while the other forwarding members need the inner connection to be there.
' AppDbCommand reads the inner connection through getIntObj, so a command should be given this
' connection only after Open.
Imports System
Imports System.Data
Imports Microsoft.Data.Odbc

Public Class AppDbConnection
	Implements IDbConnection

	Private prvProviderType As ProviderSupported
	Private prvConnectionString As String
	Private prvConnectionObj As IDbConnection

	' Initialization
	Public Sub New()
		' nothing_selected marks a missing provider; Open rejects it, so ProviderType must be set
		' before opening.
		prvProviderType = ProviderSupported.nothing_selected
	End Sub

	' Initialization with provider type specified
	Public Sub New(ByVal ProviderType As ProviderSupported)
		prvProviderType = ProviderType
	End Sub

	' Properties

	' prvProviderType property
	Public Property ProviderType() As ProviderSupported
		Set(ByVal Value As ProviderSupported)
			prvProviderType = Value
		End Set
		Get
			Return prvProviderType
		End Get
	End Property

	' prvConnectionString property
	Public Property ConnectionString() As String Implements System.Data.IDbConnection.ConnectionString
		Set(ByVal Value As String)
			' Only stored here; it reaches the provider connection when Open runs, so later
			' changes do not affect a connection that is already open.
			prvConnectionString = Value
		End Set
		Get
			Return prvConnectionString
		End Get
	End Property

	' prvConnectionTimeout property
	Public ReadOnly Property ConnectionTimeout() As Integer Implements System.Data.IDbConnection.ConnectionTimeout
		Get
			' Needs the inner connection that Open creates.
			Return prvConnectionObj.ConnectionTimeout
		End Get
	End Property

	'Database property
	Public ReadOnly Property Database() As String Implements System.Data.IDbConnection.Database
		Get
			Return prvConnectionObj.Database
		End Get
	End Property

	' State property
	Public ReadOnly Property State() As System.Data.ConnectionState Implements System.Data.IDbConnection.State
		Get
			' Before Open there is no inner connection, which counts as Closed.
			If prvConnectionObj Is Nothing Then
				Return ConnectionState.Closed
			Else
				Return prvConnectionObj.State
			End If

		End Get
	End Property

	' Methods

	' Open
	Public Sub Open() Implements System.Data.IDbConnection.Open
		' Check provider type
		If prvProviderType = ProviderSupported.nothing_selected Then
			' Raised with code 10 before any inner connection is created.
			Throw New AppDbException(10, "Database provider not specified")
		End If

		' Create specific connection object
		Select Case prvProviderType
			' Each call builds a new provider connection from the current provider type.
			Case ProviderSupported.OLEDB
				prvConnectionObj = New System.Data.OleDb.OleDbConnection()
			Case ProviderSupported.MSSQL, ProviderSupported.MSDE
				prvConnectionObj = New System.Data.SqlClient.SqlConnection()
			Case ProviderSupported.ODBC
				prvConnectionObj = New OdbcConnection()
		End Select

		With prvConnectionObj
			' Set connection string
			.ConnectionString = prvConnectionString

			' Open connection
			.Open()

		End With
	End Sub

	' Close
	Public Sub Close() Implements System.Data.IDbConnection.Close
		prvConnectionObj.Close()
	End Sub

	' CreateCommand
	Public Function CreateCommand() As System.Data.IDbCommand Implements System.Data.IDbConnection.CreateCommand
		Return prvConnectionObj.CreateCommand()
	End Function

	' ChangeDatabase
	Public Sub ChangeDatabase(ByVal databaseName As String) Implements System.Data.IDbConnection.ChangeDatabase
		prvConnectionObj.ChangeDatabase(databaseName)
	End Sub

	' BeginTransaction
	Public Function BeginTransaction() As System.Data.IDbTransaction Implements System.Data.IDbConnection.BeginTransaction
		Return prvConnectionObj.BeginTransaction()
	End Function

	' BeginTransaction
	Public Function BeginTransaction(ByVal il As System.Data.IsolationLevel) As System.Data.IDbTransaction Implements System.Data.IDbConnection.BeginTransaction
		Return prvConnectionObj.BeginTransaction(il)
	End Function

	' Dispose the object
	Public Sub Dispose() Implements System.Data.IDbConnection.Dispose
		If Not _disposed Then
			' A Dispose before Open has no inner connection to release.
			If prvConnectionObj IsNot Nothing Then
				prvConnectionObj.Dispose()
			End If
			prvConnectionObj = Nothing
			_disposed = True
		End If
	End Sub

	' Get internal IDbConnection
	Protected Friend Function getIntObj() As IDbConnection
		' Used by AppDbCommand.Connection to pass the provider connection to the inner command.
		Return prvConnectionObj
	End Function

	' Alternative method to get the internal IDbConnection
	Public Function GetInternalObj() As IDbConnection
		' Public counterpart of getIntObj, reachable from outside the assembly.
		Return prvConnectionObj
	End Function
	Private _disposed As Boolean
End Class
