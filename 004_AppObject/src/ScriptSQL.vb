' Runs a text file of SQL statements against an AppDb connection and writes the outcome of each
' statement to a log file. Both ExecuteScriptSQL overloads read the file line by line and pass
' each trimmed line through SectionTag and DataProviderTag. Those two methods turn recognised tag
' lines into empty strings and update the shared private flags. Other lines are joined into one
' statement until a blank line, a tag or the end of file sends it, after ReplaceSQL has
' substituted the ParamSQL pairs. All parsing state lives in fields and is reset at the start of
' each call, so two calls on one instance must not run at the same time.
Option Explicit On 
Imports Microsoft.VisualBasic
Imports System
Imports System.IO
Imports AppDb
Imports System.Diagnostics

Public Class ScriptSQL
	Private Log As FileLogger
	''' <summary>
	''' Name of the section whose start tag was read last; the section overload compares it with the
	''' requested name.
	''' </summary>
	Private prvSectionName As String = ""
	''' <summary>
	''' Provider filter for the following statements: 0 runs them on any connection, otherwise only
	''' when it equals the connection's ProviderType.
	''' </summary>
	Private prvProviderSupported As Integer = 0
	Private prvExitOnError As Boolean = False
	''' <summary>
	''' Set when a statement fails; only EXIT_ON_ERROR sections read it, skipping their remaining
	''' statements until &lt;END_SECTION&gt;.
	''' </summary>
	Private prvErrorSQL As Boolean = False
	''' <summary>
	''' Set only by the section overload, when the requested section's &lt;END_SECTION&gt; is read;
	''' it stops the reading of the file.
	''' </summary>
	Private prvExitScript As Boolean = False
	''' <summary>
	''' Applies only to the next executed statement; it is cleared after that statement's commit or
	''' rollback.
	''' </summary>
	Private prvSQLTransaction As Boolean = False
	''' <summary>
	''' Statement number used in log messages; only section tags reset it, so without sections the
	''' numbering continues from one call to the next.
	''' </summary>
	Private prvNumeroSQL As Integer
	''' <summary>
	''' Rows of placeholder (column 0) and replacement value (column 1).
	''' </summary>
	Private prvParamSQL(0, 1) As String

	Public Sub New(ByVal FilePath As String)
		' The default pair has an empty value, and ReplaceSQL skips empty values, so this
		' placeholder stays in the text until a caller sets a value.
		prvParamSQL(0, 0) = "<Database Name>"
		prvParamSQL(0, 1) = ""
		Log = New FileLogger("LogFile.txt", FilePath)
	End Sub

	''' <summary>
	''' Returns and replaces the array itself; a new array needs two columns, since ReplaceSQL reads
	''' indexes 0 and 1 of each row.
	''' </summary>
	Public Property ParamSQL() As String(,)
		Get
			Return prvParamSQL
		End Get
		Set(ByVal Value As String(,))
			prvParamSQL = Value
		End Set
	End Property

	''' <summary>
	''' Runs every statement whose provider filter matches, going through all sections in file
	''' order.
	''' </summary>
	Public Sub ExecuteScriptSQL(ByVal Conn As AppDb.AppDbConnection, ByVal ScriptName As String)
		' Read a text file line by line.
		Dim SQLLine As String
		Dim SQLScript As StreamReader
		Dim SQLCommand As New AppDb.AppDbCommand(Conn.ProviderType)
		Dim SQL As String = ""
		Try
			prvProviderSupported = 0
			prvSQLTransaction = False
			prvExitOnError = False
			prvErrorSQL = False
			prvExitScript = False
			prvSectionName = ""
			SQLScript = System.IO.File.OpenText(ScriptName)
			Do
				SQLLine = SQLScript.ReadLine
				If Not SQLLine Is Nothing Then
					SQLLine = SQLLine.Trim(" "c, ControlChars.Tab)
				End If
				' Tag lines come back as empty strings, so a tag also ends the statement being
				' collected, just as a blank line does.
				SectionTag(SQLLine)
				DataProviderTag(SQLLine)
				' At end of file SQLLine is Nothing, which VB compares equal to "", so a last
				' statement with no trailing blank line still runs.
				If SQLLine = "" And SQL <> "" Then
					If prvProviderSupported = CInt(Conn.ProviderType) Or prvProviderSupported = 0 Then
						' The counter is incremented even when an earlier error makes the
						' statement skip, so log numbers match positions within the section.
						prvNumeroSQL = prvNumeroSQL + 1
						If prvExitOnError Then
							If Not prvErrorSQL Then
								SQLCommand.Connection = Conn
								SQLCommand.CommandText = ReplaceSQL(SQL, prvParamSQL)
								Try
									If prvSQLTransaction Then
										' BEGIN TRANSACTION is sent together with the statement;
										' the separate COMMIT or ROLLBACK below then ends it on
										' the same connection.
										SQLCommand.CommandText = "BEGIN TRANSACTION " & vbCrLf & SQLCommand.CommandText
										Log.WriteLog("Instruzione SQL n. " & prvNumeroSQL.ToString & " - Sotto Tranzazione.", EventLogEntryType.Information)
									End If
									SQLCommand.ExecuteNonQuery()
									If prvSQLTransaction Then
										prvSQLTransaction = False
										SQLCommand.CommandText = "COMMIT TRANSACTION"
										SQLCommand.ExecuteNonQuery()
									End If
									Log.WriteLog("Instruzione SQL n. " & prvNumeroSQL.ToString & " - Eseguita con successo.", EventLogEntryType.Information)
								Catch ex As Exception
									prvErrorSQL = True
									Log.WriteLog("Instruzione SQL n. " & prvNumeroSQL.ToString & " - " & ex.Message, EventLogEntryType.Error)
									If prvSQLTransaction Then
										prvSQLTransaction = False
										SQLCommand.CommandText = "ROLLBACK TRANSACTION"
										' An exception from the rollback is not caught here; it
										' reaches the outer Catch and ends the whole run.
										SQLCommand.ExecuteNonQuery()
										Log.WriteLog("Instruzione SQL n. " & prvNumeroSQL.ToString & " - Eseguito ROLLBACK.", EventLogEntryType.Information)
									End If
								End Try
							End If
						Else
							' In CONTINUE_ON_ERROR sections and outside any section, a failure is
							' only logged and the next statement still runs.
							SQLCommand.Connection = Conn
							SQLCommand.CommandText = ReplaceSQL(SQL, prvParamSQL)
							Try
								If prvSQLTransaction Then
									SQLCommand.CommandText = "BEGIN TRANSACTION " & vbCrLf & SQLCommand.CommandText
									Log.WriteLog("Instruzione SQL n. " & prvNumeroSQL.ToString & " - Sotto Tranzazione.", EventLogEntryType.Information)
								End If
								SQLCommand.ExecuteNonQuery()
								If prvSQLTransaction Then
									prvSQLTransaction = False
									SQLCommand.CommandText = "COMMIT TRANSACTION"
									SQLCommand.ExecuteNonQuery()
								End If
								Log.WriteLog("Instruzione SQL n. " & prvNumeroSQL.ToString & " - Eseguita con successo.", EventLogEntryType.Information)
							Catch ex As Exception
								Log.WriteLog("Instruzione SQL n. " & prvNumeroSQL.ToString & " - " & ex.Message, EventLogEntryType.Error)
								If prvSQLTransaction Then
									prvSQLTransaction = False
									SQLCommand.CommandText = "ROLLBACK TRANSACTION"
									SQLCommand.ExecuteNonQuery()
									Log.WriteLog("Instruzione SQL n. " & prvNumeroSQL.ToString & " - Eseguito ROLLBACK.", EventLogEntryType.Information)
								End If
							End Try
						End If
					End If
					' The text is cleared even when the provider filter skips the statement, so
					' skipped text never joins the next one.
					SQL = ""
				Else
					' A GO line is dropped rather than sent; only blank lines and tags separate
					' statements, so GO followed directly by more SQL merges both parts.
					If Not SQLLine Is Nothing AndAlso SQLLine.ToUpper = "GO" Then SQLLine = ""
					If SQL = "" Then
						SQL = SQL & SQLLine
					Else
						' Lines are joined with a space and CRLF, so "SELECT 1" and "FROM T"
						' become "SELECT 1 " CRLF "FROM T".
						If SQLLine <> "" Then SQL = SQL & " " & vbCrLf & SQLLine
					End If
				End If
			Loop While Not (SQLLine Is Nothing)
		Catch ex As Exception
			Throw ex
		Finally
			' SQLScript stays Nothing if OpenText fails, hence the check.
			If Not SQLScript Is Nothing Then SQLScript.Close()
		End Try
	End Sub

	''' <summary>
	''' Runs only the statements inside the section whose name equals SectionName; statements of
	''' other sections are read but ignored.
	''' </summary>
	Public Sub ExecuteScriptSQL(ByVal Conn As AppDb.AppDbConnection, ByVal ScriptName As String, ByVal SectionName As String)
		' Read a text file line by line.
		Dim SQLScript As StreamReader
		Dim SQLCommand As New AppDb.AppDbCommand(Conn.ProviderType)
		Dim SQLLine As String
		Dim SQL As String = ""
		Try
			prvProviderSupported = 0
			prvSQLTransaction = False
			prvExitOnError = False
			prvErrorSQL = False
			prvExitScript = False
			prvSectionName = ""
			SQLScript = System.IO.File.OpenText(ScriptName)
			Do
				SQLLine = SQLScript.ReadLine
				If Not SQLLine Is Nothing Then
					SQLLine = SQLLine.Trim(" "c, ControlChars.Tab)
				End If
				' Called for every line, so prvSectionName follows each section start, including
				' sections that are not run.
				SectionTag(SQLLine, SectionName)
				DataProviderTag(SQLLine, SectionName)
				' Exit Try leaves before any statement still being collected is sent, so the last
				' statement of the section needs a blank line before <END_SECTION>.
				If prvExitScript Then Exit Try
				' Lines before the first section tag run only when SectionName is empty, since
				' prvSectionName starts as "".
				If prvSectionName = SectionName Then
					If SQLLine = "" And SQL <> "" Then
						If prvProviderSupported = CInt(Conn.ProviderType) Or prvProviderSupported = 0 Then
							prvNumeroSQL = prvNumeroSQL + 1
							If prvExitOnError Then
								If Not prvErrorSQL Then
									SQLCommand.Connection = Conn
									SQLCommand.CommandText = ReplaceSQL(SQL, prvParamSQL)
									Try
										If prvSQLTransaction Then
											SQLCommand.CommandText = "BEGIN TRANSACTION " & vbCrLf & SQLCommand.CommandText
											Log.WriteLog("Instruzione SQL n. " & prvNumeroSQL.ToString & " - Sotto Tranzazione.", EventLogEntryType.Information)
										End If
										SQLCommand.ExecuteNonQuery()
										If prvSQLTransaction Then
											prvSQLTransaction = False
											SQLCommand.CommandText = "COMMIT TRANSACTION"
											SQLCommand.ExecuteNonQuery()
										End If
										Log.WriteLog("Instruzione SQL n. " & prvNumeroSQL.ToString & " - Eseguita con successo.", EventLogEntryType.Information)
									Catch ex As Exception
										prvErrorSQL = True
										Log.WriteLog("Instruzione SQL n. " & prvNumeroSQL.ToString & " - " & ex.Message, EventLogEntryType.Error)
										If prvSQLTransaction Then
											prvSQLTransaction = False
											SQLCommand.CommandText = "ROLLBACK TRANSACTION"
											SQLCommand.ExecuteNonQuery()
											Log.WriteLog("Instruzione SQL n. " & prvNumeroSQL.ToString & " - Eseguito ROLLBACK.", EventLogEntryType.Information)
										End If
									End Try
								End If
							Else
								SQLCommand.Connection = Conn
								SQLCommand.CommandText = ReplaceSQL(SQL, prvParamSQL)
								Try
									If prvSQLTransaction Then
										SQLCommand.CommandText = "BEGIN TRANSACTION " & vbCrLf & SQLCommand.CommandText
										Log.WriteLog("Instruzione SQL n. " & prvNumeroSQL.ToString & " - Sotto Tranzazione.", EventLogEntryType.Information)
									End If
									SQLCommand.ExecuteNonQuery()
									If prvSQLTransaction Then
										prvSQLTransaction = False
										SQLCommand.CommandText = "COMMIT TRANSACTION"
										SQLCommand.ExecuteNonQuery()
									End If
									Log.WriteLog("Instruzione SQL n. " & prvNumeroSQL.ToString & " - Eseguita con successo.", EventLogEntryType.Information)
								Catch ex As Exception
									Log.WriteLog("Instruzione SQL n. " & prvNumeroSQL.ToString & " - " & ex.Message, EventLogEntryType.Error)
									If prvSQLTransaction Then
										prvSQLTransaction = False
										SQLCommand.CommandText = "ROLLBACK TRANSACTION"
										SQLCommand.ExecuteNonQuery()
										Log.WriteLog("Instruzione SQL n. " & prvNumeroSQL.ToString & " - Eseguito ROLLBACK.", EventLogEntryType.Information)
									End If
								End Try
							End If
						End If
						SQL = ""
					Else
						If Not SQLLine Is Nothing AndAlso SQLLine.ToUpper = "GO" Then SQLLine = ""
						If SQL = "" Then
							SQL = SQL & SQLLine
						Else
							If SQLLine <> "" Then SQL = SQL & " " & vbCrLf & SQLLine
						End If
					End If
				End If
			Loop While Not (SQLLine Is Nothing)
		Catch ex As Exception
			Throw ex
		Finally
			If Not SQLScript Is Nothing Then SQLScript.Close()
		End Try
	End Sub

	''' <summary>
	''' Tags match by prefix, and the name starts at index 30, just past the 29-character tag and
	''' one separator: "&lt;START_SECTION_EXIT_ON_ERROR&gt; Setup" gives "Setup". The line is
	''' already trimmed, so a tag with no name makes Substring throw.
	''' </summary>
	Private Sub SectionTag(ByRef CommandTag As String)
		If CommandTag = "" Then
		ElseIf CommandTag.StartsWith("<START_SECTION_EXIT_ON_ERROR>") Then
			prvExitOnError = True
			prvSectionName = CommandTag.Substring(30)
			CommandTag = ""
			' Each section numbers its statements from 1.
			prvNumeroSQL = 0
			Log.WriteLog("Section Name: " & prvSectionName, EventLogEntryType.Information)
			Log.WriteLog("Section Type: EXIT_ON_ERROR", EventLogEntryType.Information)
		ElseIf CommandTag.StartsWith("<START_SECTION_CONTINUE_ON_ERROR>") Then
			prvExitOnError = False
			' Index 34 likewise skips the 33-character tag and one separator.
			prvSectionName = CommandTag.Substring(34)
			CommandTag = ""
			prvNumeroSQL = 0
			Log.WriteLog("Section Name: " & prvSectionName, EventLogEntryType.Information)
			Log.WriteLog("Section Type: CONTINUE_ON_ERROR", EventLogEntryType.Information)
		ElseIf CommandTag.StartsWith("<START_TRANSACTION>") Then
			' Covers only the statement that follows; ExecuteScriptSQL clears the flag after
			' running it.
			prvSQLTransaction = True
			CommandTag = ""
		ElseIf CommandTag.StartsWith("<END_SECTION>") Then
			' Clears the failed state so the next section starts clean; the provider filter is not
			' reset here.
			prvExitOnError = False
			prvErrorSQL = False
			CommandTag = ""
			prvNumeroSQL = 0
		End If
	End Sub

	''' <summary>
	''' Reads the same tags as above, but logging, transactions and the end flag apply only inside
	''' the requested section. &lt;END_SECTION&gt; is not blanked here; the caller either stops on
	''' it or ignores the line.
	''' </summary>
	Private Sub SectionTag(ByRef CommandTag As String, ByVal SectionName As String)
		If CommandTag = "" Then
		ElseIf CommandTag.StartsWith("<START_SECTION_EXIT_ON_ERROR>") Then
			prvExitOnError = True
			prvSectionName = CommandTag.Substring(30)
			CommandTag = ""
			prvNumeroSQL = 0
			If prvSectionName = SectionName Then
				Log.WriteLog("Section Name: " & prvSectionName, EventLogEntryType.Information)
				Log.WriteLog("Section Type: EXIT_ON_ERROR", EventLogEntryType.Information)
			End If
		ElseIf CommandTag.StartsWith("<START_SECTION_CONTINUE_ON_ERROR>") Then
			prvExitOnError = False
			prvSectionName = CommandTag.Substring(34)
			CommandTag = ""
			prvNumeroSQL = 0
			If prvSectionName = SectionName Then
				Log.WriteLog("Section Name: " & prvSectionName, EventLogEntryType.Information)
				Log.WriteLog("Section Type: CONTINUE_ON_ERROR", EventLogEntryType.Information)
			End If
		ElseIf CommandTag.StartsWith("<START_TRANSACTION>") Then
			If prvSectionName = SectionName Then prvSQLTransaction = True
			CommandTag = ""
		ElseIf CommandTag.StartsWith("<END_SECTION>") Then
			If prvSectionName = SectionName Then prvExitScript = True
		End If
	End Sub

	''' <summary>
	''' The whole line must equal the tag, unlike section tags, which match by prefix; the setting
	''' lasts until another provider tag, across section boundaries.
	''' </summary>
	Private Sub DataProviderTag(ByRef CommandTag As String)
		If CommandTag = "" Then
		Else
			Select Case CommandTag
				Case "<START_DATAPROVIDER_SQL>"
					' 0 means no filter, so standard SQL runs on every provider.
					prvProviderSupported = 0
					Log.WriteLog("Data Provider: SQL Standard", EventLogEntryType.Information)
					CommandTag = ""
				Case "<START_DATAPROVIDER_MSDE>"
					prvProviderSupported = ProviderSupported.MSDE
					Log.WriteLog("Data Provider: MSDE", EventLogEntryType.Information)
					CommandTag = ""
				Case "<START_DATAPROVIDER_MSSQL>"
					prvProviderSupported = ProviderSupported.MSSQL
					Log.WriteLog("Data Provider: MSSQL", EventLogEntryType.Information)
					CommandTag = ""
				Case "<START_DATAPROVIDER_OLEDB>"
					prvProviderSupported = ProviderSupported.OLEDB
					Log.WriteLog("Data Provider: OLEDB", EventLogEntryType.Information)
					CommandTag = ""
				Case "<END_DATAPROVIDER>"
					prvProviderSupported = 0
					CommandTag = ""
			End Select
		End If
	End Sub

	''' <summary>
	''' Provider tags outside the requested section are left as they are; the caller ignores those
	''' lines.
	''' </summary>
	Private Sub DataProviderTag(ByRef CommandTag As String, ByVal SectionName As String)
		If CommandTag = "" Then
		Else
			If prvSectionName = SectionName Then
				Select Case CommandTag
					Case "<START_DATAPROVIDER_SQL>"
						prvProviderSupported = 0
						Log.WriteLog("Data Provider: SQL Standard", EventLogEntryType.Information)
						CommandTag = ""
					Case "<START_DATAPROVIDER_MSDE>"
						prvProviderSupported = ProviderSupported.MSDE
						Log.WriteLog("Data Provider: MSDE", EventLogEntryType.Information)
						CommandTag = ""
					Case "<START_DATAPROVIDER_MSSQL>"
						prvProviderSupported = ProviderSupported.MSSQL
						Log.WriteLog("Data Provider: MSSQL", EventLogEntryType.Information)
						CommandTag = ""
					Case "<START_DATAPROVIDER_OLEDB>"
						prvProviderSupported = ProviderSupported.OLEDB
						Log.WriteLog("Data Provider: OLEDB", EventLogEntryType.Information)
						CommandTag = ""
					Case "<END_DATAPROVIDER>"
						prvProviderSupported = 0
						CommandTag = ""
				End Select
			End If
		End If
	End Sub

	''' <summary>
	''' Replaces every occurrence, ignoring case. InStr is 1-based, so subtracting 1 gives the index
	''' for Remove and Insert, and moving i past the inserted value stops a value containing the
	''' search text from being matched again. With value "Bil", "USE &lt;database name&gt;" matches
	''' at 5, so i=4 gives "USE Bil" and i=7, and the next search finds nothing.
	''' </summary>
	Private Function strReplace(ByVal strSource As String, ByVal strSearch As String, ByVal strValue As String) As String
		Dim i As Integer = 0
		' An empty search string would keep matching at the current position, so the loop would
		' never end.
		If strSearch = "" Then Return strSource
		While InStr(i + 1, strSource, strSearch, CompareMethod.Text) > 0
			i = InStr(i + 1, strSource, strSearch, CompareMethod.Text) - 1
			strSource = strSource.Remove(i, strSearch.Length)
			strSource = strSource.Insert(i, strValue)
			i = i + strValue.Length
		End While
		Return strSource
	End Function

	''' <summary>
	''' Applies the rows in order, each to the result of the previous ones; rows with an empty value
	''' are skipped, leaving their placeholder in the text.
	''' </summary>
	Private Function ReplaceSQL(ByVal strSource As String, ByVal Parameter(,) As String) As String
		Dim strRet As String = strSource
		For i As Integer = 0 To UBound(Parameter)
			If Not (Parameter(i, 1) = "") Then
				strRet = strReplace(strRet, Parameter(i, 0), Parameter(i, 1))
			End If
		Next
		ReplaceSQL = strRet
	End Function
End Class
