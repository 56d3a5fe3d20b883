' Wraps one provider-specific ADO.NET command (OLE DB, SQL Server or ODBC), chosen by the provider
' type given to the constructor, and forwards nearly every IDbCommand member to it. Command text
' is kept as the caller gave it, but it reaches the inner command through TranslateSQL. For SQL
' Server, TranslateSQL rewrites each '?' into the name of a parameter already on the inner
' command, so parameters have to be in place before the text is set. Readers come back wrapped in
' AppDbDataReader, and getIntObj exposes the inner command so AppDbDataAdapter can hand it to the
' provider's adapter.
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Microsoft.Data.Odbc
Imports System.Text

Partial Public Class AppDbCommand
	Implements IDbCommand

	''' <summary>
	''' Provider command that does the real work; it is created once in the constructor and cleared
	''' by Dispose.
	''' </summary>
	Private prvCommandObj As IDbCommand
	Private prvConnectionObj As AppDbConnection
	Private prvProviderType As ProviderSupported
	Private SQLTranslated As String
	''' <summary>
	''' Untranslated text as the caller set it; it starts empty so the first CompareTo in the setter
	''' has a string to compare against.
	''' </summary>
	Private prvCommandText As String = ""

	' Initialization
	Public Sub New(ByVal ProviderType As ProviderSupported)
		prvProviderType = ProviderType

		' Create specific command object
		Select Case ProviderType
			Case ProviderSupported.OLEDB
				prvCommandObj = New System.Data.OleDb.OleDbCommand()
			Case ProviderSupported.MSSQL, ProviderSupported.MSDE
				prvCommandObj = New System.Data.SqlClient.SqlCommand()
			Case ProviderSupported.ODBC
				prvCommandObj = New OdbcCommand()
		End Select

		prvParameterCollectionObj = New AppDbDataParameterCollection()
		' Links the parameter collection to the same inner command whose Parameters TranslateSQL
		' reads.
		prvParameterCollectionObj.fthCommandObj = prvCommandObj
	End Sub

	' Properties

	' CommandText property
	Public Property CommandText() As String Implements System.Data.IDbCommand.CommandText
		Set(ByVal Value As String)
			' Only a changed value is stored and retranslated; setting the same text again keeps
			' the inner command's current translation, even if parameters changed since.
			If prvCommandText.CompareTo(Value) <> 0 Then
				prvCommandText = Value
				prvCommandObj.CommandText = TranslateSQL(prvCommandText)
			End If
		End Set
		Get
			Return prvCommandText
		End Get
	End Property

	' CommandTimeout property
	Public Property CommandTimeout() As Integer Implements System.Data.IDbCommand.CommandTimeout
		Set(ByVal Value As Integer)
			prvCommandObj.CommandTimeout = Value
		End Set
		Get
			Return prvCommandObj.CommandTimeout
		End Get
	End Property

	' CommandType property
	Public Property CommandType() As System.Data.CommandType Implements System.Data.IDbCommand.CommandType
		Set(ByVal Value As System.Data.CommandType)
			prvCommandObj.CommandType = Value
		End Set
		Get
			Return prvCommandObj.CommandType
		End Get
	End Property

	' Connection property
	Private Property IDbCommand_Connection() As System.Data.IDbConnection Implements System.Data.IDbCommand.Connection
		Set(ByVal Value As System.Data.IDbConnection)
		End Set
		Get
		End Get
	End Property
	Public Property Connection() As AppDbConnection
		Set(ByVal Value As AppDbConnection)
			prvConnectionObj = Value
			' The inner connection is read as it is now, and AppDbConnection creates it only in
			' Open, so a connection assigned before Open gives the inner command Nothing.
			prvCommandObj.Connection = prvConnectionObj.getIntObj()
		End Set
		Get
			Return prvConnectionObj
		End Get
	End Property

	' Parameters property

	Public ReadOnly Property Parameters() As AppDbDataParameterCollection
		Get
			Return prvParameterCollectionObj
		End Get
	End Property
	Private ReadOnly Property IDbCommand_Parameters() As System.Data.IDataParameterCollection Implements System.Data.IDbCommand.Parameters
		Get
			Return prvParameterCollectionObj
		End Get
	End Property

	' Transaction property
	Public Property Transaction() As System.Data.IDbTransaction Implements System.Data.IDbCommand.Transaction
		Set(ByVal Value As System.Data.IDbTransaction)
			prvCommandObj.Transaction = Value
		End Set
		Get
			Return prvCommandObj.Transaction
		End Get
	End Property

	' UpdateRowSource property
	Public Property UpdatedRowSource() As System.Data.UpdateRowSource Implements System.Data.IDbCommand.UpdatedRowSource
		Set(ByVal Value As System.Data.UpdateRowSource)
			prvCommandObj.UpdatedRowSource = Value
		End Set
		Get
			Return prvCommandObj.UpdatedRowSource
		End Get
	End Property

	' Methods

	' Cancel
	Public Sub Cancel() Implements System.Data.IDbCommand.Cancel
		prvCommandObj.Cancel()
	End Sub

	' CreateParameter
	Public Function CreateParameter() As System.Data.IDbDataParameter Implements System.Data.IDbCommand.CreateParameter
		' The inner command builds the provider's own parameter type, which is then wrapped; the
		' result is not added to Parameters.
		Return New AppDbDataParameter(prvProviderType, prvCommandObj.CreateParameter())
	End Function

	Public Function CreateParameter(ByVal Name As String) As System.Data.IDbDataParameter
		Dim aDataPar As AppDbDataParameter
		aDataPar = New AppDbDataParameter(prvProviderType, prvCommandObj.CreateParameter())
		aDataPar.ParameterName = Name
		Return aDataPar
	End Function

	' ExecuteNonQuery
	Public Function ExecuteNonQuery() As Integer Implements System.Data.IDbCommand.ExecuteNonQuery
		Return prvCommandObj.ExecuteNonQuery()
	End Function

	' ExecuteReader
	Public Function ExecuteReader() As System.Data.IDataReader Implements System.Data.IDbCommand.ExecuteReader
		Return New AppDbDataReader(prvProviderType, prvCommandObj.ExecuteReader())
	End Function

	' ExecuteReader
	Public Function ExecuteReader(ByVal behavior As System.Data.CommandBehavior) As System.Data.IDataReader Implements System.Data.IDbCommand.ExecuteReader
		Return New AppDbDataReader(prvProviderType, prvCommandObj.ExecuteReader(behavior))
	End Function

	' ExecuteScalar
	Public Function ExecuteScalar() As Object Implements System.Data.IDbCommand.ExecuteScalar
		Return prvCommandObj.ExecuteScalar()
	End Function

	' Prepare
	Public Sub Prepare() Implements System.Data.IDbCommand.Prepare
		prvCommandObj.Prepare()
	End Sub

	' Dispose the object
	Public Sub Dispose() Implements System.Data.IDbCommand.Dispose
		' The flag makes repeat calls do nothing; the connection is not disposed here.
		If Not _disposed Then
			prvParameterCollectionObj = Nothing
			prvCommandObj.Dispose()
			prvCommandObj = Nothing
			_disposed = True
		End If
	End Sub

	' Get internal IDbCommand
	Protected Friend Function getIntObj() As IDbCommand
		' Used by AppDbDataAdapter to give the provider adapter the inner command rather than this
		' wrapper.
		Return prvCommandObj
	End Function

	' TranslateSQL
	Private Function TranslateSQL(ByVal wCommandText As String) As String
		Dim wI As Integer
		Dim wJ As Integer
		Dim wSBuilder As StringBuilder
		Dim wSQLTranslated As String

		wSBuilder = New StringBuilder
		wI = 0
		wJ = 0
		' Only SQL Server text is rewritten; OLE DB and ODBC text passes through unchanged.
		Select Case prvProviderType
			Case ProviderSupported.MSSQL, ProviderSupported.MSDE
				wSBuilder.Append(wCommandText)
				Do While (wI < wSBuilder.Length)
					If CStr(wSBuilder.Chars(wI)) = "?" Then
						' The j-th '?' takes the name of the j-th parameter on the inner command,
						' so the order must match. For example, 'WHERE a = ? AND b = ?' with @a
						' then @b becomes 'WHERE a = @a AND b = @b'. Scanning resumes one
						' character on, inside the inserted name.
						wSBuilder.Replace("?", prvCommandObj.Parameters(wJ).ParameterName, wI, 1)
						wJ = wJ + 1
					End If
					wI = wI + 1
				Loop
				wSQLTranslated = wSBuilder.ToString
			Case ProviderSupported.OLEDB, ProviderSupported.ODBC
				wSQLTranslated = wCommandText
		End Select

		Return wSQLTranslated
	End Function
	Private _disposed As Boolean

End Class
