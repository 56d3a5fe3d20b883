' Builds and opens the application's database connection from settings stored under the
' application's name. The constructor loads a five-row name/value table from the Connessione
' section (provider code, data source, user, password, catalog). Each open method maps the
' provider code to a ProviderSupported value, turns the table into a connection string with strCnn
' and opens a connection. EnvConnState and EnvDBState report the outcome to callers, and
' SetParametersCnn writes an edited table back to the same settings.
Imports AppDb

Public Class EnvConn
	''' <summary>
	''' Created once in the constructor and reused by every open method except the overload that
	''' receives its own connection.
	''' </summary>
	Public Conn As AppDbConnection
	Private prvCodApp As EnvCodApp
	''' <summary>
	''' Set from Conn.State after a successful open and to 0 after a failed one, so callers compare
	''' it with System.Data.ConnectionState values.
	''' </summary>
	Private prvEnvConnState As Integer = 0
	''' <summary>
	''' -1 marks a failed open, or a parameterless open with no saved catalog; otherwise it keeps
	''' whatever a caller set.
	''' </summary>
	Private prvEnvDBState As Integer = 0
	''' <summary>
	''' Rows 0 to 4 are Provider, Data Source, User ID, Password and Initial Catalog; column 0 is
	''' the key written into the connection string and column 1 is its value. strCnn relies on this
	''' order: row 0 is the provider code, rows 2 and 3 are credentials and the last row is the
	''' catalog.
	''' </summary>
	Private prvConnParameter(4, 1) As String
	''' <summary>
	''' "1" switches strCnn to Windows authentication; it is read from settings, but
	''' SetParametersCnn does not save it.
	''' </summary>
	Private prvIntegratedSecurity As String

	Public Sub New(ByVal CodiceApplicazione As EnvCodApp)
		prvCodApp = CodiceApplicazione
		' Settings must be loaded before any open method runs, because all of them read
		' prvConnParameter.
		Call GetParametersCnn()
		Conn = New AppDbConnection
	End Sub

	Public Property EnvDBState() As Integer
		Get
			EnvDBState = prvEnvDBState
		End Get
		Set(ByVal Value As Integer)
			prvEnvDBState = Value
		End Set
	End Property

	Public ReadOnly Property EnvConnState() As Integer
		Get
			Return prvEnvConnState
		End Get
	End Property

	Public Property EnvConnParameter() As String(,)
		Get
			Return prvConnParameter
		End Get
		Set(ByVal Value As String(,))
			prvConnParameter = Value
		End Set
	End Property

	''' <summary>
	''' An empty argument uses the saved catalog; any other value replaces it in the returned string
	''' without changing the table.
	''' </summary>
	Public Function GetConnectionString(ByVal InitialCatalog As String) As String
		If InitialCatalog = "" Then
			Return strCnn(prvConnParameter)
		Else
			Return strCnn(prvConnParameter, InitialCatalog)
		End If
	End Function

	''' <summary>
	''' Errors are caught and shown in a message box rather than raised, so callers must check
	''' EnvConnState afterwards.
	''' </summary>
	Public Sub EnvConnOpen()
		Try
			Conn.ProviderType = GetProviderSupported(CInt(prvConnParameter(0, 1)))
			Conn.ConnectionString = strCnn(prvConnParameter)
			Conn.Open()
			prvEnvConnState = Conn.State
			' A connection to the server with no catalog still opens, but it is flagged as having
			' no database.
			If prvConnParameter(4, 1) = "" Then prvEnvDBState = -1
		Catch ex As Exception
			prvEnvConnState = 0
			prvEnvDBState = -1
			MsgBox(ex.Message)
		End Try
	End Sub

	Public Sub EnvConnOpen(ByVal InitialCatalog As String)
		EnvConnOpen(InitialCatalog, True)
	End Sub

	''' <summary>
	''' Passing ShowMessage as False lets a caller try a catalog silently and then inspect
	''' EnvConnState; unlike the parameterless open, an empty catalog is not flagged here.
	''' </summary>
	Public Sub EnvConnOpen(ByVal InitialCatalog As String, ByVal ShowMessage As Boolean)
		Try
			Conn.ProviderType = GetProviderSupported(CInt(prvConnParameter(0, 1)))
			Conn.ConnectionString = strCnn(prvConnParameter, InitialCatalog)
			Conn.Open()
			prvEnvConnState = Conn.State
		Catch ex As Exception
			prvEnvConnState = 0
			prvEnvDBState = -1
			If ShowMessage Then MsgBox(ex.Message)
		End Try
	End Sub

	''' <summary>
	''' The parameter hides the Conn field, so this opens the caller's connection from the caller's
	''' table and leaves EnvConnState and EnvDBState unchanged.
	''' </summary>
	Public Sub EnvConnOpen(ByVal Conn As AppDbConnection, ByVal Parameter(,) As String)
		Try
			Conn.ProviderType = GetProviderSupported(CInt(Parameter(0, 1)))
			Conn.ConnectionString = strCnn(Parameter)
			Conn.Open()
		Catch ex As Exception
			MsgBox(ex.Message)
		End Try
	End Sub

	Public Sub EnvConnEngOpen()
		Try
			Conn.ProviderType = GetProviderSupported(CInt(prvConnParameter(0, 1)))
			' Modifica per dichiarazione vecchia versione di Engine
			Dim InitialCatalog As String = prvConnParameter(UBound(prvConnParameter), 1)
			prvConnParameter(UBound(prvConnParameter), 1) = ""
			Conn.ConnectionString = strCnn(prvConnParameter)
			prvConnParameter(UBound(prvConnParameter), 1) = InitialCatalog
			' Fine modifica per dichiarazione
			Conn.Open()
			prvEnvConnState = Conn.State
		Catch ex As Exception
			' Unlike the other open methods, a failure here leaves EnvDBState as it was.
			prvEnvConnState = 0
			MsgBox(ex.Message)
		End Try
	End Sub

	''' <summary>
	''' Codes 3 and 4 both map to OLE DB; strCnn tells them apart by adding a different Provider
	''' keyword.
	''' </summary>
	Private Function GetProviderSupported(ByVal Provider As Integer) As ProviderSupported
		Select Case Provider
			Case 1
				Return ProviderSupported.MSSQL
			Case 2
				Return ProviderSupported.MSDE
			Case 3, 4
				Return ProviderSupported.OLEDB
		End Select
	End Function

	''' <summary>
	''' Example without integrated security: provider "4", Data Source srv, User ID u, Password p
	''' and argument db give Provider=SQLOLEDB;Data Source=srv;User ID=u;Password=p;Initial
	''' Catalog=db. Provider "1" gives the same string without the leading Provider pair. Empty
	''' values are skipped, except the catalog when the argument is not empty.
	''' </summary>
	Private Function strCnn(ByVal Parameter(,) As String, ByVal InitialCatalog As String) As String
		Dim i As Integer

		Select Case Parameter(0, 1)
			Case 1, 2
				strCnn = ""
			Case 3
				strCnn = "Provider=MSDAORA"
			Case 4
				strCnn = "Provider=SQLOLEDB"
		End Select

		If prvIntegratedSecurity = "1" Then
			' The loop stops before the catalog row and skips rows 2 and 3, so no user or password
			' is sent. When it ends, i equals the last index, and the next statement reuses it for
			' the catalog key.
			For i = LBound(Parameter, 1) + 1 To UBound(Parameter, 1) - 1
				If Parameter(i, 1) <> "" Then
					If Not (i = 2 Or i = 3) Then
						strCnn = IIf(strCnn = "", "", strCnn & ";") & Parameter(i, 0) & "=" & Parameter(i, 1)
					End If
				End If
			Next i
			' With integrated security the catalog pair is appended even when the argument is
			' empty.
			strCnn = IIf(strCnn = "", "", strCnn & ";") & Parameter(i, 0) & "=" & InitialCatalog
			' per utilizzare l'autenticazione integrata aggiungo nella stringa di connessione
			'la proprietà Trusted_Connection=Yes
			strCnn = IIf(strCnn = "", "", strCnn & ";Integrated Security=SSPI;Trusted_Connection=YES")
		Else
			For i = LBound(Parameter, 1) + 1 To UBound(Parameter, 1)
				If Parameter(i, 1) <> "" OrElse (i = UBound(Parameter) AndAlso InitialCatalog <> "") Then
					' The argument replaces the last row's value, and is added even when no
					' catalog is saved.
					If i = UBound(Parameter) Then
						strCnn = IIf(strCnn = "", "", strCnn & ";") & Parameter(i, 0) & "=" & InitialCatalog
					Else
						strCnn = IIf(strCnn = "", "", strCnn & ";") & Parameter(i, 0) & "=" & Parameter(i, 1)
					End If
				End If
			Next i
		End If
	End Function

	''' <summary>
	''' This overload builds the string the same way as the one above, but takes every row from the
	''' table, including the saved catalog. Under integrated security it keeps the catalog row and
	''' drops rows 2 and 3.
	''' </summary>
	Private Function strCnn(ByVal Parameter(,) As String) As String
		Dim i As Integer

		Select Case Parameter(0, 1)
			Case 1, 2
				strCnn = ""
			Case 3
				strCnn = "Provider=MSDAORA"
			Case 4
				strCnn = "Provider=SQLOLEDB"
		End Select

		If prvIntegratedSecurity = "1" Then
			For i = LBound(Parameter, 1) + 1 To UBound(Parameter, 1)
				If Parameter(i, 1) <> "" Then
					If Not (i = 2 Or i = 3) Then
						strCnn = IIf(strCnn = "", "", strCnn & ";") & Parameter(i, 0) & "=" & Parameter(i, 1)
					End If
				End If
			Next i
			' If nothing was added, the string stays empty and gets no security keywords.
			strCnn = IIf(strCnn = "", "", strCnn & ";Integrated Security=SSPI;Trusted_Connection=YES")
		Else
			For i = LBound(Parameter, 1) + 1 To UBound(Parameter, 1)
				If Parameter(i, 1) <> "" Then
					strCnn = IIf(strCnn = "", "", strCnn & ";") & Parameter(i, 0) & "=" & Parameter(i, 1)
				End If
			Next i
		End If
	End Function


	Private Sub GetParametersCnn()
		' GetSetting reads the per-user Visual Basic settings store under the application name,
		' and each missing key returns its default, so a fresh install yields provider "1" with
		' all other values empty.
		prvIntegratedSecurity = GetSetting(GetAppName(prvCodApp), "Connessione", "Integrated Security", "")

		prvConnParameter(0, 0) = "Provider"
		prvConnParameter(0, 1) = GetSetting(GetAppName(prvCodApp), "Connessione", "Provider", "1")
		prvConnParameter(1, 0) = "Data Source"
		prvConnParameter(1, 1) = GetSetting(GetAppName(prvCodApp), "Connessione", "Data Source", "")
		prvConnParameter(2, 0) = "User ID"
		prvConnParameter(2, 1) = GetSetting(GetAppName(prvCodApp), "Connessione", "User ID", "")
		prvConnParameter(3, 0) = "Password"
		' SetParametersCnn checks the same EncryptedPwd flag, so a password is read back in the
		' same form it was saved.
		If GetSetting(GetAppName(prvCodApp), "Settings", "EncryptedPwd", "") = "1" Then
			prvConnParameter(3, 1) = DecryptPwd(GetSetting(GetAppName(prvCodApp), "Connessione", "Password", ""))
		Else
			prvConnParameter(3, 1) = GetSetting(GetAppName(prvCodApp), "Connessione", "Password", "")
		End If
		prvConnParameter(4, 0) = "Initial Catalog"
		prvConnParameter(4, 1) = GetSetting(GetAppName(prvCodApp), "Connessione", "Initial Catalog", "")
	End Sub

	''' <summary>
	''' Call this after changing EnvConnParameter so that the next EnvConn built for this
	''' application reads the new values.
	''' </summary>
	Public Sub SetParametersCnn()
		SaveSetting(GetAppName(prvCodApp), "Connessione", "Provider", prvConnParameter(0, 1))
		SaveSetting(GetAppName(prvCodApp), "Connessione", "Data Source", prvConnParameter(1, 1))
		SaveSetting(GetAppName(prvCodApp), "Connessione", "User ID", prvConnParameter(2, 1))
		If GetSetting(GetAppName(prvCodApp), "Settings", "EncryptedPwd", "") = "1" Then
			SaveSetting(GetAppName(prvCodApp), "Connessione", "Password", EncryptPwd(prvConnParameter(3, 1)))
		Else
			SaveSetting(GetAppName(prvCodApp), "Connessione", "Password", prvConnParameter(3, 1))
		End If
		SaveSetting(GetAppName(prvCodApp), "Connessione", "Initial Catalog", prvConnParameter(4, 1))
	End Sub

End Class
