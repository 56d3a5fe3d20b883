' Reads and creates rows of the Periodi table. A period is looked up by type, month and year; when
' it is absent, a new one is inserted under a code drawn from the counter table. GetPeriodoID
' replaces whatever filter a constructor set and reloads the table, and AddPeriodo relies on that
' reload before adding its new row.
Imports AppDb

Public Class Periodi
    Inherits AppDbTable

    ''' <summary>
    ''' Counter object created, used and disposed inside each AddPeriodo call that inserts a row.
    ''' </summary>
    Private prvPeriodoCounter As Contatore
    ''' <summary>
    ''' Connection kept so the counter table is opened on the same database as the periods.
    ''' </summary>
    Private prvGlbConn As AppDbConnection

    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String)

        MyBase.New(DataAdapterConn, Name)

        ' Imposta parametri specifici della classe
        MyBase.FromString = "Periodi"
        Me.KeyFieldsList = "Codice"
        Me.prvGlbConn = DataAdapterConn
    End Sub

    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, _
                    ByVal Codice As Integer, ByVal TipoPeriodo As Integer)
        Me.New(DataAdapterConn, Name)
        ' Seleziona solo la riga specificata
        Me.WhereString = "Codice=? AND TipoPeriodo=?"
        Me.Param(0) = Codice
        Me.Param(1) = TipoPeriodo
        Me.prvGlbConn = DataAdapterConn
    End Sub

    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property

    ''' <summary>
    ''' Overwrites WhereString and three parameters, then loads the matching rows. Returns the
    ''' Codice of the current row, or -1 when the query returns none.
    ''' </summary>
    Public Function GetPeriodoID(ByVal TipoPeriodo As Integer, ByVal Mese As Integer, ByVal Esercizio As Integer) As Integer

        Me.WhereString = "TipoPeriodo=? AND Mese=? AND Esercizio=?"
        Me.Param(0) = TipoPeriodo
        Me.Param(1) = Mese
        Me.Param(2) = Esercizio
        Me.GetTable()

        If NoMoreRows Then Return -1
        Return Me.Item("Codice")

    End Function

    Public Function GetDataTable() As DataTable

        Return Me.GetIntDataTable()

    End Function

    Public Function AddPeriodo(ByVal Mese As Integer, ByVal Esercizio As Integer) As Integer

        Dim PeriodoID As Integer = -1
        ' Only periods of type 0 are searched and created here.
        PeriodoID = Me.GetPeriodoID(0, Mese, Esercizio)

        ' Inserts and saves the row at once, so the new code is already stored when it is
        ' returned.
        If PeriodoID = -1 Then
            prvPeriodoCounter = New Contatore(Me.prvGlbConn, "Contatori")
            prvPeriodoCounter.GetCounter(5)
            PeriodoID = prvPeriodoCounter.GetCounterValue(1)
            Me.GetNewRow()
            Me.Item("Codice") = PeriodoID
            Me.Item("TipoPeriodo") = 0
            Me.Item("Mese") = Mese
            Me.Item("Esercizio") = Esercizio
            Me.Insert()
            Me.Update()
            prvPeriodoCounter.Dispose()
            prvPeriodoCounter = Nothing
        End If

        Return PeriodoID
    End Function

    ''' <summary>
    ''' Mese is an Italian month name, matched case-insensitively by its position in the list:
    ''' "marzo" gives index 2 and is stored as Mese 3. An unknown name returns -1 without reading
    ''' the table.
    ''' </summary>
    Public Function AddPeriodo(ByVal Mese As String, ByVal Esercizio As Integer) As Integer

        Dim arrMesi As New ArrayList
        Dim MeseNum As Integer
        Dim PeriodoID As Integer = -1

        arrMesi.Add("GENNAIO")
        arrMesi.Add("FEBBRAIO")
        arrMesi.Add("MARZO")
        arrMesi.Add("APRILE")
        arrMesi.Add("MAGGIO")
        arrMesi.Add("GIUGNO")
        arrMesi.Add("LUGLIO")
        arrMesi.Add("AGOSTO")
        arrMesi.Add("SETTEMBRE")
        arrMesi.Add("OTTOBRE")
        arrMesi.Add("NOVEMBRE")
        arrMesi.Add("DICEMBRE")

        MeseNum = arrMesi.IndexOf(Mese.ToUpper)
        If MeseNum = -1 Then Return -1

        PeriodoID = Me.GetPeriodoID(0, MeseNum + 1, Esercizio)

        If PeriodoID = -1 Then
            prvPeriodoCounter = New Contatore(Me.prvGlbConn, "Contatori")
            prvPeriodoCounter.GetCounter(5)
            PeriodoID = prvPeriodoCounter.GetCounterValue(1)
            Me.GetNewRow()
            Me.Item("Codice") = PeriodoID
            Me.Item("TipoPeriodo") = 0
            Me.Item("Mese") = MeseNum + 1
            Me.Item("Esercizio") = Esercizio
            Me.Insert()
            Me.Update()
            prvPeriodoCounter.Dispose()
            prvPeriodoCounter = Nothing
        End If

        Return PeriodoID
    End Function

End Class
