' Keeps up to five accounting periods, addressed by slot index 0 to 4 or by the letters A to E,
' each slot holding a period ID, type, month and year in one row of prvPeriodi. SetPeriodo fills a
' slot by looking up a month and year, or by loading an existing ID, through the Periodi table on
' the global connection. CreatePeriodo inserts a missing period whose code comes from a Contatore
' counter. GetPeriodo copies the current slot into the PeriodoID, TipoPeriodo, Mese and Esercizio
' properties, so those properties change only when it is called. A slot ID of -1 marks a period
' that was not found or not created.
Imports AppDb
Imports AppDBBaseClass

Public Class EnvPeriodi

	''' <summary>
	''' Matches the five letters A to E accepted by the letter-based properties.
	''' </summary>
	Public Const NUMERO_PERIODI_GESTITI As Integer = 5
	''' <summary>
	''' Index of the slot that GetPeriodo reads and the argument-free CreatePeriodo fills; it starts
	''' at slot 0, which is letter A.
	''' </summary>
	Private prvPeriodoCorrente As Integer = 0
	''' <summary>
	''' Columns are 0 period ID, 1 period type, 2 month and 3 year.
	''' </summary>
	Private prvPeriodi(,) As Integer
	Private prvPeriodoID As Integer
	Private prvTipoPeriodo As Integer
	Private prvMese As Integer
	Private prvEsercizio As Integer
	Private prvPeriodoCounter As Contatore
	Private prvPeriodo As Periodi
	Private prvGlbConn As EnvConn

	Sub New(ByRef GlbConn As EnvConn, ByRef LocConn As EnvConn)
		prvGlbConn = GlbConn
		' Allocates 5 rows by 4 columns, all 0 until SetPeriodo or CreatePeriodo fills them.
		ReDim prvPeriodi(NUMERO_PERIODI_GESTITI - 1, 3)
	End Sub

	Public ReadOnly Property PeriodoID() As Integer
		Get
			PeriodoID = prvPeriodoID
		End Get
	End Property

	Public ReadOnly Property TipoPeriodo() As Integer
		Get
			TipoPeriodo = prvTipoPeriodo
		End Get
	End Property

	Public ReadOnly Property Mese() As Integer
		Get
			Mese = prvMese
		End Get
	End Property

	Public ReadOnly Property Esercizio() As Integer
		Get
			Esercizio = prvEsercizio
		End Get
	End Property

	''' <summary>
	''' Letters are case-insensitive and map to slots by character code: "c" becomes "C", Asc gives
	''' 67, and 67 minus 65 is slot 2. Any other string returns -1.
	''' </summary>
	Public ReadOnly Property PeriodoID(ByVal Periodo As String) As Integer
		Get
			Select Case Periodo.ToUpper
				Case "A", "B", "C", "D", "E"
					Return prvPeriodi(Asc(Periodo.ToUpper) - 65, 0)
				Case Else
					Return -1
			End Select
		End Get
	End Property

	''' <summary>
	''' The period ID of the slot named by its letter, so EnvPeriodi("A") equals PeriodoID("A").
	''' </summary>
	Default Public ReadOnly Property Item(ByVal Periodo As String) As Integer
		Get
			Return PeriodoID(Periodo)
		End Get
	End Property

	''' <summary>
	''' The period ID held in slot Index (0 to 4).
	''' </summary>
	Public ReadOnly Property Periodo(ByVal Index As Integer) As Integer
		Get
			' There is no range check, so an index outside 0 to 4 raises IndexOutOfRangeException.
			Return prvPeriodi(Index, 0)
		End Get
	End Property

	Public ReadOnly Property Mese(ByVal Periodo As String) As Integer
		Get
			Select Case Periodo.ToUpper
				Case "A", "B", "C", "D", "E"
					Mese = prvPeriodi(Asc(Periodo.ToUpper) - 65, 2)
				Case Else
					Mese = -1
			End Select
		End Get
	End Property

	Public ReadOnly Property Esercizio(ByVal Periodo As String) As Integer
		Get
			Select Case Periodo.ToUpper
				Case "A", "B", "C", "D", "E"
					Esercizio = prvPeriodi(Asc(Periodo.ToUpper) - 65, 3)
				Case Else
					Esercizio = -1
			End Select
		End Get
	End Property

	''' <summary>
	''' Each call builds a new list of 12 items, with month numbers 1 to 12 as Short plus their
	''' names. "en" in any case gives English; every other value, including an empty string, gives
	''' Italian.
	''' </summary>
	Public ReadOnly Property NomeMesi(ByVal Language As String) As ArrayList
		Get
			Dim nm As New ArrayList

			Select Case Language.ToUpper
				Case "EN"
					nm.Add(New ValueDescriptionItem(CShort(1), "January"))
					nm.Add(New ValueDescriptionItem(CShort(2), "February"))
					nm.Add(New ValueDescriptionItem(CShort(3), "March"))
					nm.Add(New ValueDescriptionItem(CShort(4), "April"))
					nm.Add(New ValueDescriptionItem(CShort(5), "May"))
					nm.Add(New ValueDescriptionItem(CShort(6), "June"))
					nm.Add(New ValueDescriptionItem(CShort(7), "July"))
					nm.Add(New ValueDescriptionItem(CShort(8), "August"))
					nm.Add(New ValueDescriptionItem(CShort(9), "September"))
					nm.Add(New ValueDescriptionItem(CShort(10), "October"))
					nm.Add(New ValueDescriptionItem(CShort(11), "November"))
					nm.Add(New ValueDescriptionItem(CShort(12), "December"))
				Case Else
					nm.Add(New ValueDescriptionItem(CShort(1), "Gennaio"))
					nm.Add(New ValueDescriptionItem(CShort(2), "Febbraio"))
					nm.Add(New ValueDescriptionItem(CShort(3), "Marzo"))
					nm.Add(New ValueDescriptionItem(CShort(4), "Aprile"))
					nm.Add(New ValueDescriptionItem(CShort(5), "Maggio"))
					nm.Add(New ValueDescriptionItem(CShort(6), "Giugno"))
					nm.Add(New ValueDescriptionItem(CShort(7), "Luglio"))
					nm.Add(New ValueDescriptionItem(CShort(8), "Agosto"))
					nm.Add(New ValueDescriptionItem(CShort(9), "Settembre"))
					nm.Add(New ValueDescriptionItem(CShort(10), "Ottobre"))
					nm.Add(New ValueDescriptionItem(CShort(11), "Novembre"))
					nm.Add(New ValueDescriptionItem(CShort(12), "Dicembre"))
			End Select

			Return nm
		End Get
	End Property

	Public Sub GetPeriodo()
		' Only the current slot is copied; the other slots are read through the letter-based or
		' index-based properties.
		prvPeriodoID = prvPeriodi(prvPeriodoCorrente, 0)
		prvTipoPeriodo = prvPeriodi(prvPeriodoCorrente, 1)
		prvMese = prvPeriodi(prvPeriodoCorrente, 2)
		prvEsercizio = prvPeriodi(prvPeriodoCorrente, 3)
	End Sub

	Public Sub SetPeriodo(ByVal Periodo As Integer, ByVal Mese As Integer, ByVal Esercizio As Integer)
		' Without an open global connection no lookup is attempted, and the slot is marked not
		' found.
		If prvGlbConn.EnvConnState = System.Data.ConnectionState.Open Then
			prvPeriodo = New Periodi(prvGlbConn.Conn, "Periodi")
			' The lookup asks only for type 0 periods, and its result is stored as returned, so a
			' missing period leaves -1 here.
			prvPeriodi(Periodo, 0) = prvPeriodo.GetPeriodoID(0, Mese, Esercizio)
			prvPeriodo.Dispose()
			prvPeriodo = Nothing
			prvPeriodi(Periodo, 1) = 0
			prvPeriodi(Periodo, 2) = Mese
			prvPeriodi(Periodo, 3) = Esercizio
		Else
			prvPeriodi(Periodo, 0) = -1
			prvPeriodi(Periodo, 1) = 0
			prvPeriodi(Periodo, 2) = -1
			prvPeriodi(Periodo, 3) = -1
		End If
		' Period info is refreshed only when the current slot receives a valid ID.
		If prvPeriodi(Periodo, 0) <> -1 And Periodo = prvPeriodoCorrente Then
			Call GetInfoPeriodo()
		End If
	End Sub

	''' <summary>
	''' Loads the period row by its ID, so the slot gets the stored type instead of 0; this overload
	''' does not check the connection state first.
	''' </summary>
	Public Sub SetPeriodo(ByVal Periodo As Integer, ByVal PeriodoID As Integer)
		prvPeriodo = New Periodi(prvGlbConn.Conn, "Periodi", PeriodoID, 0)
		prvPeriodo.GetTable()
		' NoMoreRows after GetTable means that no row matched the ID.
		If prvPeriodo.NoMoreRows Then
			prvPeriodi(Periodo, 0) = -1
			prvPeriodi(Periodo, 1) = 0
			prvPeriodi(Periodo, 2) = -1
			prvPeriodi(Periodo, 3) = -1
		Else
			prvPeriodi(Periodo, 0) = PeriodoID
			prvPeriodi(Periodo, 1) = prvPeriodo.Item("TipoPeriodo")
			prvPeriodi(Periodo, 2) = prvPeriodo.Item("Mese")
			prvPeriodi(Periodo, 3) = prvPeriodo.Item("Esercizio")
		End If
		prvPeriodo.Dispose()
		prvPeriodo = Nothing
		If prvPeriodi(Periodo, 0) <> -1 And Periodo = prvPeriodoCorrente Then
			Call GetInfoPeriodo()
		End If
	End Sub

	''' <summary>
	''' Returns the new Codice, or -1 when a type 0 period already exists for that month and year,
	''' in which case nothing is inserted.
	''' </summary>
	Public Function CreatePeriodo(ByVal Periodo As Integer, ByVal Mese As Integer, _
									ByVal Esercizio As Integer) As Integer
		CreatePeriodo = -1
		prvPeriodoCounter = New Contatore(prvGlbConn.Conn, "Contatori")
		prvPeriodoCounter.GetCounter(5)
		prvPeriodo = New Periodi(prvGlbConn.Conn, "Periodi")
		' The counter is loaded before this check, but its value is used only when a row is added.
		If prvPeriodo.GetPeriodoID(0, Mese, Esercizio) = -1 Then
			prvPeriodo.GetNewRow()
			CreatePeriodo = prvPeriodoCounter.GetCounterValue(1)
			prvPeriodo.Item("Codice") = CreatePeriodo
			prvPeriodo.Item("TipoPeriodo") = 0
			prvPeriodo.Item("Mese") = Mese
			prvPeriodo.Item("Esercizio") = Esercizio
			' LastDayOfMonth takes a zero-based index, hence Mese - 1. For example, Mese = 4 reads
			' index 3, which is 30, giving 30 April; February gives 29 in a leap year.
			prvPeriodo.Item("DataFine") = New Date(Esercizio, Mese, LastDayOfMonth(Mese - 1, Esercizio))
			prvPeriodo.Insert()
			prvPeriodo.Update()
		End If
		prvPeriodo.Dispose()
		prvPeriodo = Nothing
		prvPeriodoCounter.Dispose()
		prvPeriodoCounter = Nothing
		' The slot stores the return value, so it holds -1 when the period already existed, while
		' its month and year are still recorded.
		prvPeriodi(Periodo, 0) = CreatePeriodo
		prvPeriodi(Periodo, 1) = 0
		prvPeriodi(Periodo, 2) = Mese
		prvPeriodi(Periodo, 3) = Esercizio
	End Function

	''' <summary>
	''' Works like the overload above but takes the month and year from the current slot, which must
	''' already be filled, and updates only that slot's ID and type columns.
	''' </summary>
	Public Function CreatePeriodo() As Integer
		CreatePeriodo = -1
		prvPeriodoCounter = New Contatore(prvGlbConn.Conn, "Contatori")
		prvPeriodoCounter.GetCounter(5)
		prvPeriodo = New Periodi(prvGlbConn.Conn, "Periodi")
		If prvPeriodo.GetPeriodoID(0, prvPeriodi(prvPeriodoCorrente, 2), prvPeriodi(prvPeriodoCorrente, 3)) = -1 Then
			prvPeriodo.GetNewRow()
			CreatePeriodo = prvPeriodoCounter.GetCounterValue(1)
			prvPeriodo.Item("Codice") = CreatePeriodo
			prvPeriodo.Item("TipoPeriodo") = 0
			prvPeriodo.Item("Mese") = prvPeriodi(prvPeriodoCorrente, 2)
			prvPeriodo.Item("Esercizio") = prvPeriodi(prvPeriodoCorrente, 3)
			prvPeriodo.Item("DataFine") = New Date(prvPeriodi(prvPeriodoCorrente, 3), prvPeriodi(prvPeriodoCorrente, 2), LastDayOfMonth(prvPeriodi(prvPeriodoCorrente, 2) - 1, prvPeriodi(prvPeriodoCorrente, 3)))
			prvPeriodo.Insert()
			prvPeriodo.Update()
		End If
		prvPeriodo.Dispose()
		prvPeriodo = Nothing
		prvPeriodoCounter.Dispose()
		prvPeriodoCounter = Nothing
		prvPeriodi(prvPeriodoCorrente, 0) = CreatePeriodo
		prvPeriodi(prvPeriodoCorrente, 1) = 0
	End Function

	Private Sub GetInfoPeriodo()

	End Sub

	''' <summary>
	''' Month is zero-based, so 1 means February: for 2023 it reads 28 from the table, and for 2024,
	''' a leap year, it returns 29. An index outside 0 to 11 raises IndexOutOfRangeException.
	''' </summary>
	Private Function LastDayOfMonth(ByVal Month As Integer, ByVal Year As Integer) As Byte
		Dim LastDayFM() As Byte = {31, 28, 31, 30, 31, 30, 31, 31, 30, 31, 30, 31}
		If Month = 1 AndAlso Date.IsLeapYear(Year) Then Return 29
		Return LastDayFM(Month)
	End Function

	''' <summary>
	''' Leaves prvPeriodi and prvGlbConn unset, so the slot-based members need the other
	''' constructor.
	''' </summary>
	Public Sub New()
	End Sub

End Class
