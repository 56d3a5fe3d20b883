' Evaluates spreadsheet-style formulas over financial statement data: a recursive-descent parser
' reads an expression string and returns its value, fetching operands from table cells, account
' rows, extra and external data, periods and exchange rates. Analizza resets state and calls
' livello1; each livelloN handles one precedence level and calls the next, and livello6 reads
' operands and hands named functions to CustomFunction. The expression is passed ByRef everywhere
' and shrinks as get_token consumes it, so all levels share one read position. Context such as the
' current balance code comes from DefaultParameters, which callers fill through the default
' Parameter property. Lookups are cached by GetAndCacheRows, CheckAndPush and Pop stop
' self-referencing formulas, and failures are reported through Errore rather than exceptions.
Imports AppDBBaseClass
Imports AppDb
Imports System.Windows.Forms


''' <summary>
''' Each instance keeps its error, its evaluation stack and its row and value caches across calls to
''' Analizza; ClearCache and PopTempCellValue are the shown ways to drop cached cell data.
''' </summary>
Public Class Analizzatore
#Region "Private Structures"
    ''' <summary>
    ''' One lexical unit produced by get_token: its kind and its text. A freshly created Token has
    ''' kind EMPTY, because that enum member has the value 0.
    ''' </summary>
    Protected Structure Token
        Dim token_type As TokenType
        Dim token_item As String
    End Structure
    ''' <summary>
    ''' Two corners of a rectangular cell range, with flags telling which parts carried a $ marker.
    ''' DetCellRegion fills all eight members, while the column and row sums use only Riga1 and Col1
    ''' of two instances.
    ''' </summary>
    Protected Structure RegioneCelle
        Dim Riga1 As Integer
        Dim Col1 As Integer
        Dim Riga2 As Integer
        Dim Col2 As Integer
        Dim Riga1Fixed As Boolean
        Dim Col1Fixed As Boolean
        Dim Riga2Fixed As Boolean
        Dim Col2Fixed As Boolean
    End Structure
    ''' <summary>
    ''' Identity of an account or sub-account row in one balance, pushed on the evaluation stack by
    ''' CONTO, SOTTOCONTO and DESCRCONTO; CONTO always uses sub-account '000'.
    ''' </summary>
    Protected Structure OggettoBilancio
        Dim CodiceBilancio As Integer
        Dim Conto As String
        Dim SottoConto As String
    End Structure
    ''' <summary>
    ''' Same fields as OggettoBilancio but a separate type, so a percentage lookup and an amount
    ''' lookup of the same account never count as the same stack entry: boxed structures are equal
    ''' only when both type and every field match.
    ''' </summary>
    Protected Structure OggettoBilancioPerc
        Dim CodiceBilancio As Integer
        Dim Conto As String
        Dim SottoConto As String
    End Structure
    ''' <summary>
    ''' Holds the balance code for EXTRA, DATIESTERNI and SOMMADATIESTERNI; only CodiceBilancio is
    ''' assigned by those functions.
    ''' </summary>
    Protected Structure OggettoDatoExtra
        Dim CodiceBilancio As Integer
        Dim CodDefinizione As Integer
        Dim CodInterno As Integer
    End Structure
    ''' <summary>
    ''' Identity of a cell (table code, row, column) pushed by CELLA and DetCellValue to detect a
    ''' formula that reaches its own cell through other cells.
    ''' </summary>
    Protected Structure OggettoCella
        Dim CodiceTabella As Integer
        Dim Riga As Integer
        Dim Colonna As Integer
    End Structure

    ''' <summary>
    ''' Ad hoc table whose SELECT wraps arbitrary query text held in FromString; it turns the
    ''' pivoted external-data queries built by CreaSQLTabellaTemp and
    ''' CreaSQLTabellaTempPerDefinizione into a DataTable.
    ''' </summary>
    Private Class TempData
        Inherits AppDbTable

        Private _groupByFieldsList As String
        Private _cmd As AppDb.AppDbCommand
        ''' <summary>
        ''' Target of every fill. DataAdapter.Fill adds rows to an existing DataTable, so successive
        ''' queries accumulate here, which SOMMADATIESTERNI uses to merge one query per linked
        ''' definition.
        ''' </summary>
        Private _currData As DataTable
        Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
            MyBase.New(DataAdapterConn, Name)
            _currData = New DataTable
            ' The command is created for the provider type of the base adapter's select connection
            ' and bound to the connection passed in.
            _cmd = New AppDb.AppDbCommand(Me.GetIntDataAdapter.SelectCommand.Connection.ProviderType)
            _cmd.Connection = DataAdapterConn
            ' Registered as the external SELECT command, so the text GetTable writes into _cmd is
            ' the query used when the base adapter fills.
            Me.SetExternalCommand(AppDbTable.AvaiableOperationType.DB_SELECT) = _cmd
        End Sub
        Public Property GroupByFieldsList() As String
            Get
                Return _groupByFieldsList
            End Get
            Set(ByVal Value As String)
                _groupByFieldsList = Value
            End Set
        End Property
        Public Function GetDataTable() As DataTable
            Return _currData
        End Function
        ''' <summary>
        ''' Builds 'SELECT * FROM (&lt;FromString&gt;) T' and appends ' WHERE &lt;WhereString&gt;'
        ''' only when a non-empty filter is set; e.g. FromString 'SELECT 1 AS X' and WhereString
        ''' 'X=1' give 'SELECT * FROM (SELECT 1 AS X) T WHERE X=1'. The fill then goes into
        ''' _currData.
        ''' </summary>
        Public Overloads Overrides Function GetTable(ByVal ClearTable As Boolean) As Integer
            _cmd.CommandText = "SELECT * FROM (" & Me.FromString & ") T"
            If Not (Me.WhereString Is Nothing OrElse Me.WhereString.Length <= 0) Then _cmd.CommandText = _cmd.CommandText & " WHERE " & Me.WhereString
            Me.GetIntDataAdapter.Fill(_currData)
        End Function
    End Class
#End Region

#Region "Enums"
    ' Enumero tutte le costanti che identificano il tipo di dato restituito
    ' dal Token letto
    Public Enum TokenType As Integer
        ''' <summary>
        ''' Name, quoted text or bracketed text that get_token could not classify; livello6 leaves
        ''' the result unset for it.
        ''' </summary>
        UNKNOWN = -1
        ''' <summary>
        ''' Value 0: end of input, and also the kind get_token leaves for any character it does not
        ''' recognise, such as a space, which it does not consume, so parsing stops there.
        ''' </summary>
        [EMPTY]
        NUMBER
        DELIMITER
        MATHFUNCTION
        VARIABLE
        CHARACTERS
        ''' <summary>
        ''' The ';' between function arguments; get_token reports it without removing it, so every
        ''' parser level stops in front of it until a function's argument loop strips it.
        ''' </summary>
        SEPARATOR
        SINGLECELL     'Cella singola (Es: A1, $A1, $A$1, A$1)
        CELLREGION     'Regione di celle (Es: A1:BC34)
    End Enum
    ''' <summary>
    ''' Outcome codes stored in prvErrore. Evaluation carries on after most of them, so callers read
    ''' Errore together with Risultato.
    ''' </summary>
    Public Enum ErrorType As Integer
        NO_ERROR
        DIVIDE_BY_ZERO
        FUNCTION_NOT_AVAIBLE
        OBJECT_NOT_FOUND
        CYCLICAL_FORMULA
        TYPE_MISMATCH
    End Enum
    ''' <summary>
    ''' Selects which amount column lookups read, first or second currency; the numeric value 1 or 2
    ''' is also the last part of every TempCellValue key.
    ''' </summary>
    Public Enum TipiImporto As Integer
        PRIMA_DIVISA = 1
        SECONDA_DIVISA = 2
    End Enum
#End Region

#Region "Private Declarations"
    ''' <summary>
    ''' Evaluation context keyed by 'Table.Field' names such as 'BilanciTeste.Codice',
    ''' 'TabelleCelle.Codice' or 'TesteTabelle.TipoBilRif'; a Hashtable returns Nothing for a
    ''' missing key, so unset context reads as Nothing.
    ''' </summary>
    Protected DefaultParameters As New Hashtable(20)
    Private prvTabelleCelle As AppDBBaseClass.TabelleCelle
    Private prvTabelleCelleContNum As AppDBBaseClass.TabelleCelleContNum
    Private prvTabelleCelleForm As AppDBBaseClass.TabelleCelleForm
    Protected prvBilanciTeste As AppDBBaseClass.BilanciTeste
    Protected prvBilanciRighe As AppDBBaseClass.BilanciRigheRettificate
    Protected prvBilanciForm As AppDBBaseClass.BilanciFormule
    Private prvBilanciTraduzioni As AppDBBaseClass.BilanciTraduzioni
    Private prvIntercompany As AppDBBaseClass.Intercompany
    Private prvDatiExtra As AppDBBaseClass.DatiExtra
    Private prvDatiExtraPerBilancio As AppDBBaseClass.DatiExtraPerBilancio
    Private prvAziende As AppDBBaseClass.Aziende
    Private prvPeriodi As AppDBBaseClass.Periodi
    Private prvPerGestValori As AppDBBaseClass.PeriodiGestitiValori
    Private prvCambiVariabiliTasso As AppDBBaseClass.CambiVariabiliPeriodo
    Private prvCambiVariabili As AppDBBaseClass.CambioVariabili
    Private prvCambi As AppDBBaseClass.Cambi
    Private prvTipoImporto As TipiImporto = TipiImporto.PRIMA_DIVISA
    Private prvCacheIntermediateResults As Boolean = False
    ''' <summary>
    ''' Stack of the cells, accounts and percentages currently being evaluated; CheckAndPush reports
    ''' a cycle when an equal entry is already on it, and each successful push is matched by Pop in
    ''' the same function.
    ''' </summary>
    Private prvObjectStack As New ArrayList(10)
    Private prvUsaBilRet As Boolean
    ''' <summary>
    ''' Environment supplying connections, the rounding rule, the current periods and the logged-in
    ''' user.
    ''' </summary>
    Private prvAppEnv As AppEnv
    ''' <summary>
    ''' Connection of the most recent multi-company call, reassigned from TempConnDB or newly opened
    ''' each time one runs.
    ''' </summary>
    Private prvEnvConnDB As EnvConn
    ''' <summary>
    ''' Connections to other companies' databases keyed by the three-digit holding code, e.g. '007',
    ''' opened once and reused by CONTO, SOTTOCONTO and CELLATRC.
    ''' </summary>
    Private TempConnDB As New Hashtable
    ''' <summary>
    ''' External-data tables keyed by definition code. DATIESTERNI and SOMMADATIESTERNI share it
    ''' under the same key, so whichever runs first for a code builds the table that the other then
    ''' reuses.
    ''' </summary>
    Private TempDTColl As New Hashtable
    ''' <summary>
    ''' Per-company BilanciTeste wrappers keyed by holding code, kept so the head rows they have
    ''' loaded serve later searches in that company.
    ''' </summary>
    Private TempDTBilanci As New Hashtable
    ''' <summary>
    ''' Per-company balance row wrappers keyed by holding code, created on first use by CONTO or
    ''' SOTTOCONTO.
    ''' </summary>
    Private TempDTBilanciRighe As New Hashtable
    ''' <summary>
    ''' Formula cell results keyed 'row_column_amounttype', e.g. row 3, column 2, first currency
    ''' gives '3_2_1'; filled by DetCellValue and trimmed by PopTempCellValue.
    ''' </summary>
    Protected TempCellValue As New Hashtable
    Protected prvAttributi As AppDBBaseClass.Attributi
    Protected prvDatiEsterniPerBilancio As AppDBBaseClass.DatiEsterniPerBilancio
    Protected prvBilanciDatiEsterni As AppDBBaseClass.BilanciDatiEsterni


    ''' <summary>
    ''' Starts as the current culture's currency decimal separator; get_token accepts this character
    ''' inside number tokens.
    ''' </summary>
    Private prvDecimalSeparator As Char = Application.CurrentCulture.NumberFormat.CurrencyDecimalSeparator
    Private prvRisultato As Object
    Protected prvErrore As ErrorType

#End Region

#Region "Public Properties"
    Public Property DecimalSeparator() As Char
        Get
            Return prvDecimalSeparator
        End Get
        Set(ByVal Value As Char)
            prvDecimalSeparator = Value
        End Set
    End Property
    ''' <summary>
    ''' Value returned by the last Analizza call; Nothing after a division by zero.
    ''' </summary>
    Public ReadOnly Property Risultato() As Object
        Get
            Return prvRisultato
        End Get
    End Property
    Public ReadOnly Property Errore() As ErrorType
        Get
            Return prvErrore
        End Get
    End Property
    ''' <summary>
    ''' Default property, so callers write analyser("BilanciTeste.Codice") = value. Reading a name
    ''' never set gives Nothing; writing adds the entry or replaces the existing one.
    ''' </summary>
    Default Public Property Parameter(ByVal ParameterName As String) As Object
        Get
            If DefaultParameters.Contains(ParameterName) = False Then
                Return Nothing
            Else
                Return DefaultParameters(ParameterName)
            End If
        End Get
        Set(ByVal Value As Object)
            If DefaultParameters.Contains(ParameterName) = True Then
                DefaultParameters(ParameterName) = Value
            Else
                DefaultParameters.Add(ParameterName, Value)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Chooses Valore1 and Importo (first currency) or Valore2 and ImportoSD (second currency) for
    ''' every amount lookup, and the amount type part of TempCellValue keys.
    ''' </summary>
    Public Property TipoImporto() As TipiImporto
        Get
            Return prvTipoImporto
        End Get
        Set(ByVal Value As TipiImporto)
            prvTipoImporto = Value
        End Set
    End Property
    Public Property UsaBilancioRettificato() As Boolean
        Get
            Return prvUsaBilRet
        End Get
        Set(ByVal Value As Boolean)
            prvUsaBilRet = Value
        End Set
    End Property
    Public Property CacheIntermediateResults() As Boolean
        Get
            Return prvCacheIntermediateResults
        End Get
        Set(ByVal Value As Boolean)
            prvCacheIntermediateResults = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Wrappers on the local connection are created only when its internal connection object
    ''' exists, otherwise they stay Nothing; wrappers on the global connection are always created.
    ''' The external-data and attribute wrappers are built inside Try blocks, so a failure there
    ''' leaves those fields Nothing instead of stopping construction.
    ''' </summary>
    Public Sub New(ByRef MyEnv As AppEnv)
        prvAppEnv = MyEnv
        If Not (MyEnv.EnvConnLocal.Conn.GetInternalObj Is Nothing) Then
            prvTabelleCelle = New TabelleCelle(MyEnv.EnvConnLocal.Conn, "Analizzatore_TabelleCelle")
            prvTabelleCelleForm = New TabelleCelleForm(MyEnv.EnvConnLocal.Conn, "Analizzatore_TabelleCelleForm")
            prvTabelleCelleContNum = New TabelleCelleContNum(MyEnv.EnvConnLocal.Conn, "Analizzatore_TabelleCelleContNum")
            prvBilanciTeste = New BilanciTeste(MyEnv.EnvConnLocal.Conn, "Analizzatore_BilanciTeste")
            ' The same constructor arguments and EXTERNAL parameter type are used again for the
            ' per-company row tables created in CONTO and SOTTOCONTO.
            prvBilanciRighe = New BilanciRigheRettificate(MyEnv.EnvConnLocal.Conn, "Analizzatore_BilanciRighe", True)
            prvBilanciTraduzioni = New BilanciTraduzioni(MyEnv.EnvConnLocal.Conn, "Analizzatore_BilanciRigheDescrizioni")
            prvBilanciRighe.ParameterType = AppDbTable.ParameterTypeAvaiable.EXTERNAL
            prvBilanciForm = New BilanciFormule(MyEnv.EnvConnLocal.Conn, "Analizzatore_BilanciFormule")
            prvIntercompany = New Intercompany(MyEnv.EnvConnLocal.Conn, "Analizzatore_Intercompany")
            prvDatiExtraPerBilancio = New DatiExtraPerBilancio(MyEnv.EnvConnLocal.Conn, "Analizzatore_DatiExtraPerBilancio")
            Try
                prvDatiEsterniPerBilancio = New DatiEsterniPerBilancio(MyEnv.EnvConnLocal.Conn, "Analizzatore_DatiEsterniPerBilancio")
                prvBilanciDatiEsterni = New BilanciDatiEsterni(MyEnv.EnvConnLocal.Conn, "Anaizzatore_BilanciDatiEsterni")
            Catch ex As Exception
            End Try
        End If
        prvPeriodi = New Periodi(MyEnv.EnvConnGlobal.Conn, "Analizzatore_Periodi")
        prvAziende = New Aziende(MyEnv.EnvConnGlobal.Conn, "Analizzatore_Aziende")
        ' Companies are the only table filled here; every other wrapper loads rows on demand
        ' through GetAndCacheRows or runs its own query.
        prvAziende.GetTable()
        prvCambiVariabiliTasso = New CambiVariabiliPeriodo(MyEnv.EnvConnGlobal.Conn, "Analizzatore_CambiVariabiliPeriodo")
        prvCambiVariabili = New CambioVariabili(MyEnv.EnvConnGlobal.Conn, "Analizzatore_CambiVariabili")
        prvCambi = New Cambi(MyEnv.EnvConnGlobal.Conn, "Analizzatore_Cambi")
        prvPerGestValori = New PeriodiGestitiValori(MyEnv.EnvConnGlobal.Conn, "Analizzatore_PeriodiGestitiValori")
        Try
            prvAttributi = New Attributi(MyEnv.EnvConnGlobal.Conn, "Analizzatore_Attributi")
        Catch ex As Exception
        End Try

        ' Default balance filter: Ambito 0, no holding, not for consolidation, which
        ' DeterminaFiltroBilancio turns into '(Ambito = 0 OR Ambito IS NULL) AND (PerConsolidare =
        ' 'F' OR PerConsolidare IS NULL)'.
        Me("BilanciTeste.Ambito") = 0
        Me("BilanciTeste.CodHolding") = DBNull.Value
        Me("BilanciTeste.PerConsolidare") = "F"
    End Sub
    ''' <summary>
    ''' expression is ByRef and consumed by get_token, so afterwards the caller's variable holds
    ''' whatever was not read, empty for a formula parsed to the end. The function both returns the
    ''' value and stores it in Risultato.
    ''' </summary>
    Public Function Analizza(ByRef expression As String) As Object
        Dim Result As Object
        Dim myToken As Token

        ' Resetting the error and the stack here makes Errore and the cycle check describe only
        ' this evaluation.
        prvErrore = ErrorType.NO_ERROR
        prvObjectStack.Clear()
        prvRisultato = 0    ' Inizializzo il risultato a zero
        ' The parser works with one token of lookahead: each level receives the current token and
        ' leaves the first token it did not use in it for its caller.
        myToken = get_token(expression)
        Result = livello1(myToken, expression)      ' Analizza l'espressione
        ' Only a division by zero discards the value; other errors keep whatever value was
        ' computed.
        If prvErrore = ErrorType.DIVIDE_BY_ZERO Then Result = Nothing
        prvRisultato = Result
        Return Result
    End Function

#Region "Protected Functions"
    ' Addizione e sottrazione
    Protected Function livello1(ByRef curr_token As Token, ByRef expression As String) As Object
        Dim Temp As Object

        Temp = livello2(curr_token, expression)
        While curr_token.token_type = TokenType.DELIMITER And (curr_token.token_item = "+" Or curr_token.token_item = "-")
            If curr_token.token_item = "+" Then
                curr_token = get_token(expression)
                ' The operands are Objects, so '+' is late-bound: two Decimals add, while two
                ' strings concatenate.
                Temp = Temp + livello2(curr_token, expression)
            End If
            If curr_token.token_item = "-" Then
                curr_token = get_token(expression)
                Temp = Temp - livello2(curr_token, expression)
            End If
        End While
        Return Temp
    End Function
    ' Moltiplicazione e divisione
    Private Function livello2(ByRef curr_token As Token, ByRef expression As String) As Object
        Dim Temp As Object

        ' Binds tighter than addition because livello1 calls this level for each of its operands:
        ' 2+3*4 gives 2+12 = 14.
        Temp = livello3(curr_token, expression)
        While curr_token.token_type = TokenType.DELIMITER And (curr_token.token_item = "*" Or curr_token.token_item = "/")
            If curr_token.token_item = "*" Then
                curr_token = get_token(expression)
                Temp = Temp * livello3(curr_token, expression)
            End If
            If curr_token.token_item = "/" Then
                curr_token = get_token(expression)
                ' Decimal division by zero throws DivideByZeroException; it is caught here, Temp
                ' keeps its left value and the error code makes Analizza return Nothing.
                Try
                    Temp = Temp / livello3(curr_token, expression)
                Catch ex As DivideByZeroException
                    prvErrore = ErrorType.DIVIDE_BY_ZERO
                End Try
            End If
        End While
        Return Temp
    End Function
    ' Elevamento a potenza
    Private Function livello3(ByRef curr_token As Token, ByRef expression As String) As Object
        Dim Temp As Object

        ' Powers are applied left to right by this loop, so 2^3^2 is (2^3)^2 = 64; VB's ^ always
        ' returns a Double.
        Temp = livello4(curr_token, expression)
        While curr_token.token_type = TokenType.DELIMITER And curr_token.token_item = "^"
            If curr_token.token_item = "^" Then
                curr_token = get_token(expression)
                Temp = Temp ^ livello4(curr_token, expression)
            End If
        End While
        Return Temp
    End Function
    ' Meno unario
    Private Function livello4(ByRef curr_token As Token, ByRef expression As String) As Object
        Dim Temp As Object

        ' Unary minus sits below '^' in the call chain, so it binds tighter: '-2^2' negates 2
        ' first and then squares, giving 4.
        If curr_token.token_type = TokenType.DELIMITER And curr_token.token_item = "-" Then
            While curr_token.token_type = TokenType.DELIMITER And curr_token.token_item = "-"
                If curr_token.token_item = "-" Then
                    curr_token = get_token(expression)
                    Temp = -livello4(curr_token, expression)
                End If
            End While
        Else
            ' livello5 writes the operand through its ByRef argument; its Boolean return is not
            ' used here.
            livello5(curr_token, expression, Temp)
        End If
        Return Temp
    End Function
    Private Function livello5(ByRef curr_token As Token, ByRef expression As String, ByRef Result As Object) As Boolean
        ' A '(' starts a full sub-expression at the lowest precedence and the ')' after it is
        ' skipped, so (2+3)*4 gives 20.
        If curr_token.token_type = TokenType.DELIMITER And (curr_token.token_item = "(" Or curr_token.token_item = ")") Then
            'Racchiude le espressioni tra parentesi consente di ottenere una forma 
            'Ricorsiva della funzione 'Analizza' e quindi l'analisi di subespressioni.
            If curr_token.token_item = "(" Then
                curr_token = get_token(expression)
                Result = livello1(curr_token, expression)
            End If
            ' Reached after the inner expression or when the current token itself is ')'; either
            ' way the ')' is dropped and the next token is read.
            If curr_token.token_item = ")" Then curr_token = get_token(expression)
        Else
            Return livello6(curr_token, expression, Result)
        End If
    End Function
    ''' <summary>
    ''' Turns the current token into a value and then always reads the next token, so the caller
    ''' sees the token after the operand. Tokens it does not handle (EMPTY, UNKNOWN, SEPARATOR)
    ''' leave Result untouched and return False.
    ''' </summary>
    Private Function livello6(ByRef curr_token As Token, ByRef expression As String, ByRef Result As Object) As Boolean
        Dim Temp As Decimal, Temp2 As Decimal, ColNum As Integer, RowNum As Integer, ColFixed As Boolean, RowFixed As Boolean
        Dim Found As Boolean

        If curr_token.token_type = TokenType.NUMBER Then
            ' Converting the digit text to Decimal uses the current culture, the same culture that
            ' supplies the default decimal separator.
            Result = CType(curr_token.token_item, Decimal)

            ' =======> Un carattere alfanumerico
        ElseIf curr_token.token_type = TokenType.CHARACTERS Then
            Result = curr_token.token_item

            ' =======> Un riferimento ad una cella singola
        ElseIf curr_token.token_type = TokenType.SINGLECELL Then
            ' A cell reference resolves to the cell's value; the $ flags are read but not needed
            ' for that.
            DetCellRif(curr_token.token_item, RowNum, ColNum, RowFixed, ColFixed)
            Result = DetCellValue(RowNum, ColNum)

        ElseIf curr_token.token_type = TokenType.CELLREGION Then
            ' A range such as A1:B3 yields a RegioneCelle structure rather than a number.
            Result = DetCellRegion(curr_token.token_item)

            '=======>  Funzione
        ElseIf curr_token.token_type = TokenType.MATHFUNCTION Then
            Select Case curr_token.token_item
                Case "SOMMA"
                    expression = expression.Remove(0, 1)
                    Temp = Analizza(expression)
                    expression = expression.Remove(0, 1)
                    Temp2 = Analizza(expression)
                    Result = Temp + Temp2
                Case Else
                    ' Any other name goes to the overridable CustomFunction, which consumes its
                    ' own parentheses and arguments from expression.
                    Result = CustomFunction(curr_token, expression)
            End Select
            Found = True

            '=======> Variabile
        ElseIf curr_token.token_type = TokenType.VARIABLE Then
            ' Dato un identificatore di Divisa dovrebbe ricercarne il
            ' suo valore e return (ad es $EURO $HKD $Budget) [NON IMPLEMENTATO]
            Result = CDec(curr_token.token_item) / 2
            Found = True
        Else
            Found = False
        End If
        ' For a function this reads the token after its call; for a SEPARATOR it yields SEPARATOR
        ' again, since get_token does not consume ';'.
        curr_token = get_token(expression)
        Return Found
    End Function
    Protected Function get_token(ByRef Token As String) As Token
        Dim newtoken As New Token
        Dim chars As Char
        Dim temp As Short

        If Len(Token) = 0 Then
            newtoken.token_type = TokenType.EMPTY
        Else
            chars = Token.Chars(0)
            If Char.IsNumber(chars) Then
                newtoken.token_type = TokenType.NUMBER
                newtoken.token_item = newtoken.token_item & chars
                ' temp is a 1-based Mid position that ends on the first character after the
                ' number: '12.5+3' with '.' as separator collects '12.5', stops at temp = 5 and
                ' keeps Right(..., 6-5+1) = '+3'.
                temp = 2
                chars = Mid(Token, temp, 1)
                ' Mid past the end returns an empty string, which is replaced by Chr(0) so Asc can
                ' be called and the loop ends.
                If chars = "" Then chars = Chr(0)
                ' Later characters must be ASCII digits or the decimal separator, while the first
                ' only had to pass Char.IsNumber.
                While (Asc(chars) >= 48 And Asc(chars) <= 57) Or (chars.Equals(prvDecimalSeparator) And Len(Token) - temp + 1 > 0)
                    newtoken.token_item = newtoken.token_item & chars
                    temp = temp + 1
                    chars = Mid(Token, temp, 1)
                    If chars = "" Then chars = Chr(0)
                End While
                Token = Right(Token, Len(Token) - temp + 1)
                ' ==========================================================
                '               Riconoscimento delle FUNZIONI
                '           e dei riferimenti a celle (A1, $A$1, A1:B3)
                ' ==========================================================
            ElseIf Char.IsLetter(chars) Or chars.Equals("_"c) Or chars.Equals("$"c) Or chars.Equals("#"c) Then
                ' Names start as MATHFUNCTION and may be reclassified below; ':' is accepted
                ' inside a name so a range like A1:B3 is read as one token.
                newtoken.token_type = TokenType.MATHFUNCTION
                ' temp is 0 here, its default; the loop takes the first character unconditionally
                ' and then continues over letters, digits, ':', '_', '$' and '#'.
                Do
                    chars = Token.Chars(temp)
                    newtoken.token_item = newtoken.token_item & chars
                    temp = temp + 1
                Loop While temp < Token.Length AndAlso (Char.IsLetter(Token.Chars(temp)) Or Char.IsNumber(Token.Chars(temp)) Or Token.Chars(temp).Equals(":"c) Or Token.Chars(temp).Equals("_"c) Or Token.Chars(temp).Equals("$"c) Or Token.Chars(temp).Equals("#"c))
                ' Alla funzione manca la parentesi aperta, quindi, potrebbe 
                ' essere una variabile
                If Not (temp < Token.Length AndAlso Token.Chars(temp) = "(") Then
                    ' Without a following '(' the name must be a cell like $A$1 or a range like
                    ' A1:B3, else it is UNKNOWN; with '(' it stays a function and the '(' is left
                    ' for CustomFunction to remove.
                    If IsSingleCell(newtoken.token_item) Then
                        newtoken.token_type = TokenType.SINGLECELL
                    ElseIf IsCellRegion(newtoken.token_item) Then
                        newtoken.token_type = TokenType.CELLREGION
                    Else
                        newtoken.token_type = TokenType.UNKNOWN
                    End If
                End If
                Token = Token.Remove(0, temp)

                ' ===========================================================
                '            Carattere Alfanumerico tra Apici
                ' ===========================================================
            ElseIf chars.Equals("'"c) And Token.Length > 1 Then ' Nel caso in cui non si 
                ' Quoted text drops both quotes: 'abc';x yields CHARACTERS abc and leaves ';x'.
                ' When the last character reached is not a quote, the type is UNKNOWN and Token is
                ' not shortened.
                temp = temp + 1     ' avesse seguito da un'altra cifra si evita il ciclo
                chars = Token.Chars(temp)
                While temp < Token.Length - 1 And chars.Equals("'"c) = False  'Cerco il token di chiusura
                    newtoken.token_item = newtoken.token_item & chars
                    temp = temp + 1
                    chars = Token.Chars(temp)
                End While
                If Token.Chars(temp) <> "'" Then
                    newtoken.token_type = TokenType.UNKNOWN
                Else
                    newtoken.token_type = TokenType.CHARACTERS
                    Token = Token.Remove(0, temp + 1)
                End If

                ' ===========================================================
                '            Codice di Divisa o Variabile
                ' ===========================================================
            ElseIf chars.Equals("["c) And Token.Length > 1 Then ' Nel caso in cui non si 
                ' Bracketed variables accept only digits and dots, e.g. [12.5] yields VARIABLE
                ' '12.5'; any other character before ']' makes the token UNKNOWN and leaves Token
                ' unchanged.
                temp = temp + 1                                ' avesse seguita da un'altra cifra si evita il ciclo
                chars = Token.Chars(temp)
                While temp < Token.Length - 1 AndAlso (Char.IsDigit(chars) Or chars.Equals("."c)) AndAlso chars.Equals("]"c) = False  'Cerco il token di chiusura
                    newtoken.token_item = newtoken.token_item & chars
                    temp = temp + 1
                    chars = Token.Chars(temp)
                End While
                If Token.Chars(temp) <> "]" Then
                    newtoken.token_type = TokenType.UNKNOWN
                Else
                    newtoken.token_type = TokenType.VARIABLE
                    Token = Token.Remove(0, temp + 1)
                End If

                ' ===========================================================
                '            Operatore Separatore  ( ; )
                ' ===========================================================
            ElseIf chars.Equals(";"c) Then
                ' The ';' is reported but not removed; the argument loops in CustomFunction strip
                ' it themselves.
                newtoken.token_type = TokenType.SEPARATOR

                ' ===========================================================
                '            Operatore Matematico
                ' ===========================================================
            ElseIf InStr(1, "+-*/^()", chars) Then
                ' InStr returns the 1-based position of the character, and any non-zero position
                ' counts as True in the condition above.
                newtoken.token_type = TokenType.DELIMITER
                newtoken.token_item = chars
                ' Operators are single characters, so exactly one is removed.
                Token = Right(Token, Len(Token) - 1)
            End If
        End If
        Return newtoken
    End Function
    ''' <summary>
    ''' Returns the text of one function argument and removes it from Token, stopping at a ';'
    ''' outside parentheses and quotes or at the ')' closing the enclosing call, which stays in
    ''' Token. '1+(2;3);4)' returns '1+(2;3)' leaving ';4)'; then '4)' returns '4' leaving ')'. When
    ''' Token starts with that ')', nothing is read and the result is Nothing, which equals "" and
    ''' ends the callers' loops.
    ''' </summary>
    Public Function get_param(ByRef Token As String) As String
        Dim Temp As String, LevelParent As Integer, I As Integer, IsString As Boolean
        While I < Token.Length And LevelParent >= 0 AndAlso ((IsString) Or ((LevelParent > 0) Or Token.Chars(I) <> ";"))
            ' Assigns the comparison result, toggling IsString at each quote so ';' and
            ' parentheses inside quoted text are ignored.
            If Token.Chars(I) = "'" Then IsString = IsString = False
            If IsString = False Then
                If Token.Chars(I) = "(" Then
                    LevelParent = LevelParent + 1
                ElseIf Token.Chars(I) = ")" Then
                    LevelParent = LevelParent - 1
                End If
            End If
            ' When LevelParent drops below 0 the ')' is neither added nor passed over, and the
            ' loop condition then ends the scan.
            If LevelParent >= 0 Then
                Temp = Temp + Token.Chars(I)
                I = I + 1
            End If
        End While
        Token = Token.Remove(0, I)
        Return Temp
    End Function
    ''' <summary>
    ''' Drops the first and last character, e.g. 'abc' with its quotes becomes abc; text shorter
    ''' than two characters makes Substring throw.
    ''' </summary>
    Protected Function ConvertString(ByRef CurrString As String) As String
        Return CurrString.Substring(1, CurrString.Length - 2)
    End Function
    ''' <summary>
    ''' Evaluates a named function: on entry Expression starts with the '(' after the name, and the
    ''' name is matched upper-cased. Arguments are read either with get_param, each evaluated by
    ''' livello1 on its own copy with the ')' removed afterwards, or with livello1 straight on
    ''' Expression, where the lookahead after the last argument is the ')' that get_token has
    ''' already removed. Unknown names set FUNCTION_NOT_AVAIBLE; Result stays Nothing unless a case
    ''' assigns it.
    ''' </summary>
    Protected Overridable Function CustomFunction(ByRef curr_token As Token, ByRef Expression As String) As Object
        Dim Result As Object

        Select Case UCase(curr_token.token_item)
            Case "ARROTONDA"
                ' Arrotonda(Importo;Decimali)
                Dim myParams() As String
                ' Any argument count other than 2 ends in OBJECT_NOT_FOUND below.
                ReDim myParams(2)
                Expression = Expression.Remove(0, 1)
                Dim I As Integer = 0
                Dim curr_param As String = Me.get_param(Expression)
                Do Until curr_param = ""
                    ' Each argument is evaluated on its own string, so expressions or calls nested
                    ' inside it do not move the read position in Expression.
                    myParams(I) = Me.livello1(Me.get_token(curr_param), curr_param)
                    I = I + 1
                    ' The ';' between arguments is removed before the next argument is read.
                    If Expression.Length > 0 AndAlso Expression.Chars(0) = ";" Then
                        Expression = Expression.Remove(0, 1)
                        curr_param = Me.get_param(Expression)
                    Else
                        curr_param = Me.get_param(Expression)
                    End If
                Loop
                ' Removes the ')' that get_param stopped at.
                Expression = Expression.Remove(0, 1)
                If I = 2 Then
                    ' Both values must be numeric and not NaN once converted to Single; Arrotonda
                    ' then applies the environment's rounding rule, e.g. Arrotonda(3.14159;2)
                    ' passes 3.14159 and 2 decimals.
                    If IsNumeric(myParams(0)) And Not Single.IsNaN(myParams(0)) And IsNumeric(myParams(1)) And Not Single.IsNaN(myParams(1)) Then
                        Dim Importo As Decimal, Decimali As Integer
                        Importo = myParams(0)
                        Decimali = myParams(1)
                        Result = Me.prvAppEnv.Arrotonda(Me.prvAppEnv.EnvCriterioArrotondamento, Importo, Decimali)
                    Else
                        Result = 0
                        prvErrore = ErrorType.TYPE_MISMATCH
                    End If
                Else
                    Result = 0
                    prvErrore = ErrorType.OBJECT_NOT_FOUND
                End If
                ' ===========================================================================================
            Case "CELLA"
                Dim CurrParameters() As Object
                Dim CurrKeyParameters() As Object
                Dim CurrFormula As String
                ReDim CurrParameters(2), CurrKeyParameters(3)


                'Riferimento Cella:
                '   Cella(Riga;Colonna) 
                Expression = Expression.Remove(0, 1)
                ' Row and column are parsed straight from Expression; the lookahead read after the
                ' column is the closing ')', which get_token has already removed, so no separate
                ' Remove follows.
                Dim RowPos As Integer = Me.livello1(Me.get_token(Expression), Expression)
                ' The ";" between the two arguments stays in Expression, as get_token leaves it.
                If Expression.Length > 0 AndAlso Expression.Chars(0) = ";" Then Expression = Expression.Remove(0, 1)
                Dim ColPos As Integer = Me.livello1(Me.get_token(Expression), Expression)

                Dim CurrentObject As New OggettoCella

                CurrentObject.CodiceTabella = Me.DefaultParameters("TabelleCelle.Codice")
                CurrentObject.Riga = RowPos
                CurrentObject.Colonna = ColPos
                ' A cell already on the evaluation stack means its formula reaches itself, e.g.
                ' the formula of row 2, column 3 using Cella(2;3); the cell is then not evaluated
                ' and CYCLICAL_FORMULA is set.
                If Me.CheckAndPush(CurrentObject) Then
                    prvErrore = ErrorType.CYCLICAL_FORMULA
                Else
                    CurrKeyParameters(0) = Me.DefaultParameters("TabelleCelle.Codice")
                    CurrKeyParameters(1) = RowPos
                    CurrKeyParameters(2) = ColPos
                    ' The fourth key value of the formula table is fixed at 1, as in DetCellValue.
                    CurrKeyParameters(3) = 1
                    ' A cell with a formula is evaluated recursively; otherwise its stored numeric
                    ' content is read, and when neither exists OBJECT_NOT_FOUND is set.
                    If Me.GetAndCacheRows(Me.prvTabelleCelleForm, CurrKeyParameters, Split(Me.prvTabelleCelleForm.KeyFieldsList, ",")) = False Then
                        CurrParameters(0) = Me.DefaultParameters("TabelleCelle.Codice")
                        CurrParameters(1) = RowPos
                        CurrParameters(2) = ColPos
                        If Me.GetAndCacheRows(Me.prvTabelleCelleContNum, CurrParameters, Split(Me.prvTabelleCelleContNum.KeyFieldsList, ",")) = True Then
                            Select Case Me.prvTipoImporto
                                Case TipiImporto.PRIMA_DIVISA
                                    Result = Me.prvTabelleCelleContNum("Valore1")
                                Case TipiImporto.SECONDA_DIVISA
                                    Result = Me.prvTabelleCelleContNum("Valore2")
                            End Select
                        Else
                            prvErrore = ErrorType.OBJECT_NOT_FOUND
                        End If
                    Else
                        CurrFormula = Me.prvTabelleCelleForm("Formula")
                        Result = Me.livello1(Me.get_token(CurrFormula), CurrFormula)
                    End If
                    ' Pop is only reached after a successful push, keeping the stack balanced.
                    Me.Pop()
                End If
                ' ===========================================================================================


            Case "CONTO"
                ' Holds up to five evaluated arguments; the Select on Index below decides how the
                ' balance is found.
                Dim myParamsStr() As String = New String(4) {}
                Dim CurrTokenParams As Object() = New Object(2) {}, CurrParamsValue As Object() = New Object(3) {}
                Dim CurrentObject As New OggettoBilancio
                Dim CurrentDataRow As DataRow, CurrentXSLTTable As AppDbTable, CurrDTRighe As BilanciRigheRettificate
                Dim CodTestaBilancio As Integer, UseBilancioRettificato As Boolean
                Dim CodHolding As String, CodAzienda As Integer
                Dim CodBilancioTmpStr As String, CodBilancioStr As String, ContoStr As String, TypeStr As String
                'Calcola il valore del conto indicato all'interno di un bilancio
                ' Valore = Conto(Conto)
                ' Valore = Conto(Periodo;Conto)
                ' Valore = Conto(Tipo;Periodo;Conto)
                ' Valore = Conto(Azienda;Ambito;Tipo;Periodo;Conto)
                UseBilancioRettificato = True

                Expression = Expression.Remove(0, 1)
                Dim Index As Integer = 0
                Dim curr_param As String = Me.get_param(Expression)
                Do Until curr_param = ""
                    myParamsStr(Index) = Me.livello1(Me.get_token(curr_param), curr_param)
                    Index = Index + 1
                    If Expression.Length > 0 AndAlso Expression.Chars(0) = ";" Then
                        Expression = Expression.Remove(0, 1)
                        curr_param = Me.get_param(Expression)
                    Else
                        curr_param = Me.get_param(Expression)
                    End If
                Loop
                Expression = Expression.Remove(0, 1)
                ' The argument count picks the balance: one uses BilanciTeste.Codice directly; two
                ' and three search BilanciTeste in the current database with the context filter
                ' plus Periodo, CodStruttura, Tipo and Predefinito='T', the type coming from the
                ' context with two and from the first argument with three; five search another
                ' company's database. A failed search sets OBJECT_NOT_FOUND and returns at once,
                ' before anything is pushed.
                Select Case Index
                    Case 1
                        ContoStr = myParamsStr(0)
                        CurrentObject.CodiceBilancio = Me.DefaultParameters("BilanciTeste.Codice")
                    Case 2
                        ' A missing period argument becomes -1 in the filter; otherwise NumeroSql
                        ' writes it with a '.' decimal point, so the filter text does not depend
                        ' on the culture.
                        If myParamsStr(0) Is Nothing Then CodBilancioTmpStr = CType(-1, String) Else CodBilancioTmpStr = NumeroSql(myParamsStr(0))
                        ContoStr = myParamsStr(1)
                        ' The filter is applied to the head rows already loaded first and sent to
                        ' the database only if none match; the first matching row gives the
                        ' balance code.
                        If Me.GetAndCacheRows(Me.prvBilanciTeste, DeterminaFiltroBilancio(Me.DefaultParameters("BilanciTeste.Ambito"), Me.DefaultParameters("BilanciTeste.PerConsolidare"), Me.DefaultParameters("BilanciTeste.CodHolding")) & " AND Periodo=" & CodBilancioTmpStr.ToString & " And CodStruttura=" & Me.DefaultParameters("BilanciTeste.CodStruttura").ToString & " And Tipo='" & Me.DefaultParameters("BilanciTeste.Tipo") & "' And Predefinito='T'", CurrentDataRow) Then
                            CurrentObject.CodiceBilancio = CurrentDataRow("Codice")
                        Else
                            prvErrore = ErrorType.OBJECT_NOT_FOUND
                            Return Result
                        End If
                    Case 3
                        CodBilancioStr = myParamsStr(0)
                        If myParamsStr(1) Is Nothing Then CodBilancioTmpStr = CType(-1, String) Else CodBilancioTmpStr = NumeroSql(myParamsStr(1))
                        ContoStr = myParamsStr(2)
                        If Me.GetAndCacheRows(Me.prvBilanciTeste, DeterminaFiltroBilancio(Me.DefaultParameters("BilanciTeste.Ambito"), Me.DefaultParameters("BilanciTeste.PerConsolidare"), Me.DefaultParameters("BilanciTeste.CodHolding")) & " AND Periodo=" & CodBilancioTmpStr.ToString & " And CodStruttura=" & Me.DefaultParameters("BilanciTeste.CodStruttura").ToString & " And Tipo='" & EscapeSql(CodBilancioStr) & "' And Predefinito='T'", CurrentDataRow) Then
                            CurrentObject.CodiceBilancio = CurrentDataRow("Codice")
                        Else
                            prvErrore = ErrorType.OBJECT_NOT_FOUND
                            Return Result
                        End If
                    Case 5
                        ' The company's numeric code is looked up; a result above -1 is padded to
                        ' three digits, e.g. 7 becomes '007', which names the database 'Merger007'
                        ' and keys the per-company caches.
                        CodAzienda = Me.prvAziende.GetCodiceByCodAzienda(myParamsStr(0))
                        If CodAzienda > -1 Then
                            CodHolding = CodAzienda.ToString.PadLeft(3, "0"c)
                        Else
                            prvErrore = ErrorType.OBJECT_NOT_FOUND
                            Return Result
                        End If
                        ' The Ambito argument replaces the context's Ambito in
                        ' DeterminaFiltroBilancio; Int32.Parse throws if the argument is not an
                        ' integer string.
                        CodTestaBilancio = Int32.Parse(myParamsStr(1))
                        CodBilancioStr = myParamsStr(2)
                        If myParamsStr(3) Is Nothing Then CodBilancioTmpStr = CType(-1, String) Else CodBilancioTmpStr = NumeroSql(myParamsStr(3))
                        ContoStr = myParamsStr(4)
                        ' Each company connection is opened once and kept in TempConnDB; later
                        ' calls for the same code reuse it.
                        If Me.TempConnDB.Contains(CodHolding) Then
                            Me.prvEnvConnDB = Me.TempConnDB(CodHolding)
                        Else
                            Me.prvEnvConnDB = New EnvConn(Me.prvAppEnv.CodiceApplicazione)
                            Me.prvEnvConnDB.EnvConnOpen("Merger" & CodHolding)
                            Me.TempConnDB.Add(CodHolding, Me.prvEnvConnDB)
                        End If
                        ' The company's BilanciTeste wrapper is cached as well, so rows it has
                        ' loaded serve later searches in that company.
                        If Me.TempDTBilanci.Contains(CodHolding) Then
                            CurrentXSLTTable = Me.TempDTBilanci(CodHolding)
                        Else
                            Dim prvTable As BilanciTeste = New BilanciTeste(Me.prvEnvConnDB.Conn, "Analizzatore_BilanciTeste_Azienda")
                            CurrentXSLTTable = prvTable
                            Me.TempDTBilanci.Add(CodHolding, CurrentXSLTTable)
                        End If
                        If Me.GetAndCacheRows(CurrentXSLTTable, DeterminaFiltroBilancio(CodTestaBilancio, Me.DefaultParameters("BilanciTeste.PerConsolidare"), Me.DefaultParameters("BilanciTeste.CodHolding")) & " AND Periodo=" & CodBilancioTmpStr.ToString & " And CodStruttura=" & Me.DefaultParameters("BilanciTeste.CodStruttura").ToString & " And Tipo='" & EscapeSql(CodBilancioStr) & "' And Predefinito='T'", CurrentDataRow) Then
                            CurrentObject.CodiceBilancio = CurrentDataRow("Codice")
                        Else
                            prvErrore = ErrorType.OBJECT_NOT_FOUND
                            Return Result
                        End If
                End Select

                ' TipoBilRif 1 reads the plain amount columns and 2 the 'Rett' ones; e.g. 2 with
                ' the second currency reads 'ImportoSDRett'.
                Select Case CInt(Me.DefaultParameters("TesteTabelle.TipoBilRif"))
                    Case 1
                        TypeStr = ""
                    Case 2
                        TypeStr = "Rett"
                End Select

                ' ==================================
                ' Creo l'oggetto corrispondente
                CurrentObject.Conto = ContoStr
                ' Account-level amounts are stored on the sub-account '000' row.
                CurrentObject.SottoConto = "000"
                If Me.CheckAndPush(CurrentObject) Then
                    prvErrore = ErrorType.CYCLICAL_FORMULA
                Else
                    CurrTokenParams(0) = CurrentObject.CodiceBilancio
                    CurrTokenParams(1) = ContoStr
                    CurrTokenParams(2) = "000"
                    CurrDTRighe = Me.prvBilanciRighe
                    ' With five arguments rows are read from the company's database through a
                    ' per-holding BilanciRigheRettificate set up like prvBilanciRighe.
                    If Index = 5 Then
                        If Me.TempDTBilanciRighe.Contains(CodHolding) Then
                            CurrDTRighe = Me.TempDTBilanciRighe(CodHolding)
                        Else
                            Dim NewDTRighe = New BilanciRigheRettificate(Me.prvEnvConnDB.Conn, "Analizzatore_BilanciRighe_Azienda", True)
                            NewDTRighe.ParameterType = AppDbTable.ParameterTypeAvaiable.EXTERNAL
                            CurrDTRighe = NewDTRighe
                            Me.TempDTBilanciRighe.Add(CodHolding, CurrDTRighe)
                        End If
                    End If
                    ' LoadAll True makes a miss load every row of the balance, since only
                    ' BR.BilancioID goes into the query, so later accounts of the same balance are
                    ' found by seek without another query.
                    If Me.GetAndCacheRows(CurrDTRighe, CurrTokenParams, Split("BR.BilancioID,BR.Conto,BR.Sottoconto", ","), True) = True Then
                        Select Case Me.prvTipoImporto
                            Case TipiImporto.PRIMA_DIVISA
                                ' A null amount counts as 0.
                                Result = IIf(CurrDTRighe("Importo" + TypeStr) Is DBNull.Value, 0, CurrDTRighe("Importo" + TypeStr))
                            Case TipiImporto.SECONDA_DIVISA
                                Result = IIf(CurrDTRighe("ImportoSD" + TypeStr) Is DBNull.Value, 0, CurrDTRighe("ImportoSD" + TypeStr))
                        End Select
                    Else
                        prvErrore = ErrorType.OBJECT_NOT_FOUND
                    End If
                    Me.Pop()
                End If
                ' ===========================================================================================
            Case "SOTTOCONTO"
                ' Resolved like CONTO with one more trailing argument: 2, 3, 4 or 6 arguments, the
                ' last two being account and sub-account.
                Dim myParamsStr() As String = New String(5) {}
                Dim CurrTokenParams As Object() = New Object(2) {}, CurrParamsValue As Object() = New Object(3) {}
                Dim CurrentObject As New OggettoBilancio
                Dim CurrentDataRow As DataRow, CurrentXSLTTable As AppDbTable, CurrDTRighe As BilanciRigheRettificate
                Dim CodTestaBilancio As Integer, UseBilancioRettificato As Boolean
                Dim CodHolding As String, CodAzienda As Integer
                Dim CodBilancioTmpStr As String, CodBilancioStr As String, ContoStr As String, SottoContoStr As String, TypeStr As String
                'Calcola il valore del sottoconto indicato all'interno di un bilancio
                ' Valore = Sottoconto(Conto;Sottoconto)
                ' Valore = Sottoconto(Periodo;Conto;Sottoconto)
                ' Valore = Sottoconto(Tipo;Periodo;Conto;Sottoconto)
                ' Valore = Sottoconto(Azienda;Ambito;Tipo;Periodo;Conto;Sottoconto)
                UseBilancioRettificato = True

                Expression = Expression.Remove(0, 1)
                Dim Index As Integer = 0
                Dim curr_param As String = Me.get_param(Expression)
                Do Until curr_param = ""
                    myParamsStr(Index) = Me.livello1(Me.get_token(curr_param), curr_param)
                    Index = Index + 1
                    If Expression.Length > 0 AndAlso Expression.Chars(0) = ";" Then
                        Expression = Expression.Remove(0, 1)
                        curr_param = Me.get_param(Expression)
                    Else
                        curr_param = Me.get_param(Expression)
                    End If
                Loop
                Expression = Expression.Remove(0, 1)
                Select Case Index
                    Case 2
                        ContoStr = myParamsStr(0)
                        SottoContoStr = myParamsStr(1)
                        CurrentObject.CodiceBilancio = Me.DefaultParameters("BilanciTeste.Codice")
                    Case 3
                        If myParamsStr(0) Is Nothing Then CodBilancioTmpStr = CType(-1, String) Else CodBilancioTmpStr = NumeroSql(myParamsStr(0))
                        ContoStr = myParamsStr(1)
                        SottoContoStr = myParamsStr(2)
                        If Me.GetAndCacheRows(Me.prvBilanciTeste, DeterminaFiltroBilancio(Me.DefaultParameters("BilanciTeste.Ambito"), Me.DefaultParameters("BilanciTeste.PerConsolidare"), Me.DefaultParameters("BilanciTeste.CodHolding")) & " AND Periodo=" & CodBilancioTmpStr.ToString & " And CodStruttura=" & Me.DefaultParameters("BilanciTeste.CodStruttura") & " And Tipo='" & Me.DefaultParameters("BilanciTeste.Tipo") & "' And Predefinito='T'", CurrentDataRow) Then
                            CurrentObject.CodiceBilancio = CurrentDataRow("Codice")
                        Else
                            prvErrore = ErrorType.OBJECT_NOT_FOUND
                            Return Result
                        End If
                    Case 4
                        CodBilancioStr = myParamsStr(0)
                        If myParamsStr(1) Is Nothing Then CodBilancioTmpStr = CType(-1, String) Else CodBilancioTmpStr = NumeroSql(myParamsStr(1))
                        ContoStr = myParamsStr(2)
                        SottoContoStr = myParamsStr(3)
                        If Me.GetAndCacheRows(Me.prvBilanciTeste, DeterminaFiltroBilancio(Me.DefaultParameters("BilanciTeste.Ambito"), Me.DefaultParameters("BilanciTeste.PerConsolidare"), Me.DefaultParameters("BilanciTeste.CodHolding")) & " AND Periodo=" & CodBilancioTmpStr.ToString & " And CodStruttura=" & Me.DefaultParameters("BilanciTeste.CodStruttura") & " And Tipo='" & EscapeSql(CodBilancioStr) & "' And Predefinito='T'", CurrentDataRow) Then
                            CurrentObject.CodiceBilancio = CurrentDataRow("Codice")
                        Else
                            prvErrore = ErrorType.OBJECT_NOT_FOUND
                            Return Result
                        End If
                    Case 6
                        CodAzienda = Me.prvAziende.GetCodiceByCodAzienda(myParamsStr(0))
                        If CodAzienda > -1 Then
                            CodHolding = CodAzienda.ToString.PadLeft(3, "0"c)
                        Else
                            prvErrore = ErrorType.OBJECT_NOT_FOUND
                            Return Result
                        End If
                        CodTestaBilancio = Int32.Parse(myParamsStr(1))
                        CodBilancioStr = myParamsStr(2)
                        If myParamsStr(3) Is Nothing Then CodBilancioTmpStr = CType(-1, String) Else CodBilancioTmpStr = NumeroSql(myParamsStr(3))
                        ContoStr = myParamsStr(4)
                        SottoContoStr = myParamsStr(5)
                        If Me.TempConnDB.Contains(CodHolding) Then
                            Me.prvEnvConnDB = Me.TempConnDB(CodHolding)
                        Else
                            Me.prvEnvConnDB = New EnvConn(Me.prvAppEnv.CodiceApplicazione)
                            Me.prvEnvConnDB.EnvConnOpen("Merger" & CodHolding)
                            Me.TempConnDB.Add(CodHolding, Me.prvEnvConnDB)
                        End If
                        If Me.TempDTBilanci.Contains(CodHolding) Then
                            CurrentXSLTTable = Me.TempDTBilanci(CodHolding)
                        Else
                            Dim prvTable As BilanciTeste = New BilanciTeste(Me.prvEnvConnDB.Conn, "Analizzatore_BilanciTeste_Azienda")
                            CurrentXSLTTable = prvTable
                            Me.TempDTBilanci.Add(CodHolding, CurrentXSLTTable)
                        End If
                        If Me.GetAndCacheRows(CurrentXSLTTable, DeterminaFiltroBilancio(CodTestaBilancio, Me.DefaultParameters("BilanciTeste.PerConsolidare"), Me.DefaultParameters("BilanciTeste.CodHolding")) & " AND Periodo=" & CodBilancioTmpStr.ToString & " And CodStruttura=" & Me.DefaultParameters("BilanciTeste.CodStruttura").ToString & " And Tipo='" & EscapeSql(CodBilancioStr) & "' And Predefinito='T'", CurrentDataRow) Then
                            CurrentObject.CodiceBilancio = CurrentDataRow("Codice")
                        Else
                            prvErrore = ErrorType.OBJECT_NOT_FOUND
                            Return Result
                        End If
                End Select

                Select Case CInt(Me.DefaultParameters("TesteTabelle.TipoBilRif"))
                    Case 1
                        TypeStr = ""
                    Case 2
                        TypeStr = "Rett"
                End Select

                ' ==================================
                ' Creo l'oggetto corrispondente
                CurrentObject.Conto = ContoStr
                CurrentObject.SottoConto = SottoContoStr
                If Me.CheckAndPush(CurrentObject) Then
                    prvErrore = ErrorType.CYCLICAL_FORMULA
                Else
                    CurrTokenParams(0) = CurrentObject.CodiceBilancio
                    CurrTokenParams(1) = ContoStr
                    CurrTokenParams(2) = SottoContoStr
                    CurrDTRighe = Me.prvBilanciRighe
                    If Index = 6 Then
                        If Me.TempDTBilanciRighe.Contains(CodHolding) Then
                            CurrDTRighe = Me.TempDTBilanciRighe(CodHolding)
                        Else
                            Dim NewDTRighe = New BilanciRigheRettificate(Me.prvEnvConnDB.Conn, "Analizzatore_BilanciRighe_Azienda", True)
                            NewDTRighe.ParameterType = AppDbTable.ParameterTypeAvaiable.EXTERNAL
                            CurrDTRighe = NewDTRighe
                            Me.TempDTBilanciRighe.Add(CodHolding, CurrDTRighe)
                        End If
                    End If
                    ' Unlike CONTO, this overload queries on balance, account and sub-account
                    ' together, so each miss loads just that row.
                    If Me.GetAndCacheRows(CurrDTRighe, CurrTokenParams, Split("BR.BilancioID,BR.Conto,BR.Sottoconto", ",")) = True Then
                        Select Case Me.prvTipoImporto
                            Case TipiImporto.PRIMA_DIVISA
                                Result = IIf(CurrDTRighe("Importo" + TypeStr) Is DBNull.Value, 0, CurrDTRighe("Importo" + TypeStr))
                            Case TipiImporto.SECONDA_DIVISA
                                Result = IIf(CurrDTRighe("ImportoSD" + TypeStr) Is DBNull.Value, 0, CurrDTRighe("ImportoSD" + TypeStr))
                        End Select
                    Else
                        prvErrore = ErrorType.OBJECT_NOT_FOUND
                    End If
                    Me.Pop()
                End If
                ' ===========================================================================================
            Case "DESCRCONTO"
                ' Returns the translated description of an account (sub-account '000') or of a
                ' sub-account in the current balance, for the translation code
                ' TesteTabelle.CodTraduzione; a null description gives 0.
                Dim myParamsStr() As String = New String(2) {}, UseBilancioRettificato As Boolean
                Dim CurrTokenParams As Object() = New Object(2) {}, CurrParamsValue As Object() = New Object(3) {}
                Dim CodTestaBilancio As String, ContoStr As String, SottoContoStr As String
                Dim Index As Integer, curr_param As String
                Dim CurrentObject As New OggettoBilancio

                UseBilancioRettificato = True
                Expression = Expression.Remove(0, 1)
                Index = 0
                curr_param = Me.get_param(Expression)
                Do Until curr_param = ""
                    myParamsStr(Index) = Me.livello1(Me.get_token(curr_param), curr_param)
                    Index = Index + 1
                    If Expression.Length > 0 AndAlso Expression.Chars(0) = ";" Then
                        Expression = Expression.Remove(0, 1)
                        curr_param = Me.get_param(Expression)
                    Else
                        curr_param = Me.get_param(Expression)
                    End If
                Loop
                Expression = Expression.Remove(0, 1)
                Select Case Index
                    Case 1
                        ContoStr = myParamsStr(0)
                        SottoContoStr = "000"
                    Case 2
                        ContoStr = myParamsStr(0)
                        SottoContoStr = myParamsStr(1)
                End Select
                CodTestaBilancio = Me.DefaultParameters("BilanciTeste.Codice")
                CurrentObject.Conto = ContoStr
                CurrentObject.SottoConto = SottoContoStr
                CurrentObject.CodiceBilancio = CodTestaBilancio
                If Me.CheckAndPush(CurrentObject) Then
                    prvErrore = ErrorType.CYCLICAL_FORMULA
                Else
                    CurrParamsValue(0) = CodTestaBilancio
                    CurrParamsValue(1) = ContoStr
                    CurrParamsValue(2) = SottoContoStr
                    CurrParamsValue(3) = Me.DefaultParameters("TesteTabelle.CodTraduzione")
                    ' All four key fields go into the query, since LoadAll is False.
                    If Me.GetAndCacheRows(Me.prvBilanciTraduzioni, CurrParamsValue, Split("BilancioID,Conto,Sottoconto,CodTraduzione", ","), False) Then
                        Result = IIf(Me.prvBilanciTraduzioni("Descrizione") Is DBNull.Value, 0, Me.prvBilanciTraduzioni("Descrizione"))
                    Else
                        prvErrore = ErrorType.OBJECT_NOT_FOUND

                    End If
                    Me.Pop()
                End If

            Case "INTERCOMPANY"
                ' Intercompany(Azienda;Conto) or Intercompany(Azienda;Conto;Sottoconto) sums this
                ' balance's intercompany amounts between the source company from the context and
                ' the given partner company.
                Dim myParamsStr() As String = New String(3) {}, UseBilancioRettificato As Boolean
                Dim NumParametri As Integer
                Dim CodAzienda As String, CodHolding As String
                Dim ContoStr As String, WhereStr As String
                Dim CurrentDataRow As DataRow

                UseBilancioRettificato = True
                Expression = Expression.Remove(0, 1)
                NumParametri = 0
                ' Arguments are parsed straight from Expression and the loop continues while a ';'
                ' follows; UseBilancioRettificato serves only as the loop flag here.
                Do
                    myParamsStr(NumParametri) = Me.livello1(Me.get_token(Expression), Expression)
                    NumParametri = NumParametri + 1
                    If Expression.Length > 0 AndAlso Expression.Chars(0) = ";" Then
                        Expression = Expression.Remove(0, 1)
                    Else
                        UseBilancioRettificato = False
                    End If
                Loop While UseBilancioRettificato = True

                ' A blank or missing Intercompany.AziendaSrcID becomes 0.
                CodHolding = IIf(Me.DefaultParameters("Intercompany.AziendaSrcID") & "" = "", 0, Me.DefaultParameters("Intercompany.AziendaSrcID"))
                ' ==============================================================
                ' Ricerco le aziende partner
                CodAzienda = Me.prvAziende.GetCodiceByCodAzienda(myParamsStr(0))
                ContoStr = myParamsStr(1)
                WhereStr = "Conto = '" & EscapeSql(ContoStr.ToString) & "'"
                If NumParametri = 3 Then WhereStr = WhereStr & " AND Sottoconto = '" & EscapeSql(myParamsStr(2).ToString) & "'"
                ' The base filter picks this balance's rows of the given intercompany type with
                ' DiArea 'F' for the account, loading them when no cached row matches.
                WhereStr = "TipoIntercompany = " & Me.DefaultParameters("Intercompany.TipoIntercompany") & " AND DiArea = 'F' AND BilancioID = " & Me.DefaultParameters("BilanciTeste.Codice") & " AND " & WhereStr
                Result = 0D
                If Me.GetAndCacheRows(Me.prvIntercompany, WhereStr, CurrentDataRow) Then
                    ' Se sono in questo blocco c'è almeno un record che corrisponde al filtro WhereStr
                    WhereStr = WhereStr & " AND AziendaSrcID = " & CodHolding & " AND AziendaDestID = " & CodAzienda
                    ' Compute sums over every row cached in the table, narrowed by the base filter
                    ' plus source and destination company; when nothing matches it returns DBNull
                    ' and the result stays 0.
                    Dim Importo As Object = Me.prvIntercompany.GetDataTable.Compute("SUM(Importo)", WhereStr)
                    If Not (Importo Is DBNull.Value) Then Result = Importo
                End If


                ' ===========================================================================================
            Case "EXTRA"
                ' Ritorna il valore di un dato extra
                Dim myParamsStr() As String = New String(2) {}
                ' Extra(Codice) uses the current balance; Extra(Periodo;Codice) first finds the
                ' balance of that period.
                Dim CurrTokenParams(2) As Object, UseBilancioRettificato As Boolean
                Dim CodBilancioStr As String, CodDatoExtraStr As String
                Dim Index As Integer, CurrentObject As OggettoDatoExtra, CurrentDataRow As DataRow

                UseBilancioRettificato = True
                Expression = Expression.Remove(0, 1)
                Index = 0
                Do
                    myParamsStr(Index) = Me.livello1(Me.get_token(Expression), Expression)
                    Index = Index + 1
                    If Expression.Length > 0 AndAlso Expression.Chars(0) = ";" Then
                        Expression = Expression.Remove(0, 1)
                    Else
                        UseBilancioRettificato = False
                    End If
                Loop While UseBilancioRettificato = True

                Select Case Index
                    Case 1
                        CurrentObject.CodiceBilancio = Me.DefaultParameters("BilanciTeste.Codice")
                        CodDatoExtraStr = myParamsStr(0)
                    Case 2
                        If myParamsStr(0) Is Nothing Then CodBilancioStr = CType(-1, String) Else CodBilancioStr = NumeroSql(myParamsStr(0))
                        CodDatoExtraStr = myParamsStr(1)
                        If Me.GetAndCacheRows(Me.prvBilanciTeste, DeterminaFiltroBilancio(Me.DefaultParameters("BilanciTeste.Ambito"), Me.DefaultParameters("BilanciTeste.PerConsolidare"), Me.DefaultParameters("BilanciTeste.CodHolding")) & " AND Periodo=" & CodBilancioStr.ToString & " And CodStruttura=" & Me.DefaultParameters("BilanciTeste.CodStruttura") & " And Tipo='" & Me.DefaultParameters("BilanciTeste.Tipo") & "' And Predefinito='T'", CurrentDataRow) Then
                            CurrentObject.CodiceBilancio = CurrentDataRow("Codice")
                        Else
                            prvErrore = ErrorType.OBJECT_NOT_FOUND
                            Return Result
                        End If
                End Select

                Result = 0D

                ' ==================================
                Me.prvDatiExtraPerBilancio.Param(0) = CurrentObject.CodiceBilancio
                ' Both query parameters receive the balance code before any load.
                Me.prvDatiExtraPerBilancio.Param(1) = CurrentObject.CodiceBilancio
                ' The cache is searched with the code alone and the database with balance and
                ' code; a miss leaves the result 0 with no error set.
                If Me.GetAndCacheRows(Me.prvDatiExtraPerBilancio, "BilancioID=" & CurrentObject.CodiceBilancio & " And Codice='" & EscapeSql(CodDatoExtraStr) & "'", "Codice='" & EscapeSql(CodDatoExtraStr) & "'", CurrentDataRow) = True Then
                    Result = CurrentDataRow("Valore")
                End If

                ' ===========================================================================================
            Case "EXTRACC"
                ' Sums the values of extra data whose code matches the argument with SQL LIKE,
                ' over every definition linked to the current balance; it always queries the
                ' database and bypasses the caches.
                Dim myParamsStr() As String = New String(2) {}
                Dim NumParametri As Integer
                Dim CodDatoExtra As String
                Dim UseBilancioRettificato As Boolean

                'Calcola il valore di un dato extra di un bilancio consolidato

                UseBilancioRettificato = True
                Expression = Expression.Remove(0, 1)
                NumParametri = 0
                Do
                    myParamsStr(NumParametri) = Me.livello1(Me.get_token(Expression), Expression)
                    NumParametri = NumParametri + 1
                    If Expression.Length > 0 AndAlso Expression.Chars(0) = ";" Then
                        Expression = Expression.Remove(0, 1)
                    Else
                        UseBilancioRettificato = False
                    End If
                Loop While UseBilancioRettificato = True

                Select Case NumParametri
                    Case 1
                        CodDatoExtra = myParamsStr(0)
                End Select

                Dim myCmd As AppDb.AppDbCommand
                myCmd = New AppDb.AppDbCommand(Me.prvAppEnv.EnvConnLocal.Conn.ProviderType)
                myCmd.Connection = Me.prvAppEnv.EnvConnLocal.Conn
                myCmd.CommandText = "SELECT SUM(DE.Valore) AS SumValore FROM DatiExtra DE INNER JOIN BilanciDatiExtra BDE ON DE.CodDefinizione=BDE.DatiExtraID WHERE BDE.BilancioID=" & Me.DefaultParameters("BilanciTeste.Codice") & " And DE.Codice LIKE '" & EscapeSql(CodDatoExtra) & "'"
                Result = myCmd.ExecuteScalar
                ' No matching rows give a null sum, which becomes 0.
                If Result Is Nothing Or Result Is DBNull.Value Then Result = 0D
                ' ===========================================================================================
            Case "CELLATRC"
                ' Reads a numeric cell of a table linked to a balance: the table is found by
                ' internal code, linked balance and TabelleTesta.Tipo equal to the context's
                ' Tabelle.Tipo, then the cell by row and column.
                Dim CodTestaBilancio As Integer, CodBilancioStr As String, UseBilancioRettificato As Boolean
                Dim CodHolding As String, CodAzienda As String, RowPos As Integer, ColPos As Integer
                Dim FiltroTabella As String, CodBilancioTmpStr As String
                Dim myParamsStr() As String = New String(5) {}
                Dim CurrentDataRow As DataRow

                'Calcola il valore della cella di una tabella collegata a un bilancio
                ' Valore = CellaTRC(CodTabella;RowPos;ColPos)
                ' Valore = CellaTRC(Periodo;CodTabella;RowPos;ColPos)
                ' Valore = CellaTRC(Azienda;CodBilancio;CodTabella;RowPos;ColPos)

                UseBilancioRettificato = True
                Expression = Expression.Remove(0, 1)
                Dim Index As Integer = 0
                Do
                    myParamsStr(Index) = Me.livello1(Me.get_token(Expression), Expression)
                    Index = Index + 1
                    If Expression.Length > 0 AndAlso Expression.Chars(0) = ";" Then
                        Expression = Expression.Remove(0, 1)
                    Else
                        UseBilancioRettificato = False
                    End If
                Loop While UseBilancioRettificato = True

                ' Three arguments use the current balance; four find the balance of a period as
                ' CONTO does; five query another company's database. Any other count sets
                ' OBJECT_NOT_FOUND.
                Select Case Index
                    Case 3
                        CodBilancioStr = myParamsStr(0)
                        RowPos = myParamsStr(1)
                        ColPos = myParamsStr(2)
                        FiltroTabella = " AND TabelleTesta.Tipo = " & Me.DefaultParameters("Tabelle.Tipo")
                        Dim QueryTabCCNum As New AppDb.AppDbCommand(Me.prvAppEnv.EnvConnLocal.Conn.ProviderType)
                        QueryTabCCNum.Connection = Me.prvAppEnv.EnvConnLocal.Conn
                        Select Case Me.prvTipoImporto
                            Case TipiImporto.PRIMA_DIVISA
                                QueryTabCCNum.CommandText = "SELECT TabelleCelleContNum.Valore1 FROM TabelleTesta INNER JOIN TabelleCelleContNum ON TabelleTesta.Codice = TabelleCelleContNum.Codice WHERE TabelleTesta.CodInterno = '" & EscapeSql(CodBilancioStr) & "' AND TabelleTesta.CodEntitaColl = " & Me.DefaultParameters("BilanciTeste.Codice") & FiltroTabella & " AND TabelleCelleContNum.PosRiga = " & RowPos & " AND TabelleCelleContNum.PosCol = " & ColPos
                            Case TipiImporto.SECONDA_DIVISA
                                QueryTabCCNum.CommandText = "SELECT TabelleCelleContNum.Valore2 FROM TabelleTesta INNER JOIN TabelleCelleContNum ON TabelleTesta.Codice = TabelleCelleContNum.Codice WHERE TabelleTesta.CodInterno = '" & EscapeSql(CodBilancioStr) & "' AND TabelleTesta.CodEntitaColl = " & Me.DefaultParameters("BilanciTeste.Codice") & FiltroTabella & " AND TabelleCelleContNum.PosRiga = " & RowPos & " AND TabelleCelleContNum.PosCol = " & ColPos
                        End Select
                        Result = QueryTabCCNum.ExecuteScalar()
                        ' An absent cell or a null value gives 0.
                        If Result Is Nothing Or Result Is DBNull.Value Then Result = 0D

                    Case 4
                        If myParamsStr(0) Is Nothing Then CodBilancioTmpStr = CType(-1, String) Else CodBilancioTmpStr = NumeroSql(myParamsStr(0))
                        CodBilancioStr = myParamsStr(1)
                        RowPos = myParamsStr(2)
                        ColPos = myParamsStr(3)
                        If Me.GetAndCacheRows(Me.prvBilanciTeste, DeterminaFiltroBilancio(Me.DefaultParameters("BilanciTeste.Ambito"), Me.DefaultParameters("BilanciTeste.PerConsolidare"), Me.DefaultParameters("BilanciTeste.CodHolding")) & " AND Periodo=" & CodBilancioTmpStr.ToString & " And CodStruttura=" & Me.DefaultParameters("BilanciTeste.CodStruttura").ToString & " And Tipo='" & Me.DefaultParameters("BilanciTeste.Tipo") & "' And Predefinito='T'", CurrentDataRow) Then
                            CodTestaBilancio = CurrentDataRow("Codice")
                        Else
                            prvErrore = ErrorType.OBJECT_NOT_FOUND
                            ' Exit Select leaves the result unset with the error recorded.
                            Exit Select
                        End If
                        FiltroTabella = " AND TabelleTesta.Tipo = " & Me.DefaultParameters("Tabelle.Tipo")
                        Dim QueryTabCCNum As New AppDb.AppDbCommand(Me.prvAppEnv.EnvConnLocal.Conn.ProviderType)
                        QueryTabCCNum.Connection = Me.prvAppEnv.EnvConnLocal.Conn
                        Select Case Me.prvTipoImporto
                            Case TipiImporto.PRIMA_DIVISA
                                QueryTabCCNum.CommandText = "SELECT TabelleCelleContNum.Valore1 FROM TabelleTesta INNER JOIN TabelleCelleContNum ON TabelleTesta.Codice = TabelleCelleContNum.Codice WHERE TabelleTesta.CodInterno = '" & EscapeSql(CodBilancioStr) & "' AND TabelleTesta.CodEntitaColl = " & CodTestaBilancio & FiltroTabella & " AND TabelleCelleContNum.PosRiga = " & RowPos & " AND TabelleCelleContNum.PosCol = " & ColPos
                            Case TipiImporto.SECONDA_DIVISA
                                QueryTabCCNum.CommandText = "SELECT TabelleCelleContNum.Valore2 FROM TabelleTesta INNER JOIN TabelleCelleContNum ON TabelleTesta.Codice = TabelleCelleContNum.Codice WHERE TabelleTesta.CodInterno = '" & EscapeSql(CodBilancioStr) & "' AND TabelleTesta.CodEntitaColl = " & CodTestaBilancio & FiltroTabella & " AND TabelleCelleContNum.PosRiga = " & RowPos & " AND TabelleCelleContNum.PosCol = " & ColPos
                        End Select
                        Result = QueryTabCCNum.ExecuteScalar()
                        If Result Is Nothing Or Result Is DBNull.Value Then Result = 0D
                    Case 5
                        ' With five arguments the second argument is used as the balance code as
                        ' it is, without a search.
                        CodTestaBilancio = myParamsStr(1)
                        CodBilancioStr = myParamsStr(2)
                        RowPos = myParamsStr(3)
                        ColPos = myParamsStr(4)
                        ' Determina il database dell'azienda indicata
                        CodAzienda = Me.prvAziende.GetCodiceByCodAzienda(myParamsStr(0))
                        If CodAzienda > -1 Then
                            CodHolding = CodAzienda.ToString.PadLeft(3, "0"c)
                        Else
                            prvErrore = ErrorType.OBJECT_NOT_FOUND
                            Exit Select
                        End If
                        If Me.TempConnDB.Contains(CodHolding) Then
                            Me.prvEnvConnDB = Me.TempConnDB(CodHolding)
                        Else
                            Me.prvEnvConnDB = New EnvConn(Me.prvAppEnv.CodiceApplicazione)
                            Me.prvEnvConnDB.EnvConnOpen("Merger" & CodHolding)
                            Me.TempConnDB.Add(CodHolding, Me.prvEnvConnDB)
                        End If
                        FiltroTabella = " AND TabelleTesta.Tipo = " & Me.DefaultParameters("Tabelle.Tipo")
                        Dim QueryTabCCNum As New AppDb.AppDbCommand(Me.prvEnvConnDB.Conn.ProviderType)
                        QueryTabCCNum.Connection = Me.prvEnvConnDB.Conn
                        Select Case Me.prvTipoImporto
                            Case TipiImporto.PRIMA_DIVISA
                                QueryTabCCNum.CommandText = "SELECT TabelleCelleContNum.Valore1 FROM TabelleTesta INNER JOIN TabelleCelleContNum ON TabelleTesta.Codice = TabelleCelleContNum.Codice WHERE TabelleTesta.CodInterno = '" & EscapeSql(CodBilancioStr) & "' AND TabelleTesta.CodEntitaColl = " & CodTestaBilancio & FiltroTabella & " AND TabelleCelleContNum.PosRiga = " & RowPos & " AND TabelleCelleContNum.PosCol = " & ColPos
                            Case TipiImporto.SECONDA_DIVISA
                                QueryTabCCNum.CommandText = "SELECT TabelleCelleContNum.Valore2 FROM TabelleTesta INNER JOIN TabelleCelleContNum ON TabelleTesta.Codice = TabelleCelleContNum.Codice WHERE TabelleTesta.CodInterno = '" & EscapeSql(CodBilancioStr) & "' AND TabelleTesta.CodEntitaColl = " & CodTestaBilancio & FiltroTabella & " AND TabelleCelleContNum.PosRiga = " & RowPos & " AND TabelleCelleContNum.PosCol = " & ColPos
                        End Select
                        Result = QueryTabCCNum.ExecuteScalar()
                        If Result Is Nothing Or Result Is DBNull.Value Then Result = 0D
                    Case Else
                        prvErrore = ErrorType.OBJECT_NOT_FOUND
                End Select
                ' ===========================================================================================
            Case "PERIODO"
                ' Periodo(Mese;Esercizio) returns the code of the period with that month and year;
                ' Periodo(Codice) returns a period ID, taken from the environment's current
                ' periods for A to E and from the user's managed periods by external code
                ' otherwise.
                Dim myParamsStr() As String = New String(1) {}
                Dim CodPeriodoTmp As String, Mese As String, Esercizio As String
                Dim curr_param As String
                Dim NumParametri As Integer
                Dim NodeDataRow As DataRow

                'Calcola il valore del codice periodo a partire da Mese e Esercizio 
                ' Valore = Periodo(Mese;Esercizio)
                ' Valore = Periodo(CodPeriodoGestito)

                Expression = Expression.Remove(0, 1)
                NumParametri = 0
                curr_param = Me.get_param(Expression)
                Do Until curr_param = ""
                    myParamsStr(NumParametri) = Me.livello1(Me.get_token(curr_param), curr_param)
                    NumParametri = NumParametri + 1
                    If Expression.Length > 0 AndAlso Expression.Chars(0) = ";" Then
                        Expression = Expression.Remove(0, 1)
                        curr_param = Me.get_param(Expression)
                    Else
                        curr_param = Me.get_param(Expression)
                    End If
                Loop
                Expression = Expression.Remove(0, 1)

                Select Case NumParametri
                    Case 1
                        CodPeriodoTmp = myParamsStr(0)
                        ' Codes A to E are looked up in prvAppEnv.EnvPeriodi and never reach the
                        ' database.
                        If CodPeriodoTmp = "A" Or CodPeriodoTmp = "B" Or CodPeriodoTmp = "C" Or CodPeriodoTmp = "D" Or CodPeriodoTmp = "E" Then
                            Result = Me.prvAppEnv.EnvPeriodi(CodPeriodoTmp)
                        Else
                            ' Managed periods are filtered by the logged-in user's ID as well as
                            ' the external code.
                            If Me.GetAndCacheRows(Me.prvPerGestValori, "CodEsterno='" & EscapeSql(CodPeriodoTmp) & "' And Utente=" & Me.prvAppEnv.EnvUser.UserID, NodeDataRow) = True Then
                                ' ===========================
                                ' Il calcolo del periodo gestito dovrebbe avvenire sempre
                                ' per l'utente loggato
                                Result = NodeDataRow("PeriodoID")
                            Else
                                prvErrore = ErrorType.OBJECT_NOT_FOUND
                            End If
                        End If
                    Case 2
                        Mese = NumeroSql(myParamsStr(0))   'Gennaio=1
                        Esercizio = NumeroSql(myParamsStr(1))
                        If Me.GetAndCacheRows(Me.prvPeriodi, "Mese=" & Mese & " And Esercizio=" & Esercizio, NodeDataRow) Then
                            Result = NodeDataRow("Codice")
                        Else
                            prvErrore = ErrorType.OBJECT_NOT_FOUND
                        End If
                End Select
                ' ===========================================================================================
            Case "PERIODOMESE", "MESE"
                ' Returns the month name of a period: A to E take the month from the environment,
                ' other codes go through the user's managed period to its Periodi row.
                Dim CodPeriodoTmp As String, MeseStr As String, Mese As Integer
                Dim NodeDataRow As DataRow

                ' Formula = MESE([Periodo Corrente])
                ' Formula = PERIODOMESE([Periodo Corrente])
                Expression = Expression.Remove(0, 1)
                CodPeriodoTmp = get_param(Expression)
                CodPeriodoTmp = Me.livello1(Me.get_token(CodPeriodoTmp), CodPeriodoTmp)
                If CodPeriodoTmp = "A" Or CodPeriodoTmp = "B" Or CodPeriodoTmp = "C" Or CodPeriodoTmp = "D" Or CodPeriodoTmp = "E" Then
                    MeseStr = "01/"
                    Mese = Me.prvAppEnv.EnvPeriodi.Mese(CodPeriodoTmp)
                    ' Builds the text '01/<month>/1900' and formats the resulting date with
                    ' 'MMMM', the full month name in the current culture.
                    Result = Format(CDate(MeseStr & Mese.ToString & "/1900"), "MMMM")
                Else
                    ' Determino il codice del periodo e ricerco il mese del periodo
                    If Me.GetAndCacheRows(Me.prvPerGestValori, "CodEsterno='" & EscapeSql(CodPeriodoTmp) & "' And Utente=" & Me.prvAppEnv.EnvUser.UserID, NodeDataRow) = True Then
                        If Me.GetAndCacheRows(Me.prvPeriodi, "Codice=" & NodeDataRow("PeriodoID"), NodeDataRow) = True Then
                            Result = Format(CDate("01/" & NodeDataRow("Mese").ToString & "/1900"), "MMMM")
                        Else
                            prvErrore = ErrorType.OBJECT_NOT_FOUND
                        End If
                    Else
                        prvErrore = ErrorType.OBJECT_NOT_FOUND
                    End If
                End If
                ' ===========================================================================================
            Case "PERIODOESERCIZIO", "ESERCIZIO"
                ' Returns the fiscal year of a period, resolving the code as MESE does.
                Dim CodPeriodoTmp As String
                Dim NodeDataRow As DataRow

                'Calcola l'esercizio a partire dal codice del periodo gestito
                ' Valore = PeriodoEsercizio(CodPeriodoGestito)
                ' Valore = PeriodoEsercizio([Periodo Corrente])
                Expression = Expression.Remove(0, 1)
                CodPeriodoTmp = get_param(Expression)
                CodPeriodoTmp = Me.livello1(Me.get_token(CodPeriodoTmp), CodPeriodoTmp)
                If CodPeriodoTmp = "A" Or CodPeriodoTmp = "B" Or CodPeriodoTmp = "C" Or CodPeriodoTmp = "D" Or CodPeriodoTmp = "E" Then
                    Result = Me.prvAppEnv.EnvPeriodi.Esercizio(CodPeriodoTmp)
                Else
                    ' Determino il codice del periodo e ricerco l'esercizio del periodo
                    If Me.GetAndCacheRows(Me.prvPerGestValori, "CodEsterno='" & EscapeSql(CodPeriodoTmp) & "' And Utente=" & Me.prvAppEnv.EnvUser.UserID, NodeDataRow) = True Then
                        If Me.GetAndCacheRows(Me.prvPeriodi, "Codice=" & NodeDataRow("PeriodoID"), NodeDataRow) = True Then
                            Result = NodeDataRow("Esercizio")
                        Else
                            prvErrore = ErrorType.OBJECT_NOT_FOUND
                        End If
                    Else
                        prvErrore = ErrorType.OBJECT_NOT_FOUND
                    End If
                End If
                ' ===========================================================================================
            Case "PERIODODATAFINE"
                ' Returns a period's end date as text; appending "" turns a null DataFine into an
                ' empty string, and Format with an empty format string returns that text.
                Dim CodPeriodoTmp As String
                Dim NodeDataRow As DataRow

                'Calcola il valore della data fine del periodo
                ' Valore = PeriodoDataFine([Periodo Iniziale])
                Expression = Expression.Remove(0, 1)
                CodPeriodoTmp = get_param(Expression)
                CodPeriodoTmp = Me.livello1(Me.get_token(CodPeriodoTmp), CodPeriodoTmp)
                If CodPeriodoTmp = "A" Or CodPeriodoTmp = "B" Or CodPeriodoTmp = "C" Or CodPeriodoTmp = "D" Or CodPeriodoTmp = "E" Then
                    If Me.GetAndCacheRows(Me.prvPeriodi, "Codice = " & Me.prvAppEnv.EnvPeriodi(CodPeriodoTmp), NodeDataRow) = True Then
                        Result = Format(CStr(NodeDataRow("DataFine") & ""), "")
                    Else
                        prvErrore = ErrorType.OBJECT_NOT_FOUND
                    End If
                Else
                    If Me.GetAndCacheRows(Me.prvPerGestValori, "CodEsterno='" & EscapeSql(CodPeriodoTmp) & "' And Utente=" & Me.prvAppEnv.EnvUser.UserID, NodeDataRow) = True Then
                        If Me.GetAndCacheRows(Me.prvPeriodi, "Codice=" & NodeDataRow("PeriodoID"), NodeDataRow) = True Then
                            Result = Format(CStr(NodeDataRow("DataFine") & ""), "")
                        Else
                            prvErrore = ErrorType.OBJECT_NOT_FOUND
                        End If
                    Else
                        prvErrore = ErrorType.OBJECT_NOT_FOUND
                    End If
                End If
                ' ===========================================================================================
            Case "CAMBIO"
                ' Cambio(Valuta) uses the environment's current period, Cambio(Periodo;Valuta) the
                ' period given.
                Dim myParamsStr() As String = New String(1) {}
                Dim PeriodoID As String
                Dim Valuta As String
                Dim I As Integer
                Dim NodeDataRow As DataRow

                'Calcola il cambio di una determinata valuta
                ' Valore = Cambio([Periodo];[Valuta])
                Dim UseBilancioRettificato As Boolean = True
                Expression = Expression.Remove(0, 1)
                I = 0
                Do
                    myParamsStr(I) = Me.livello1(Me.get_token(Expression), Expression)
                    I = I + 1
                    If Expression.Length > 0 AndAlso Expression.Chars(0) = ";" Then
                        Expression = Expression.Remove(0, 1)
                    Else
                        UseBilancioRettificato = False
                    End If
                Loop While UseBilancioRettificato = True

                Select Case I
                    Case 1
                        PeriodoID = CType(Me.prvAppEnv.EnvPeriodi.PeriodoID, String)
                        Valuta = myParamsStr(0)
                    Case 2
                        If myParamsStr(0) Is Nothing Then PeriodoID = CType(-1, String) Else PeriodoID = NumeroSql(myParamsStr(0))
                        Valuta = myParamsStr(1)
                End Select

                ' Lookup order: the period row's own rate, then that row's default rate, then the
                ' default rate in CambioVariabili when the period has no row at all. If the period
                ' row exists but both its rates are null, OBJECT_NOT_FOUND is set without
                ' consulting CambioVariabili.
                If Me.GetAndCacheRows(Me.prvCambiVariabiliTasso, "PeriodoID=" & PeriodoID & " And CodEsterno='" & EscapeSql(Valuta) & "'", NodeDataRow) Then
                    If Not IsDBNull(NodeDataRow("Cambio")) Then
                        Result = NodeDataRow("Cambio")
                    Else
                        If Not IsDBNull(NodeDataRow("CambioDefault")) Then
                            Result = NodeDataRow("CambioDefault")
                        Else
                            prvErrore = ErrorType.OBJECT_NOT_FOUND
                        End If
                    End If
                Else
                    If Me.GetAndCacheRows(Me.prvCambiVariabili, "CodEsterno='" & EscapeSql(Valuta) & "'", NodeDataRow) Then
                        If Not IsDBNull(NodeDataRow("CambioDefault")) Then
                            Result = NodeDataRow("CambioDefault")
                        Else
                            prvErrore = ErrorType.OBJECT_NOT_FOUND
                        End If
                    Else
                        prvErrore = ErrorType.OBJECT_NOT_FOUND
                    End If
                End If
                ' ===========================================================================================
            Case "TASSOCAMBIO"
                ' TassoCambio(Tipo) or TassoCambio(Periodo;Tipo) reads, for the period, the rate
                ' between the context's first and second currency, choosing column CambioAP,
                ' CambioN, CambioE or CambioO by the type code.
                Dim myParams(1) As String
                Dim PeriodoID As Integer
                Dim Valuta As String, TipoCambio As String
                Dim CurrStr As String, I As Integer
                Dim NodeDataRow As DataRow, CambioPC As String, Cambio As Decimal

                'TassoCambio([Periodo];[TipoCambio])
                Dim UseBilancioRettificato As Boolean = True
                Expression = Expression.Remove(0, 1)
                I = 0
                Do
                    myParams(I) = Me.livello1(Me.get_token(Expression), Expression)
                    I = I + 1
                    If Expression.Length > 0 AndAlso Expression.Chars(0) = ";" Then
                        Expression = Expression.Remove(0, 1)
                    Else
                        UseBilancioRettificato = False
                    End If
                Loop While UseBilancioRettificato = True

                Select Case I
                    Case 1
                        PeriodoID = CType(Me.prvAppEnv.EnvPeriodi.PeriodoID, Integer)
                        Valuta = myParams(0)
                    Case 2
                        If myParams(0) Is Nothing Then PeriodoID = CType(-1, Integer) Else PeriodoID = myParams(0)
                        Valuta = myParams(1)
                End Select

                CurrStr = Me.DefaultParameters("BilanciTeste.CodPrimaDivisa")
                TipoCambio = Me.DefaultParameters("BilanciTeste.CodSecondaDivisa")
                ' The period and the two currency codes from the context identify one Cambi row.
                If Me.GetAndCacheRows(Me.prvCambi, "PeriodoID=" & PeriodoID & " And DivisaID1='" & CurrStr & "' AND DivisaID2='" & TipoCambio & "'", NodeDataRow) = True Then
                    CambioPC = Valuta
                    Select Case CambioPC
                        Case "AP"
                            Cambio = NodeDataRow("CambioAP")
                        Case "N"
                            Cambio = NodeDataRow("CambioN")
                        Case "E"
                            Cambio = NodeDataRow("CambioE")
                        Case "O"
                            Cambio = NodeDataRow("CambioO")
                        Case Else
                            prvErrore = ErrorType.OBJECT_NOT_FOUND
                            Return Result
                    End Select
                    ' An Operatore of '/' returns the reciprocal: a stored 4 gives 1/4 = 0.25; any
                    ' other operator returns the rate as stored.
                    If NodeDataRow("Operatore") = "/" Then
                        Result = 1 / Cambio
                    Else
                        Result = Cambio
                    End If
                Else
                    prvErrore = ErrorType.OBJECT_NOT_FOUND
                End If
                ' ===========================================================================================
            Case "CONTOPERC"
                ' ContoPerc(Conto) gives an account's percentage in the current balance, from a
                ' percentage formula when one exists, else from Percentuale or PercentualeRett,
                ' rounded to Percentuale.Decimali places.
                Dim ContoStr As String, TypeStr As String, CurrFormula As String
                Dim CodBilancio As OggettoBilancioPerc
                Dim CurrParamsValue(3) As Object, CurrRowParams(2) As Object

                Expression = Expression.Remove(0, 1)
                ContoStr = Me.livello1(Me.get_token(Expression), Expression)
                CodBilancio.CodiceBilancio = Me.DefaultParameters("BilanciTeste.Codice")
                CodBilancio.Conto = ContoStr
                CodBilancio.SottoConto = "000"
                Select Case CInt(Me.DefaultParameters("TesteTabelle.TipoBilRif"))
                    Case 1
                        TypeStr = ""
                    Case 2
                        TypeStr = "Rett"
                End Select
                ' Uses OggettoBilancioPerc, so only percentage lookups of the same account count
                ' as a cycle.
                If Me.CheckAndPush(CodBilancio) Then
                    prvErrore = ErrorType.CYCLICAL_FORMULA
                Else
                    CurrParamsValue(0) = Me.DefaultParameters("BilanciTeste.Codice")
                    CurrParamsValue(1) = ContoStr
                    CurrParamsValue(2) = "000"
                    CurrParamsValue(3) = BilanciFormule.TipoFormula.Percentuale
                    ' The formula is keyed by balance, account, '000' and the Percentuale formula
                    ' type.
                    If Me.GetAndCacheRows(Me.prvBilanciForm, CurrParamsValue, Split(Me.prvBilanciForm.KeyFieldsList, ",")) = False Then
                        CurrRowParams(0) = Me.DefaultParameters("BilanciTeste.Codice")
                        CurrRowParams(1) = ContoStr
                        CurrRowParams(2) = "000"
                        Me.GetAndCacheRows(Me.prvBilanciRighe, CurrRowParams, Split(Me.prvBilanciRighe.KeyFieldsList, ","))
                        Result = Me.prvBilanciRighe("Percentuale" & TypeStr)
                    Else
                        CurrFormula = Me.prvBilanciForm("Formula")
                        Result = Me.livello1(Me.get_token(CurrFormula), CurrFormula)
                    End If
                    ' Rounding applies to both the formula result and the stored percentage.
                    Result = Me.prvAppEnv.Arrotonda(Me.prvAppEnv.EnvCriterioArrotondamento, CType(Result, Decimal), Me.DefaultParameters("Percentuale.Decimali"))

                    Me.Pop()
                End If
                ' ===========================================================================================
            Case "SOMMACOL"
                ' SommaCol(A1;E3): both arguments must be plain cell references; anything else is
                ' evaluated and then fails the IsSingleCell test with TYPE_MISMATCH, and a count
                ' other than two gives FUNCTION_NOT_AVAIBLE.
                Dim FirstCell As RegioneCelle, LastCell As RegioneCelle, myParams(1) As String
                Dim CurrToken As Token, curr_param As String, NumParametri As Integer, SommaTotale As Decimal
                Dim SwapTmp As Integer

                'Funzione che somma tutti i valori di un intervallo di celle, 
                ' scorrendo l'intervallo per colonne.
                ' 
                '   SommaCol(A1;E3)
                '       

                Expression = Expression.Remove(0, 1)
                NumParametri = 0
                curr_param = Me.get_param(Expression)
                Do Until curr_param = ""
                    CurrToken = Me.get_token(curr_param)
                    ' A cell token is kept as text so DetCellRif can read its coordinates rather
                    ' than its value.
                    If CurrToken.token_type = TokenType.SINGLECELL Then
                        myParams(NumParametri) = CurrToken.token_item
                    Else
                        myParams(NumParametri) = Me.livello1(CurrToken, curr_param)
                    End If
                    NumParametri = NumParametri + 1
                    If Expression.Length > 0 AndAlso Expression.Chars(0) = ";" Then
                        Expression = Expression.Remove(0, 1)
                        curr_param = Me.get_param(Expression)
                    Else
                        curr_param = Me.get_param(Expression)
                    End If
                Loop
                Expression = Expression.Remove(0, 1)
                If NumParametri <> 2 Then
                    prvErrore = ErrorType.FUNCTION_NOT_AVAIBLE
                Else

                    If IsSingleCell(myParams(0)) And IsSingleCell(myParams(1)) Then
                        ' Si ricava le informazioni delle celle e si verifica quale punto
                        ' deve essere considerato 'iniziale' e quale 'finale'
                        DetCellRif(myParams(0), FirstCell.Riga1, FirstCell.Col1, FirstCell.Col1Fixed, FirstCell.Col1Fixed)
                        DetCellRif(myParams(1), LastCell.Riga1, LastCell.Col1, LastCell.Col1Fixed, LastCell.Col1Fixed)
                        ' Corners are normalised so the loops run upward: E3;A1 gives rows 1 to 3
                        ' and columns 1 to 5, 15 cells.
                        If FirstCell.Riga1 > LastCell.Riga1 Then
                            SwapTmp = FirstCell.Riga1
                            FirstCell.Riga1 = LastCell.Riga1
                            LastCell.Riga1 = SwapTmp
                        End If
                        If FirstCell.Col1 > LastCell.Col1 Then
                            SwapTmp = FirstCell.Col1
                            FirstCell.Col1 = LastCell.Col1
                            LastCell.Col1 = SwapTmp
                        End If

                        SommaTotale = 0
                        ' Columns outer, rows inner: A1;B2 sums A1, A2, B1, B2.
                        For iCol As Integer = FirstCell.Col1 To LastCell.Col1
                            For iRow As Integer = FirstCell.Riga1 To LastCell.Riga1
                                SommaTotale = SommaTotale + DetCellValue(iRow, iCol)
                                ' The error is reset after each cell, so an empty, text or missing
                                ' cell in the range leaves no error on the sum; this also clears
                                ' an error set earlier in the same evaluation.
                                If prvErrore <> ErrorType.NO_ERROR Then prvErrore = ErrorType.NO_ERROR
                            Next
                        Next
                        Result = SommaTotale

                    Else
                        prvErrore = ErrorType.TYPE_MISMATCH
                        Result = 0
                    End If
                End If
                ' ===========================================================================================
            Case "SOMMARIGA"
                ' Same argument handling and the same column-then-row summation as SommaCol; the
                ' total does not depend on the order.
                Dim FirstCell As RegioneCelle, LastCell As RegioneCelle, myParams(1) As String
                Dim CurrToken As Token, curr_param As String, NumParametri As Integer, SommaTotale As Decimal
                Dim SwapTmp As Integer

                'Funzione che somma tutti i valori di un intervallo di celle
                ' compreso tra le due celle indicate.
                ' 
                '   SommaRiga(A1;E3)
                ' 

                Expression = Expression.Remove(0, 1)
                NumParametri = 0
                curr_param = Me.get_param(Expression)
                Do Until curr_param = ""
                    CurrToken = Me.get_token(curr_param)
                    If CurrToken.token_type = TokenType.SINGLECELL Then
                        myParams(NumParametri) = CurrToken.token_item
                    Else
                        myParams(NumParametri) = Me.livello1(CurrToken, curr_param)
                    End If
                    NumParametri = NumParametri + 1
                    If Expression.Length > 0 AndAlso Expression.Chars(0) = ";" Then
                        Expression = Expression.Remove(0, 1)
                        curr_param = Me.get_param(Expression)
                    Else
                        curr_param = Me.get_param(Expression)
                    End If
                Loop
                Expression = Expression.Remove(0, 1)
                If NumParametri <> 2 Then
                    prvErrore = ErrorType.FUNCTION_NOT_AVAIBLE
                Else
                    If IsSingleCell(myParams(0)) And IsSingleCell(myParams(1)) Then
                        ' Si ricava le informazioni delle celle e si verifica quale punto
                        ' deve essere considerato 'iniziale' e quale 'finale'
                        DetCellRif(myParams(0), FirstCell.Riga1, FirstCell.Col1, FirstCell.Col1Fixed, FirstCell.Col1Fixed)
                        DetCellRif(myParams(1), LastCell.Riga1, LastCell.Col1, LastCell.Col1Fixed, LastCell.Col1Fixed)
                        If FirstCell.Riga1 > LastCell.Riga1 Then
                            SwapTmp = FirstCell.Riga1
                            FirstCell.Riga1 = LastCell.Riga1
                            LastCell.Riga1 = SwapTmp
                        End If
                        If FirstCell.Col1 > LastCell.Col1 Then
                            SwapTmp = FirstCell.Col1
                            FirstCell.Col1 = LastCell.Col1
                            LastCell.Col1 = SwapTmp
                        End If

                        SommaTotale = 0
                        For iCol As Integer = FirstCell.Col1 To LastCell.Col1
                            For iRow As Integer = FirstCell.Riga1 To LastCell.Riga1
                                SommaTotale = SommaTotale + DetCellValue(iRow, iCol)
                                If prvErrore <> ErrorType.NO_ERROR Then prvErrore = ErrorType.NO_ERROR
                            Next
                        Next
                        Result = SommaTotale

                    Else
                        prvErrore = ErrorType.TYPE_MISMATCH
                        Result = 0
                    End If
                End If
                ' ===========================================================================================
            Case "SEPOSITIVO"
                ' SePositivo(x) returns x when it is greater than 0, else 0; a non-numeric value
                ' gives 0 with TYPE_MISMATCH.
                Dim CurrStr As String, CurrValue As Object
                Expression = Expression.Remove(0, 1)
                CurrStr = get_param(Expression)
                CurrValue = Me.livello1(Me.get_token(CurrStr), CurrStr)
                If IsNumeric(CurrValue) Then
                    If CurrValue > 0 Then
                        Result = CurrValue
                    Else
                        Result = 0
                    End If
                Else
                    Result = 0
                    prvErrore = ErrorType.TYPE_MISMATCH
                End If
                ' ===========================================================================================
            Case "SENEGATIVO"
                ' Mirror of SePositivo: keeps values below 0, else 0.
                Dim CurrStr As String, CurrValue As Object
                Expression = Expression.Remove(0, 1)
                CurrStr = get_param(Expression)
                CurrValue = Me.livello1(Me.get_token(CurrStr), CurrStr)
                If IsNumeric(CurrValue) Then
                    If CurrValue < 0 Then
                        Result = CurrValue
                    Else
                        Result = 0
                    End If
                Else
                    Result = 0
                    prvErrore = ErrorType.TYPE_MISMATCH
                End If
                ' ===========================================================================================
            Case "CONCATENA"
                ' Joins exactly two evaluated arguments as text, e.g. Concatena('ab';'cd') gives
                ' 'abcd'; another count sets TYPE_MISMATCH.
                Dim myParams(1) As String, curr_param As String, NumParametri As Integer
                Dim UseBilancioRettificato As Boolean = True

                'Concatena due stringhe di caratteri
                ' Valore = Concatena('Testo1';'Testo2')

                Expression = Expression.Remove(0, 1)
                NumParametri = 0
                curr_param = Me.get_param(Expression)
                Do Until curr_param = ""
                    myParams(NumParametri) = Me.livello1(Me.get_token(curr_param), curr_param)
                    NumParametri = NumParametri + 1
                    If Expression.Length > 0 AndAlso Expression.Chars(0) = ";" Then
                        Expression = Expression.Remove(0, 1)
                        curr_param = Me.get_param(Expression)
                    Else
                        curr_param = Me.get_param(Expression)
                    End If
                Loop
                Expression = Expression.Remove(0, 1)
                If NumParametri = 2 Then
                    Result = myParams(0) & myParams(1)
                Else
                    prvErrore = ErrorType.TYPE_MISMATCH
                End If
                ' ===========================================================================================
            Case "FORMAT"
                ' Applies a VB format string: a first argument that IsNumeric accepts is converted
                ' to Decimal first, so numeric format codes apply to it, and other text is
                ' formatted unchanged. Any count other than two sets TYPE_MISMATCH.
                Dim myParams(1) As String, curr_param As String, NumParametri As Integer
                Dim UseBilancioRettificato As Boolean = True

                'Formatta un valore numerico secondo il formato specificato come  
                ' secondo argomento. Il formato da utilizzare dovrà essere simile al 
                ' formato gestito da Visual Basic. 
                '
                Expression = Expression.Remove(0, 1)
                NumParametri = 0
                curr_param = Me.get_param(Expression)
                Do Until curr_param = ""
                    myParams(NumParametri) = Me.livello1(Me.get_token(curr_param), curr_param)
                    NumParametri = NumParametri + 1
                    If Expression.Length > 0 AndAlso Expression.Chars(0) = ";" Then
                        Expression = Expression.Remove(0, 1)
                        curr_param = Me.get_param(Expression)
                    Else
                        curr_param = Me.get_param(Expression)
                    End If
                Loop
                Expression = Expression.Remove(0, 1)
                If NumParametri = 2 Then
                    If IsNumeric(myParams(0)) Then
                        Result = Format(CDec(myParams(0)), myParams(1))
                    Else
                        Result = Format(myParams(0), myParams(1))
                    End If
                Else
                    prvErrore = ErrorType.TYPE_MISMATCH
                End If
                ' ===========================================================================================
            Case "DATIESTERNI"
                ' DatiEsterni(Colonna;Filtro) or DatiEsterni(CodDefinizione;Colonna;Filtro)
                ' returns Colonna from the first external-data row matching the filter; the
                ' definition defaults to TesteTabelle.CodiceEsterno.
                Dim Filtro As String, CodDefinizione As String, Colonna As String, SQLCmdText As String
                Dim OggettoDatiEsterni As OggettoDatoExtra, CurrentDR As DataRow
                Dim myParamsList As New ArrayList(), CurrParamsValue(2) As Object, myTempData As TempData
                Dim curr_param As String, NumParametri As Integer

                ' DatiEsterni(NomeColonna;Filtro)
                ' DatiEsterni(CodDefinizione;NomeColonna;Filtro)
                Expression = Expression.Remove(0, 1)
                NumParametri = 0
                curr_param = Me.get_param(Expression)
                Do Until curr_param = ""
                    myParamsList.Add(Me.livello1(Me.get_token(curr_param), curr_param))
                    NumParametri = NumParametri + 1
                    If Expression.Length > 0 AndAlso Expression.Chars(0) = ";" Then
                        Expression = Expression.Remove(0, 1)
                        curr_param = Me.get_param(Expression)
                    Else
                        curr_param = Me.get_param(Expression)
                    End If
                Loop
                Expression = Expression.Remove(0, 1)

                Select Case NumParametri
                    Case 2
                        CodDefinizione = Me.DefaultParameters("TesteTabelle.CodiceEsterno")
                        Colonna = myParamsList(0)
                        ' CostruisciFiltro turns the filter text into a DataTable expression.
                        Filtro = CostruisciFiltro(myParamsList(1))
                    Case 3
                        CodDefinizione = myParamsList(0)
                        Colonna = myParamsList(1)
                        Filtro = CostruisciFiltro(myParamsList(2))
                    Case Else
                        Result = 0
                        prvErrore = ErrorType.TYPE_MISMATCH
                        Return Result
                End Select

                OggettoDatiEsterni.CodiceBilancio = Me.DefaultParameters("BilanciTeste.Codice")

                Me.prvDatiEsterniPerBilancio.Param(0) = OggettoDatiEsterni.CodiceBilancio
                Me.prvDatiEsterniPerBilancio.WhereString = "CodTabella='" & EscapeSql(CodDefinizione) & "'"
                Dim CurrDTSource As DataTable
                ' Each definition's data is queried once: CreaSQLTabellaTemp builds one column per
                ' listed column name, TempData runs it, and the DataTable is kept in TempDTColl.
                If TempDTColl.Contains(CodDefinizione) Then
                    CurrDTSource = TempDTColl(CodDefinizione)
                Else
                    SQLCmdText = CreaSQLTabellaTemp(CodDefinizione, Me.prvDatiEsterniPerBilancio.LeggiElencoColonne(OggettoDatiEsterni.CodiceBilancio))
                    myTempData = New TempData(prvAppEnv.EnvConnLocal.Conn, "DatiEsterniTemp")
                    myTempData.FromString = SQLCmdText
                    myTempData.GetTable()
                    CurrDTSource = myTempData.GetDataTable
                    TempDTColl.Add(CodDefinizione, CurrDTSource)
                End If

                ' Only a column known in Attributi is read; an unknown column leaves the result
                ' unset without an error, and no matching row sets OBJECT_NOT_FOUND.
                If Me.GetAndCacheRows(Me.prvAttributi, "CodInterno='" & EscapeSql(Colonna) & "'", CurrentDR) Then
                    Dim CurrRows() As DataRow = CurrDTSource.Select(Filtro)
                    If CurrRows.Length > 0 Then
                        Result = CurrRows(0).Item(Colonna)
                    Else
                        prvErrore = ErrorType.OBJECT_NOT_FOUND
                    End If
                End If
                ' ===========================================================================================
            Case "SOMMADATIESTERNI"
                ' Sums a numeric external-data column over the rows matching the filter, with the
                ' same argument forms as DatiEsterni.
                Dim Filtro As String, CodDefinizione As String, Colonna As String, SQLCmdText As String
                Dim OggettoDatiEsterni As OggettoDatoExtra, NumParametri As Integer, CurrentDR As DataRow
                Dim curr_param As String, myParamsList As New ArrayList(), myTempData As TempData

                ' Formato della funzione
                '    SommaDatiEsterni(CodDefinizione;NomeColonna;Filtro)
                '    SommaDatiEsterni(NomeColonna;Filtro)

                Expression = Expression.Remove(0, 1)
                NumParametri = 0
                curr_param = Me.get_param(Expression)
                Do Until curr_param = ""
                    myParamsList.Add(Me.livello1(Me.get_token(curr_param), curr_param))
                    NumParametri = NumParametri + 1
                    If Expression.Length > 0 AndAlso Expression.Chars(0) = ";" Then
                        Expression = Expression.Remove(0, 1)
                        curr_param = Me.get_param(Expression)
                    Else
                        curr_param = Me.get_param(Expression)
                    End If
                Loop
                Expression = Expression.Remove(0, 1)
                Select Case NumParametri
                    Case 2
                        CodDefinizione = Me.DefaultParameters("TesteTabelle.CodiceEsterno")
                        Colonna = myParamsList(0)
                        Filtro = CostruisciFiltro(myParamsList(1))
                    Case 3
                        CodDefinizione = myParamsList(0)
                        Colonna = myParamsList(1)
                        Filtro = CostruisciFiltro(myParamsList(2))
                    Case Else
                        Result = 0
                        prvErrore = ErrorType.TYPE_MISMATCH
                        Return Result
                End Select

                OggettoDatiEsterni.CodiceBilancio = Me.DefaultParameters("BilanciTeste.Codice")

                Me.prvDatiEsterniPerBilancio.Param(0) = OggettoDatiEsterni.CodiceBilancio
                Me.prvDatiEsterniPerBilancio.FieldsNameList = "Colonna"
                Me.prvDatiEsterniPerBilancio.WhereString = "CodTabella='" & EscapeSql(CodDefinizione) & "'"
                ' Loads the external-data definitions linked to the current balance; each one
                ' gives one query below.
                Me.prvBilanciDatiEsterni.WhereString = "BilancioID=" & OggettoDatiEsterni.CodiceBilancio
                Me.prvBilanciDatiEsterni.GetTable()
                Dim CurrDTSource As DataTable
                ' Si ricavano i dati esterni applicati al bilancio, raccolti in un'unica
                ' tabella che viene poi filtrata e sommata
                If TempDTColl.Contains(CodDefinizione) Then
                    CurrDTSource = TempDTColl(CodDefinizione)
                Else
                    myTempData = New TempData(prvAppEnv.EnvConnLocal.Conn, "DatiEsterniTemp")
                    ' Every per-definition query fills the same TempData, so their rows end up
                    ' combined in one DataTable before summing.
                    For Each CurrRow As DataRow In Me.prvBilanciDatiEsterni.GetDataTable.Rows
                        SQLCmdText = CreaSQLTabellaTempPerDefinizione(CodDefinizione, Me.prvDatiEsterniPerBilancio.LeggiElencoColonne(OggettoDatiEsterni.CodiceBilancio), CurrRow("DatiEsterniID"))
                        myTempData.FromString = SQLCmdText
                        myTempData.GetTable(False)
                    Next
                    CurrDTSource = myTempData.GetDataTable
                    TempDTColl.Add(CodDefinizione, CurrDTSource)
                End If

                If Me.GetAndCacheRows(Me.prvAttributi, "CodInterno='" & EscapeSql(Colonna) & "'", CurrentDR) Then
                    ' Only attribute type 1 is summed; types 10 and 20 give 0 with TYPE_MISMATCH,
                    ' and any other type leaves the result unset.
                    Select Case CurrentDR("Tipo")
                        Case 1
                            Result = CurrDTSource.Compute("SUM(" & Colonna & ")", Filtro)
                            If Result Is Nothing Or Result Is DBNull.Value Then Result = 0D
                        Case 10
                            ' Numero Decimale 
                            Result = 0
                            prvErrore = ErrorType.TYPE_MISMATCH
                        Case 20
                            ' Data
                            Result = 0
                            prvErrore = ErrorType.TYPE_MISMATCH
                    End Select
                End If
            Case Else
                prvErrore = ErrorType.FUNCTION_NOT_AVAIBLE
        End Select
        Return Result
    End Function
    ''' <summary>
    ''' Finds the row with KeyValues among the rows already loaded and queries the database only on
    ''' a miss. The query joins the key fields with '=?' placeholders, e.g. BilancioID, Conto,
    ''' Sottoconto give 'BilancioID=? And Conto=? And Sottoconto=?'; with LoadAll only the first
    ''' field is used, loading the whole group sharing that value. Placeholder values are set in key
    ''' order, and after GetTable(False) a seek positions the table before True is returned.
    ''' </summary>
    Protected Function GetAndCacheRows(ByRef Table As AppDbTable, ByRef KeyValues As Object(), ByRef KeyFields As String(), ByVal LoadAll As Boolean) As Boolean
        Dim i As Integer, WhereString As String
        ' The query runs when the table is empty or when no current row is found after the seek.
        If Table.RecordCount > 0 Then Table.SeekRow(KeyValues)
        If Table.GetCurrentRow Is Nothing Or Table.RecordCount = 0 Then
            If LoadAll Then
                WhereString = KeyFields(0) & "=?"
            Else
                WhereString = Join(KeyFields, "=? And ")
                WhereString = WhereString & "=?"
            End If
            Table.WhereString = WhereString
            For i = 0 To KeyFields.Length - 1
                Table.Param(i) = KeyValues(i)
            Next
            If Table.GetTable(False) > 0 Then
                Table.SeekRow(KeyValues)
                Return True
            Else
                Return False
            End If
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Default overload: every key field goes into the query.
    ''' </summary>
    Protected Function GetAndCacheRows(ByRef Table As AppDbTable, ByRef KeyValues As Object(), ByRef KeyFields As String()) As Boolean
        Return Me.GetAndCacheRows(Table, KeyValues, KeyFields, False)
    End Function
    ''' <summary>
    ''' Filter-text form: the filter is first applied to the cached rows with SelectRow and sent to
    ''' the database only when nothing cached matches; CurrentRow gets the first match, or Nothing
    ''' when the database returns no rows.
    ''' </summary>
    Protected Function GetAndCacheRows(ByRef Table As AppDbTable, ByRef WhereString As String, ByRef CurrentRow As DataRow) As Boolean
        Dim DRs() As DataRow

        If Table.RecordCount > 0 Then DRs = Table.SelectRow(WhereString)
        If DRs Is Nothing OrElse (DRs.Length = 0 Or Table.RecordCount = 0) Then
            Table.WhereString = WhereString
            If Table.GetTable(False) > 0 Then
                DRs = Table.SelectRow(WhereString)
                CurrentRow = DRs(0)
                Return True
            Else
                CurrentRow = Nothing
                Return False
            End If
        Else
            CurrentRow = DRs(0)
            Return True
        End If
    End Function
    ''' <summary>
    ''' Like the three-argument form, but the cache is filtered with WhereString while the database
    ''' query uses DBWhereString, so the two can differ, as in EXTRA where only the query restricts
    ''' the balance.
    ''' </summary>
    Protected Function GetAndCacheRows(ByRef Table As AppDbTable, ByRef WhereString As String, ByRef DBWhereString As String, ByRef CurrentRow As DataRow) As Boolean
        Dim DRs() As DataRow

        If Table.RecordCount > 0 Then DRs = Table.SelectRow(WhereString)
        If DRs Is Nothing OrElse (DRs.Length = 0 Or Table.RecordCount = 0) Then
            Table.WhereString = DBWhereString
            If Table.GetTable(False) > 0 Then
                DRs = Table.SelectRow(WhereString)
                CurrentRow = DRs(0)
                Return True
            Else
                CurrentRow = Nothing
                Return False
            End If
        Else
            CurrentRow = DRs(0)
            Return True
        End If
    End Function

    ''' <summary>
    ''' Records an error in the same field that Analizza reports through Errore.
    ''' </summary>
    Public Sub SetError(ByVal ErrorType As ErrorType)
        prvErrore = ErrorType
    End Sub
    ''' <summary>
    ''' Resets the error and empties the rows cached in the three cell tables, so later cell lookups
    ''' query again; other tables and TempCellValue keep their contents.
    ''' </summary>
    Public Sub ClearCache()
        prvErrore = ErrorType.NO_ERROR
        If Not Me.prvTabelleCelle Is Nothing Then
            Me.prvTabelleCelle.GetDataTable.Rows.Clear()
            Me.prvTabelleCelle.GetDataTable.AcceptChanges()
        End If
        If Not Me.prvTabelleCelleContNum Is Nothing Then
            Me.prvTabelleCelleContNum.GetDataTable.Rows.Clear()
            Me.prvTabelleCelleContNum.GetDataTable.AcceptChanges()
        End If
        If Not Me.prvTabelleCelleForm Is Nothing Then
            Me.prvTabelleCelleForm.GetDataTable.Rows.Clear()
            Me.prvTabelleCelleForm.GetDataTable.AcceptChanges()
        End If
    End Sub

    ''' <summary>
    ''' Returns True when an equal entry is already being evaluated. Entries are boxed structures
    ''' and ArrayList.Contains uses Equals, which for structures compares type and every field, so
    ''' the same cell pushed twice in one chain is found although the boxes differ.
    ''' </summary>
    Protected Function CheckAndPush(ByRef Current As Object) As Boolean
        If Me.prvObjectStack.Contains(Current) Then
            Return True
        Else
            Me.prvObjectStack.Add(Current)
            Return False
        End If
    End Function
    ''' <summary>
    ''' Removes the most recent entry; callers call it only after a CheckAndPush that returned
    ''' False, so pushes and pops pair up.
    ''' </summary>
    Protected Sub Pop()
        Me.prvObjectStack.RemoveAt(Me.prvObjectStack.Count - 1)
    End Sub
#End Region

    ''' <summary>
    ''' Splits a single-cell reference into column number, row number and $ flags, and expects text
    ''' that IsSingleCell accepts. Columns count in base 26 with A = 1: 'AB12' gives column 2 + 1×26
    ''' = 28 and row 12, and '$AB$12' gives the same numbers with both flags set.
    ''' </summary>
    Protected Function DetCellRif(ByRef str As String, ByRef RowNum As Integer, ByRef ColNum As Integer, ByRef RowFixed As Boolean, ByRef ColFixed As Boolean) As ErrorType
        Dim i As Integer, j As Integer, temp As Char
        'Avendo a disposizione una cella, ricava l'indice di colonna (ColNum) e 
        ' l'indice di riga (RowNum). 
        ' Es. I20 --> Ind_Col I, Ind_Riga = 20 
        Dim num As Integer
        ColFixed = False : RowFixed = False
        ColNum = 0
        temp = str.Chars(0)     ' Verifica se la colonna è riportata $A
        If temp.Equals("$"c) Then
            ' i and j both move past the leading $; j marks where the letters begin.
            i = i + 1
            j = j + 1
            ColFixed = True
        End If
        Do
            ' The first letter is stepped over without a test, and the loop stops with i on the
            ' first non-letter.
            i = i + 1
        Loop While Char.IsLetter(str.Chars(i))
        ''''''''''''''''''''''''''''''''''''''''''''''
        'Ottiene l'indice di colonna
        For num = j To i - 1
            ' The letter at i-1-num+j is read from the right, so the last letter has weight 1 and
            ' each letter to its left 26 times more.
            ColNum = ColNum + (26 ^ (num - j)) * (Asc(UCase(str.Chars(i - 1 - num + j))) - 64)
        Next num
        ''''''''''''''''''''''''''''''''''''''''''''''
        temp = str.Chars(i)
        ' A $ before the digits marks the row fixed and is skipped; the rest of the text is
        ' converted to the row number.
        If temp.Equals("$"c) Then
            i = i + 1 : RowFixed = True
        End If
        'Ottiene l'indice di riga 
        RowNum = str.Substring(i)
    End Function
    ''' <summary>
    ''' Accepts an optional $, at least one letter, an optional $ and at least one digit reaching
    ''' the end: 'A1', '$A1', 'A$1', '$AB$12' pass, while 'A', '1A', 'A1B' and anything containing
    ''' ':' fail.
    ''' </summary>
    Private Function IsSingleCell(ByRef str As String) As Boolean
        Dim i As Integer, ind_valnumcol As Integer, temp As Char
        If str Is Nothing OrElse str.Equals("") OrElse str.IndexOf(":"c) >= 0 Then Return False
        temp = str.Chars(0)     ' Verifica se la colonna è riportata $A
        If temp.Equals("$"c) Then
            i = i + 1
            ind_valnumcol = 1   ' Il confronto e l'algoritmo richiedono un boundary
        End If
        While i < str.Length AndAlso (Char.IsLetter(str.Chars(i)) And Not str.Chars(i).Equals("$"c))
            i = i + 1
        End While
        ' No letters after the optional $ means no column part, e.g. '$12'.
        If i <= ind_valnumcol Then Return False
        ' ===========================================================
        ' Qui siamo arrivati dove la parte carattere cessa di esistere
        ' Adesso verifichiamo la presenza di un carattere numerico
        If i < str.Length AndAlso str.Chars(i).Equals("$"c) Then i = i + 1
        ind_valnumcol = i
        While i < str.Length AndAlso Char.IsDigit(str.Chars(i))
            i = i + 1
        End While
        ' At least one digit must follow the letters, and the digits must run to the end of the
        ' text.
        If ind_valnumcol < i And i = str.Length Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Splits at the first ':' and requires both sides to be single cells: 'A1:B3' passes, 'A1:B'
    ''' and 'A1:B3:C4' fail.
    ''' </summary>
    Private Function IsCellRegion(ByRef str As String) As Boolean
        If Not str Is Nothing AndAlso str.IndexOf(":"c) >= 0 Then
            Dim CellPosSepa As Integer = str.IndexOf(":"c)
            If IsSingleCell(str.Substring(0, CellPosSepa)) And IsSingleCell(str.Substring(CellPosSepa + 1)) Then Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns a cell's value in the table named by TabelleCelle.Codice: a formula cell is
    ''' evaluated with livello1 and cached in TempCellValue, a numeric cell returns Valore1 or
    ''' Valore2, a cell that exists with neither sets TYPE_MISMATCH and returns no value, and a cell
    ''' not found at all gives 0. livello6 calls it for cell tokens and the range sums call it per
    ''' cell.
    ''' </summary>
    Public Overridable Function DetCellValue(ByVal RowPos As Integer, ByVal ColPos As Integer) As Object
        Dim CurrParams(2) As Object, CurrKeyParams(3) As Object, CurrCellParams(2) As Object, Currstr As String
        Dim CurrentObject As OggettoCella

        CurrentObject.CodiceTabella = Me.DefaultParameters("TabelleCelle.Codice")
        CurrentObject.Riga = RowPos
        CurrentObject.Colonna = ColPos
        ' Same cycle check as CELLA; on a cycle no value is assigned, so Nothing is returned.
        If Me.CheckAndPush(CurrentObject) Then
            prvErrore = ErrorType.CYCLICAL_FORMULA
        Else
            CurrKeyParams(0) = Me.DefaultParameters("TabelleCelle.Codice")
            CurrKeyParams(1) = RowPos
            CurrKeyParams(2) = ColPos
            CurrKeyParams(3) = 1
            If Me.GetAndCacheRows(Me.prvTabelleCelleForm, CurrKeyParams, Split(Me.prvTabelleCelleForm.KeyFieldsList, ",")) = False Then
                CurrParams(0) = Me.DefaultParameters("TabelleCelle.Codice")
                CurrParams(1) = RowPos
                CurrParams(2) = ColPos
                If Me.GetAndCacheRows(Me.prvTabelleCelleContNum, CurrParams, Split(Me.prvTabelleCelleContNum.KeyFieldsList, ",")) = True Then
                    Select Case Me.prvTipoImporto
                        Case TipiImporto.PRIMA_DIVISA
                            DetCellValue = Me.prvTabelleCelleContNum("Valore1")
                        Case TipiImporto.SECONDA_DIVISA
                            DetCellValue = Me.prvTabelleCelleContNum("Valore2")
                    End Select
                Else
                    CurrCellParams(0) = Me.DefaultParameters("TabelleCelle.Codice")
                    CurrCellParams(1) = RowPos
                    CurrCellParams(2) = ColPos
                    If Me.GetAndCacheRows(Me.prvTabelleCelle, CurrCellParams, Split(Me.prvTabelleCelle.KeyFieldsList, ",")) = True Then
                        prvErrore = ErrorType.TYPE_MISMATCH
                    Else
                        DetCellValue = 0
                    End If
                End If
            Else
                ' The cache is consulted only after the formula row lookup succeeds, so only
                ' formula cells use TempCellValue.
                If Me.TempCellValue.Contains(CType(RowPos, String) & "_" & ColPos & "_" & CInt(Me.prvTipoImporto)) Then
                    DetCellValue = Me.TempCellValue(CType(RowPos, String) & "_" & ColPos & "_" & CInt(Me.prvTipoImporto))
                Else
                    Currstr = Me.prvTabelleCelleForm("Formula")
                    DetCellValue = Me.livello1(Me.get_token(Currstr), Currstr)
                    ' A formula that meets missing data yields 0 while OBJECT_NOT_FOUND stays in
                    ' Errore; the value is cached whatever error was set.
                    If prvErrore = ErrorType.OBJECT_NOT_FOUND Then DetCellValue = 0
                    Me.TempCellValue.Add(CType(RowPos, String) & "_" & ColPos & "_" & CInt(Me.prvTipoImporto), DetCellValue)
                End If
            End If
            Me.Pop()
        End If

    End Function
    ''' <summary>
    ''' Both corners go through DetCellRif, e.g. 'A1:B3' gives rows 1 and 3 and columns 1 and 2; the
    ''' corners keep the order written.
    ''' </summary>
    Private Function DetCellRegion(ByRef str As String) As RegioneCelle
        Dim Regione As RegioneCelle, cel_sep As Integer

        cel_sep = str.IndexOf(":"c)
        DetCellRif(str.Substring(0, cel_sep), Regione.Riga1, Regione.Col1, Regione.Riga1Fixed, Regione.Col1Fixed)
        DetCellRif(str.Substring(cel_sep + 1), Regione.Riga2, Regione.Col2, Regione.Riga2Fixed, Regione.Col2Fixed)
        Return Regione
    End Function
    ''' <summary>
    ''' Shifts only the parts of the reference not marked with $.
    ''' </summary>
    Protected Function CellRifAdd(ByRef CellRif As String, ByVal AddRow As Integer, ByVal AddCol As Integer) As String
        Return Me.CellRifAdd(CellRif, AddRow, AddCol, False)
    End Function
    ''' <summary>
    ''' Moves a reference by AddRow rows and AddCol columns; $-marked parts stay unless ChangeFixed
    ''' is True, and the markers are written back. '$A1' moved by 1 row and 1 column gives '$A2',
    ''' and 'B2' moved by -1 rows and 2 columns gives 'D1'.
    ''' </summary>
    Protected Function CellRifAdd(ByRef CellRif As String, ByVal AddRow As Integer, ByVal AddCol As Integer, ByRef ChangeFixed As Boolean) As String
        Dim ColFixed As Boolean, RowFixed As Boolean, RowNum As Integer, ColNum As Integer
        Call DetCellRif(CellRif, RowNum, ColNum, RowFixed, ColFixed)
        If Not (ChangeFixed = False And ColFixed = True) Then ColNum = ColNum + AddCol
        If Not (ChangeFixed = False And RowFixed = True) Then RowNum = RowNum + AddRow
        Return IIf(ColFixed, "$", "") & CalcColLabelFromNumber(ColNum) & IIf(RowFixed, "$", "") & RowNum.ToString
    End Function
    ''' <summary>
    ''' Inverse of DetCellRif's column numbering: each step subtracts 1 and takes the remainder mod
    ''' 26, so 28 gives 27 mod 26 = 1, 'B', then Fix(27/26) - 1 = 0, 'A', result 'AB'; 26 gives 'Z'.
    ''' </summary>
    Protected Function CalcColLabelFromNumber(ByVal Number As Integer) As String
        Number = Number - 1
        Dim IndiceLetter As Integer
        Do
            IndiceLetter = Number Mod 26
            CalcColLabelFromNumber = Chr(IndiceLetter + 65) & CalcColLabelFromNumber
            Number = Fix(Number / 26) - 1
        Loop While Number >= 0
    End Function
#Region "Shared Functions"

#Region "===> Validators"
    ' Filtro dei bilanci per ambito e consolidamento
    Public Shared Function DeterminaFiltroBilancio(ByVal Ambito As Integer, ByVal PerConsolidare As String, ByVal CodHolding As Object) As String
        ' Ambito 0 also matches a null Ambito and PerConsolidare 'F' also matches null; any other
        ' PerConsolidare value requires 'T' and a CodHolding that is null when DBNull is passed,
        ' or equal to it. Ambito 2, 'T', 5 gives 'Ambito = 2 AND PerConsolidare = 'T' AND
        ' CodHolding = 5'.
        If Ambito = 0 Then
            If PerConsolidare = "F" Then
                Return "(Ambito = 0 OR Ambito IS NULL) AND (PerConsolidare = 'F' OR PerConsolidare IS NULL)"
            ElseIf CodHolding Is DBNull.Value Then
                Return "Ambito = 0 AND PerConsolidare = 'T' AND CodHolding IS NULL"
            Else
                Return "Ambito = 0 AND PerConsolidare = 'T' AND CodHolding = " & CodHolding
            End If
        Else
            If PerConsolidare = "F" Then
                Return "Ambito = " & Ambito & " AND (PerConsolidare = 'F' OR PerConsolidare IS NULL)"
            ElseIf CodHolding Is DBNull.Value Then
                Return "Ambito = " & Ambito & " AND PerConsolidare = 'T' AND CodHolding IS NULL"
            Else
                Return "Ambito = " & Ambito & " AND PerConsolidare = 'T' AND CodHolding = " & CodHolding
            End If
        End If
    End Function
#End Region

#End Region

#Region "Private Functions"
    ''' <summary>
    ''' Builds a query that pivots one table code's external data into one row per PosRiga with a
    ''' column per name in Campi, each a correlated subquery restricted to definition
    ''' CodDefinizione. If Importo has attribute type 1 and Nome type 10, Campi 'Importo,Nome' gives
    ''' 'SELECT DISTINCT PosRiga,(SELECT Valore ...) AS Importo,(SELECT Testo ...) AS Nome FROM
    ''' DatiEsterni DE ...'.
    ''' </summary>
    Private Function CreaSQLTabellaTempPerDefinizione(ByVal CodiceTabella As String, ByRef Campi As String, ByVal CodDefinizione As Integer) As String
        Dim SQLCmdText As String = "", CurrentDataRow As DataRow, CampiList() As String, CampiSelect As String
        Dim Campo As String, I As Integer
        CampiList = Campi.Split(New Char() {","c})
        SQLCmdText = "SELECT DISTINCT PosRiga,"
        For I = 0 To CampiList.Length - 1
            Campo = CampiList(I)
            ' Names not found in Attributi get no column.
            If Me.GetAndCacheRows(Me.prvAttributi, "CodInterno='" & Campo & "'", CurrentDataRow) Then
                CampiSelect = ""
                Select Case CurrentDataRow("Tipo")
                    Case 1
                        CampiSelect = "SELECT Valore "
                    Case 10, 20
                        CampiSelect = "SELECT Testo "
                End Select
                CampiSelect = CampiSelect & "FROM DatiEsterni _DE WHERE Colonna='" & Campo & "' AND _DE.CodDefinizione=" & CodDefinizione & " AND CodTabella='" & EscapeSql(CodiceTabella) & "' AND PosRiga=DE.PosRiga"
                SQLCmdText = SQLCmdText & "(" & CampiSelect & ") AS " & Campo & ","
            End If
        Next I
        ' TrimEnd drops the comma after the last column; the outer rows come from every definition
        ' linked to the current balance.
        Return SQLCmdText.TrimEnd(New Char() {","c}) & " FROM DatiEsterni DE INNER JOIN BilanciDatiEsterni BDE ON DE.CodDefinizione=BDE.DatiEsterniID WHERE BDE.BilancioID=" & Me.DefaultParameters("BilanciTeste.Codice") & " AND CodTabella='" & EscapeSql(CodiceTabella) & "'"
    End Function
    ''' <summary>
    ''' Same pivot as CreaSQLTabellaTempPerDefinizione, but each subquery covers every definition
    ''' linked to the current balance instead of one.
    ''' </summary>
    Private Function CreaSQLTabellaTemp(ByVal CodiceTabella As String, ByRef Campi As String) As String
        Dim SQLCmdText As String = "", CurrentDataRow As DataRow, CampiList() As String, CampiSelect As String
        Dim Campo As String, I As Integer
        CampiList = Campi.Split(New Char() {","c})
        SQLCmdText = "SELECT DISTINCT PosRiga,"
        For I = 0 To CampiList.Length - 1
            Campo = CampiList(I)
            If Me.GetAndCacheRows(Me.prvAttributi, "CodInterno='" & Campo & "'", CurrentDataRow) Then
                CampiSelect = ""
                Select Case CurrentDataRow("Tipo")
                    Case 1
                        CampiSelect = "SELECT Valore "
                    Case 10, 20
                        CampiSelect = "SELECT Testo "
                End Select
                CampiSelect = CampiSelect & "FROM DatiEsterni _DE INNER JOIN BilanciDatiEsterni _BDE ON _DE.CodDefinizione=_BDE.DatiEsterniID WHERE Colonna='" & Campo & "' AND _BDE.BilancioID=" & Me.DefaultParameters("BilanciTeste.Codice") & " AND CodTabella='" & EscapeSql(CodiceTabella) & "' AND PosRiga=DE.PosRiga"
                SQLCmdText = SQLCmdText & "(" & CampiSelect & ") AS " & Campo & ","
            End If
        Next I
        Return SQLCmdText.TrimEnd(New Char() {","c}) & " FROM DatiEsterni DE INNER JOIN BilanciDatiEsterni BDE ON DE.CodDefinizione=BDE.DatiEsterniID WHERE BDE.BilancioID=" & Me.DefaultParameters("BilanciTeste.Codice") & " AND CodTabella='" & EscapeSql(CodiceTabella) & "'"
    End Function

    ''' <summary>
    ''' Translates the formula filter syntax into a DataTable expression: ',' becomes AND, '§'
    ''' becomes LIKE and double quotes become single quotes, so Zona="N",Cod§"A%" becomes Zona='N'
    ''' AND Cod LIKE 'A%'. Nothing or empty gives "", which DataTable Select and Compute treat as no
    ''' filter.
    ''' </summary>
    Protected Function CostruisciFiltro(ByVal DatiFiltro As String) As String
        If Not DatiFiltro Is Nothing AndAlso DatiFiltro.Length > 0 Then
            DatiFiltro = DatiFiltro.Replace(",", " AND ")
            DatiFiltro = DatiFiltro.Replace("§", " LIKE ")
            DatiFiltro = DatiFiltro.Replace("""", "'")
        Else
            DatiFiltro = ""
        End If
        Return DatiFiltro
    End Function

    ' Raddoppia gli apici di un valore testuale da inserire tra apici in un filtro
    Private Shared Function EscapeSql(ByVal Value As String) As String
        ' O'Neil becomes O''Neil, which a quoted SQL or DataTable literal reads back as O'Neil;
        ' Nothing is returned unchanged.
        If Value Is Nothing Then Return Value
        Return Value.Replace("'", "''")
    End Function

    ' Converte un valore numerico nel letterale da inserire in un filtro
    Private Shared Function NumeroSql(ByVal Value As String) As String
        ' Parses with the current culture and prints with the invariant one, e.g. '3,5' under an
        ' Italian culture becomes '3.5'; text that is not a number makes CDec throw.
        Return CDec(Value).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function
#End Region

#Region "Public functions"
    ''' <summary>
    ''' Drops the cached formula results of one cell for both amount types, keys ending '_1' and
    ''' '_2', so its next DetCellValue evaluates the formula again; nothing is removed unless the
    ''' first-currency entry exists.
    ''' </summary>
    Public Sub PopTempCellValue(ByVal RowPos As Integer, ByVal ColPos As Integer)
        If Me.TempCellValue.Contains(CType(RowPos, String) & "_" & ColPos & "_1") Then
            Me.TempCellValue.Remove(CType(RowPos, String) & "_" & ColPos & "_1")
            Me.TempCellValue.Remove(CType(RowPos, String) & "_" & ColPos & "_2")
        End If
    End Sub
#End Region


End Class
