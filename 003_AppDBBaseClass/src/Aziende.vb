' Wraps the Aziende table through the appdblgtable base and adds validation and lookups on the
' loaded rows. The three constructors pick the data source: the plain table ordered by
' RagioneSociale with defaults, the table joined to UtentiAziende for one user, or a
' caller-supplied select command that SetCommandText can replace later. GetCodice,
' GetCodiceByCodAzienda and GetRagioneSociale search only the in-memory table, so GetTable must
' run first. Update saves only when Validating returns True.
Imports AppDb
Imports System.Data.OleDb

Public Class Aziende
   Inherits appdblgtable
	Dim CurrTable As DataTable
	Dim SelectCmd As AppDBCommand

	Public Sub New(ByRef DataAdapterConn As AppDBConnection, ByVal Name As String)
		MyBase.New(DataAdapterConn, Name)
		MyBase.FromString = "Aziende"
		KeyFieldsList = "Codice"
		OrderFieldsList = "RagioneSociale"
		LoadDefaultValue = True
		DefaultValues("CapitaleSociale") = 0
		DefaultValues("Quote") = 0
		DefaultValues("ValoreNominale") = 0
      DefaultValues("TabellaGlobale") = "T"
      DefaultValues("EntitaLocale") = "T"
  End Sub

   ''' <summary>
   ''' Builds the user-filtered join; the key, order and default settings of the first constructor
   ''' are not set on this path.
   ''' </summary>
   Public Sub New(ByRef DataAdapterConn As AppDBConnection, ByVal Name As String, ByVal UserID As Integer)
      MyBase.New(DataAdapterConn, Name)
      MyBase.FromString = "Aziende INNER JOIN UtentiAziende ON Aziende.Codice = UtentiAziende.AziendaID"
      WhereString = "UtentiAziende.UserID = " & UserID.ToString
	End Sub

	''' <summary>
	''' SelectCmd is created only by the CmdText constructor, so this is usable only on instances
	''' built that way.
	''' </summary>
	Public Sub SetCommandText(ByVal CmdText As String)
		SelectCmd.CommandText = CmdText
	End Sub

   Public Sub New(ByRef DataAdapterConn As AppDBConnection, ByVal Name As String, ByVal CmdText As String)
      MyBase.New(DataAdapterConn, Name)
		SelectCmd = New AppDBCommand(DataAdapterConn.ProviderType)
		SelectCmd.Connection = DataAdapterConn
		SelectCmd.CommandText = CmdText

		' Hands the command to the base as the one used for the DB_SELECT operation.
		SetExternalCommand(AppDBTable.AvaiableOperationType.DB_SELECT) = SelectCmd
   End Sub

   Public ReadOnly Property FromString() As String
      Get
         Return MyBase.FromString
      End Get
   End Property

   Public Overrides Function Validating()
      ErrorCode = 0
      Validating = True
      With Me
			' A missing, deleted or detached row passes with ErrorCode 0.
			If GetCurrentRow Is Nothing OrElse GetCurrentRow.RowState = DataRowState.Deleted OrElse GetCurrentRow.RowState = DataRowState.Detached Then
				Exit Function
			End If
			' While an edit is pending, the proposed values are checked, and an empty or null
			' RagioneSociale or CodAzienda gives ErrorCode 1.
			If GetCurrentRow.HasVersion(DataRowVersion.Proposed) Then
				If (.Item("RagioneSociale", DataRowVersion.Proposed) Is DBNull.Value OrElse .Item("RagioneSociale", DataRowVersion.Proposed) = "") Or (.Item("CodAzienda", DataRowVersion.Proposed) Is DBNull.Value OrElse .Item("CodAzienda", DataRowVersion.Proposed) = "") Then
					ErrorCode = 1
					Validating = False
				End If
			Else
				If .Item("RagioneSociale") Is DBNull.Value Then
					ErrorCode = 1
					Validating = False
				ElseIf .Item("CodAzienda") Is DBNull.Value Then
					ErrorCode = 1
					Validating = False
				' On current values, a CodiceEsterno already held by a row with a different Codice
				' gives ErrorCode 2.
				ElseIf .Item("CodiceEsterno") IsNot DBNull.Value Then
					If GetCodice(.Item("Codice"), .Item("CodiceEsterno")) Then
						ErrorCode = 2
						Validating = False
					End If
				End If
			End If
		End With
	End Function

	Public Function Update()
		If Validating() Then
			MyBase.Update()
		End If
	End Function

   Public Overrides Function GetTable()
      MyBase.GetTable()
		' Set after loading, so duplicate company codes or names are refused in the DataTable.
		GetIntDataTable.Columns("CodAzienda").Unique = True
      GetIntDataTable.Columns("RagioneSociale").Unique = True
   End Function

   ''' <summary>
   ''' Keeps the first Record rows. For example, with Record 3, rows 4 onward are marked Deleted
   ''' rather than removed from the table.
   ''' </summary>
   Public Overloads Function GetTable(ByVal Record As Integer)
      Dim Row As DataRow
      Dim loopCmd As Integer = 1
      GetTable()
      For Each Row In GetIntDataTable.Rows
			If loopCmd > Record Then
				Row.Delete()
			End If
			loopCmd = loopCmd + 1
		Next
	End Function

   Public Function GetDataTable() As DataTable
		Return MyBase.GetIntDataTable
	End Function

	Public Overloads Function GetCodiceByCodAzienda(ByVal CodAzienda As String) As Integer
		Dim DR() As DataRow

		' Single quotes are doubled so the value fits inside the filter literal; the method
		' returns -1 when nothing matches, otherwise the Codice of the first match.
		DR = GetIntDataTable.Select("CodAzienda = '" & Replace(CodAzienda, "'", "''") & "'")
		If DR.Length = 0 Then Return -1

		Return DR(0)("Codice")

	End Function

	Public Overloads Function GetCodice(ByVal CodiceEsterno As String) As Integer
		Dim DR() As DataRow

		DR = GetIntDataTable.Select("CodiceEsterno = '" & Replace(CodiceEsterno, "'", "''") & "'")
		If DR.Length = 0 Then Return -1

		Return DR(0)("Codice")

	End Function

	''' <summary>
	''' Returns True when another row, one with a different Codice, already uses this CodiceEsterno.
	''' </summary>
	Private Overloads Function GetCodice(ByVal Codice As Integer, ByVal CodiceEsterno As String) As Boolean
		Dim DR() As DataRow

		DR = GetIntDataTable.Select("Codice <> " & Codice.ToString & " AND CodiceEsterno = '" & Replace(CodiceEsterno, "'", "''") & "'")
      If DR.Length = 0 Then Return False

      Return True
   End Function

   Public Function GetRagioneSociale(ByVal Codice As Integer) As String
      Dim DR() As DataRow

      ' Returns an empty string when no row has this Codice.
      DR = GetIntDataTable.Select("Codice = '" & Codice & "'")
      If DR.Length = 0 Then Return ""

      Return DR(0)("RagioneSociale")
   End Function

   Public Function FiltraAziendePerUtente(ByVal Utente As Integer)
		' The field list is read before the FromString change and written back after it, then the
		' user ID is bound to the ? placeholder and the table reloaded.
		Dim fs As String = FieldsNameList
      MyBase.FromString = "Aziende A INNER JOIN UtentiAziende UA ON A.Codice=UA.AziendaID"
      FieldsNameList = fs
      WhereString = "UserID=?"
		Param(0) = Utente
		GetTable()
  End Function

	Public Sub GetTableSchema()
		MyBase.GetTableSchema()
	End Sub
End Class
