' Models the chapters of balance-sheet notes and the memo text of notes. NotaCapitoli loads
' chapters, optionally limited to one note, and computes the highest chapter number from the rows
' held in memory. NoteDiBilancio exposes the memo table and three shared helpers that delete,
' insert or update a memo's text with direct SQL on the given connection.
Imports AppDb
Imports System

Public Class NotaCapitoli
	Inherits AppDb.AppDbTable
	Private prvNotaID As Integer
	Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String)
		MyBase.New(DataAdapterConn, Name)
		MyBase.FromString = "NotaCapitoli"
		MyBase.KeyFieldsList = "NotaID,Capitolo"
	End Sub
	''' <summary>
	''' Limits rows to one note and, with LoadDefaultValue on, registers this NotaID as the default
	''' value for the NotaID column. The note is also kept for GetMaxCapitolo.
	''' </summary>
	Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, ByVal NotaID As Integer)
		MyBase.New(DataAdapterConn, Name)
		MyBase.FromString = "NotaCapitoli"
		MyBase.KeyFieldsList = "NotaID,Capitolo"
		MyBase.WhereString = "NotaID = " & NotaID.ToString
		MyBase.LoadDefaultValue = True
		Me.DefaultValues("NotaID") = NotaID
		prvNotaID = NotaID
	End Sub

	Public ReadOnly Property FromString() As String
		Get
			Return MyBase.FromString
		End Get
	End Property

	Public Sub GetTableSchema()
		MyBase.GetTableSchema()
	End Sub

	Public Function GetDataTable() As DataTable
		Return MyBase.GetIntDataTable()
	End Function
	''' <summary>
	''' Works on the loaded rows only, not the database. For chapters 1, 2 and 5 it returns 5, and
	''' when the note has no rows Compute yields DBNull, which gives 0. With the first constructor
	''' the filter is NotaID = 0.
	''' </summary>
	Public Function GetMaxCapitolo() As Integer
		Dim res As Object = MyBase.GetIntDataTable.Compute("Max(Capitolo)", "NotaID = " & prvNotaID.ToString)
		If res Is System.DBNull.Value Then
			Return 0
		Else
			Return CType(res, Integer)
		End If
	End Function
	Public Overrides Function GetTable()
		MyBase.GetTable()
		' Set after loading, so adding a row with an existing chapter number of its note raises
		' a ConstraintException; chapters of different notes may share a number.
		MyBase.GetIntDataTable().PrimaryKey = New DataColumn() {MyBase.GetIntDataTable().Columns("NotaID"), MyBase.GetIntDataTable().Columns("Capitolo")}
	End Function
End Class
Public Class NoteDiBilancio
	Inherits AppDb.AppDbTable
	Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
		MyBase.New(DataAdapterConn, Name)
		MyBase.FromString = "BilanciMemo"
		MyBase.KeyFieldsList = "Codice"
	End Sub

	Public ReadOnly Property FromString() As String
		Get
			Return MyBase.FromString
		End Get
	End Property

	Public Function GetIntTable() As DataTable
		Return MyBase.GetIntDataTable
	End Function

	''' <summary>
	''' Deletes the memo with this Codice and returns True only if some row was removed.
	''' </summary>
	Public Shared Function CancellaContenuto(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Codice As Integer) As Boolean
		Dim cmd As AppDb.AppDbCommand
		Dim rowsaff As Object
		cmd = New AppDb.AppDbCommand(DataAdapterConn.ProviderType)
		cmd.Connection = DataAdapterConn
		cmd.CommandText = "DELETE FROM BilanciMemo WHERE Codice = " & Codice
		rowsaff = cmd.ExecuteNonQuery()
		If rowsaff > 0 Then Return True
		Return False
	End Function
	Public Shared Function AccodaContenuto(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Codice As Integer, ByVal Contenuto As String) As Boolean
		Dim cmd As AppDb.AppDbCommand
		Dim rowsaff As Object
		cmd = New AppDb.AppDbCommand(DataAdapterConn.ProviderType)
		cmd.Connection = DataAdapterConn
		' Quotes are doubled so the text fits a SQL string literal: l'anno becomes 'l''anno'.
		cmd.CommandText = "INSERT INTO BilanciMemo (Codice, Contenuto) " _
							& "VALUES(" & Codice & ", '" & Replace(Contenuto, "'", "''") & "')"
		rowsaff = cmd.ExecuteNonQuery()
		If rowsaff > 0 Then Return True
		Return False
	End Function
	''' <summary>
	''' Changes only an existing memo. If no row has this Codice, nothing is inserted and it returns
	''' False.
	''' </summary>
	Public Shared Function SalvaContenuto(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Codice As Integer, ByVal Contenuto As String) As Boolean
		Dim cmd As AppDb.AppDbCommand
		Dim rowsaff As Object
		cmd = New AppDb.AppDbCommand(DataAdapterConn.ProviderType)
		cmd.Connection = DataAdapterConn
		cmd.CommandText = "UPDATE BilanciMemo SET Contenuto = '" & Replace(Contenuto, "'", "''") & "' WHERE Codice = " & Codice
		rowsaff = cmd.ExecuteNonQuery()
		If rowsaff > 0 Then Return True
		Return False
	End Function
End Class
