' Wraps one provider-specific ADO.NET parameter and forwards every IDbDataParameter property to
' it. The public constructor builds a fresh OLE DB, SQL Server or ODBC parameter from the provider
' type. The Friend constructor wraps one that an AppDbCommand already created through its inner
' command, so the parameter matches that command's provider. getIntObj hands back the inner
' object.
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Microsoft.Data.Odbc

Public Class AppDbDataParameter
	Implements IDbDataParameter

	Private prvProviderType As ProviderSupported
	''' <summary>
	''' Provider parameter that holds every value; this class keeps no copy of its own.
	''' </summary>
	Private prvParameterObj As IDbDataParameter

	' Initialization
	Public Sub New(ByVal ProviderType As ProviderSupported)
		prvProviderType = ProviderType

		' Create specific parameter object
		Select Case ProviderType
			Case ProviderSupported.OLEDB
				prvParameterObj = New System.Data.OleDb.OleDbParameter()
			Case ProviderSupported.MSSQL, ProviderSupported.MSDE
				prvParameterObj = New System.Data.SqlClient.SqlParameter()
			Case ProviderSupported.ODBC
				prvParameterObj = New OdbcParameter()
		End Select
	End Sub

	''' <summary>
	''' Used by AppDbCommand.CreateParameter; the object is wrapped by reference, so changes made
	''' here show on it directly.
	''' </summary>
	Protected Friend Sub New(ByVal ProviderType As ProviderSupported, ByVal ParameterObj As IDbDataParameter)
		prvProviderType = ProviderType
		prvParameterObj = ParameterObj
	End Sub

	' Properties

	' Precision property
	Public Property Precision() As Byte Implements System.Data.IDbDataParameter.Precision
		Set(ByVal Value As Byte)
			prvParameterObj.Precision = Value
		End Set
		Get
			Return prvParameterObj.Precision
		End Get
	End Property

	' Scale property
	Public Property Scale() As Byte Implements System.Data.IDbDataParameter.Scale
		Set(ByVal Value As Byte)
			prvParameterObj.Scale = Value
		End Set
		Get
			Return prvParameterObj.Scale
		End Get
	End Property

	' Size property
	Public Property Size() As Integer Implements System.Data.IDbDataParameter.Size
		Set(ByVal Value As Integer)
			prvParameterObj.Size = Value
		End Set
		Get
			Return prvParameterObj.Size
		End Get
	End Property

	' DbType property
	Public Property DbType() As System.Data.DbType Implements System.Data.IDataParameter.DbType
		Set(ByVal Value As System.Data.DbType)
			prvParameterObj.DbType = Value
		End Set
		Get
			Return prvParameterObj.DbType
		End Get
	End Property

	' Direction property
	Public Property Direction() As System.Data.ParameterDirection Implements System.Data.IDataParameter.Direction
		Set(ByVal Value As System.Data.ParameterDirection)
			prvParameterObj.Direction = Value
		End Set
		Get
			Return prvParameterObj.Direction
		End Get
	End Property

	' IsNullable property
	Public ReadOnly Property IsNullable() As Boolean Implements System.Data.IDataParameter.IsNullable
		Get
			' Read-only here, as IDataParameter declares no setter for it.
			Return prvParameterObj.IsNullable
		End Get
	End Property

	' ParameterName property
	Public Property ParameterName() As String Implements System.Data.IDataParameter.ParameterName
		Set(ByVal Value As String)
			' For SQL Server commands, AppDbCommand.TranslateSQL puts the inner parameter's name
			' in place of a '?'. A name such as '@id' therefore needs to be set before the command
			' text.
			prvParameterObj.ParameterName = Value
		End Set
		Get
			Return prvParameterObj.ParameterName
		End Get
	End Property

	' SourceColumn property
	Public Property SourceColumn() As String Implements System.Data.IDataParameter.SourceColumn
		Set(ByVal Value As String)
			prvParameterObj.SourceColumn = Value
		End Set
		Get
			Return prvParameterObj.SourceColumn
		End Get
	End Property

	' SourceVersion property
	Public Property SourceVersion() As System.Data.DataRowVersion Implements System.Data.IDataParameter.SourceVersion
		Set(ByVal Value As System.Data.DataRowVersion)
			prvParameterObj.SourceVersion = Value
		End Set
		Get
			Return prvParameterObj.SourceVersion
		End Get
	End Property

	' Value property
	Public Property Value() As Object Implements System.Data.IDataParameter.Value
		Set(ByVal Value As Object)
			prvParameterObj.Value = Value
		End Set
		Get
			Return prvParameterObj.Value
		End Get
	End Property

	' Get internal IDbDataParameter
	Protected Friend Function getIntObj() As IDataParameter
		' Returned typed as IDataParameter, though the field holds an IDbDataParameter.
		Return prvParameterObj
	End Function

End Class
