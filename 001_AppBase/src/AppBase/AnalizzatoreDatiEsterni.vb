' Expands an import formula found in one cell into a block of grid rows filled from external data
' linked to the current balance. Analizza recognises IMPDATIESTERNI or
' IMPRAGGRUPPAMENTODATIESTERNI as the first token, keeps a detached copy of the cell in CurrCell
' and hands the expression to the base parser, which calls back into CustomFunction.
' CustomFunction parses the arguments and builds a pivot query with CreaSQLTabellaTemp,
' CreaElencoColonne and CostruisciFiltro. It runs that query into TempDT and swaps codes for
' descriptions in TrovaDescrizioni. It then writes one grid row per record into CellDataTable,
' pushes the cells and default rows below downward, and calls ReplicaFormula so that formulas
' follow the moved rows. CurrCell and TempDT are shared state set before the row-writing loop, so
' CustomFunction relies on Analizza having run first on the same instance.
Option Strict Off
Option Explicit On

Imports AppObject
Imports AppDbBaseClass
Imports AppDb

Namespace AppBase
''' <summary>
''' Formula analyser that adds the two external-data import functions to the base Analizzatore and
''' edits the caller's cell and default-row tables in place.
''' </summary>
Public Class AnalizzatoreDatiEsterni
    Inherits Analizzatore

    Private CellDataTable As DataTable   'Tabella che contiene i valori delle celle da inserire nel dataset dopo averli calcolati
    Private prvRigheDefault As DataTable  'Tabella che contiene le formule di default sulle righe che verranno personalizzate per le celle che si aggiungono al dataset delle celle
    ''' <summary>
    ''' Rows of prvRigheDefault whose Codice matches the initiator cell and whose Posizione is its
    ''' original row; the first one is cloned for every extra record row.
    ''' </summary>
    Private prvRigaDefault() As DataRow
    Private CurrCell As DataRow    'Cella del dataset da cui viene invocata la formula iniziatore del calcolo dei dati esterni
    ''' <summary>
    ''' Result of the external-data query, read column by column when filling cells and rewritten in
    ''' place by TrovaDescrizioni.
    ''' </summary>
    Private TempDT As DataTable
    Private TempDTColl As New Hashtable
    ''' <summary>
    ''' Environment kept for its connections: the local one feeds TempData, the global one feeds
    ''' AttributiValori.
    ''' </summary>
    Private _myEnv As AppEnv

    ''' <summary>
    ''' The two tables are the caller's own objects, so every row this class deletes, moves or adds
    ''' below changes them directly.
    ''' </summary>
    Public Sub New(ByRef MyEnv As AppEnv, ByRef CelleTabella As DataTable, ByRef RigaDefault As DataTable)
        MyBase.New(MyEnv)
        _myEnv = MyEnv
        CellDataTable = CelleTabella
        prvRigheDefault = RigaDefault
    End Sub

    ''' <summary>
    ''' Returns -1 without touching anything when the formula does not start with one of the two
    ''' import functions; the name check is case-insensitive because both sides are upper-cased.
    ''' </summary>
    Public Function Analizza(ByRef Cella As DataRow) As Object
        Dim Espressione As String
        Dim Tk As Token

        Espressione = Cella.Item("Formula")
        Tk = MyBase.get_token(Espressione)
        If Tk.token_type = TokenType.MATHFUNCTION AndAlso _
           (UCase(Tk.token_item) = "IMPDATIESTERNI" Or UCase(Tk.token_item) = "IMPRAGGRUPPAMENTODATIESTERNI") Then
            Espressione = Cella.Item("Formula")
            ' When Cella is a row of CellDataTable, emptying its formula here means its copy in
            ' the same-row grid counts as a free slot in the column-placement loop, and the final
            ' rewrite pass skips it.
            Cella("Formula") = ""
            ' CurrCell is a detached copy made with NewRow, so the PosRiga sign flips done later
            ' on it never reach the table itself.
            CurrCell = CellDataTable.NewRow()
            CurrCell.ItemArray = Cella.ItemArray
            Return MyBase.Analizza(Espressione)
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Handles only the two import functions. Both branches follow the same steps: read the
    ''' arguments, query, move the rows below out of the way, write one row per record, put the
    ''' moved rows back shifted, then rewrite formulas. The return value is the number of rows added
    ''' minus one.
    ''' </summary>
    Protected Overloads Overrides Function CustomFunction(ByRef curr_token As Token, ByRef Expression As String) As Object
        Select Case UCase(curr_token.token_item)
            Case "IMPDATIESTERNI"
                Dim TempParam(5) As String
                Dim i, j As Integer
                Dim CodTabella As String
                Dim CodColonne As String
                Dim OrderByCol As String
                Dim ParamSeparatore As String
                Dim CampiDescrizione As ArrayList
                Dim DE As TempData
                Dim FromString, FromField As String
                Dim CelleOnPosRiga() As DataRow
                Dim CelleOffPosRiga() As DataRow
                Dim RigheDefaultSuccessive() As DataRow
                Dim DatiEsterniGrid() As DataRow    'Griglia delle righe da associare alle celle che iniziano al di sotto della riga in cui è posizionata la cella iniziatore
                Dim CELL_COL As DataColumn
                Dim Val As String
                Dim PosFiltroSpec As Integer
                Dim TBDS As DataView
                Dim OverLoadedOffset As Integer    '0 indica il primo record restituito dalla select, 1 il secondo
                Dim RowOffSet As Integer
                Dim RigaIniziatore As Integer
                Dim RigaCorrente As DataRow
                Dim NewCell As DataRow
                Dim ColPos As Integer
                Dim CellaDefault As DataRow
                Dim DatiEsterniCellColl As Hashtable

                ' Drops the character that opens the argument list; the matching closing character
                ' is removed after parsing.
                Expression = Expression.Remove(0, 1)
                i = 0
                Val = Trim(get_param(Expression))
                ' Reads at most six arguments. Each one is evaluated by livello1 before it is
                ' stored, so TempParam holds evaluated text rather than the raw argument.
                While Not Val = "" And i <= TempParam.GetUpperBound(0)
                    TempParam(i) = MyBase.livello1(MyBase.get_token(Val), Val)
                    i = i + 1
                    If Expression.Length > 0 AndAlso Expression(0) = ";"c Then
                        Expression = Expression.Remove(0, 1)
                        Val = Trim(get_param(Expression))
                        ' An empty argument right after a ';' becomes a blank so the loop keeps
                        ' going and the arguments that follow keep their positions.
                        If Val = "" Then
                            Val = " "
                        End If
                    Else
                        Val = Trim(get_param(Expression))
                    End If
                End While
                Expression = Expression.Remove(0, 1)  'tolgo la parentesi
                Select Case i
                    ' With four arguments the table code comes from the default parameters and the
                    ' arguments shift left by one compared with the five-argument form.
                    Case 4  '6  Nei precedenti ci sono 4 parametri
                        CodTabella = DefaultParameters("TesteTabelle.CodiceEsterno")
                        CodColonne = TempParam(0)
                        ' The variable named OrderByCol receives the filter text and later becomes
                        ' the query's WhereString, not its ordering.
                        OrderByCol = CostruisciFiltro(TempParam(1))
                        If Not TempParam(2) Is Nothing Then
                            OverLoadedOffset = CType(TempParam(2), Integer)
                        Else
                            ' 9999999 acts as "no limit", since the row loop below takes the
                            ' minimum with the record count.
                            OverLoadedOffset = 9999999
                        End If
                        ' A literal '' is treated as no ordering; the value stored here becomes
                        ' the query's OrderByFieldsList.
                        If Not TempParam(3) Is Nothing AndAlso Not TempParam(3) = "''" Then
                            ParamSeparatore = TempParam(3)
                        Else
                            ParamSeparatore = ""
                        End If
                    Case 5
                        CodTabella = TempParam(0)
                        CodColonne = TempParam(1)
                        OrderByCol = CostruisciFiltro(TempParam(2))
                        If Not TempParam(3) Is Nothing Then
                            OverLoadedOffset = CType(TempParam(3), Integer)
                        Else
                            OverLoadedOffset = 9999999
                        End If
                        If Not TempParam(4) Is Nothing AndAlso Not TempParam(4) = "''" Then
                            ParamSeparatore = TempParam(4)
                        Else
                            ParamSeparatore = ""
                        End If
                    Case Else
                        ' Any other argument count sets the result to 0 and records
                        ' OBJECT_NOT_FOUND in prvErrore.
                        CustomFunction = 0
                        prvErrore = ErrorType.OBJECT_NOT_FOUND
                End Select

                ' Restricts the external-data definitions to the current balance and, through the
                ' filter, to the chosen table code, doubling single quotes inside the SQL literal.
                prvDatiEsterniPerBilancio.Param(0) = DefaultParameters("BilanciTeste.Codice")
                prvDatiEsterniPerBilancio.WhereString = "CodTabella='" & Replace(CodTabella, "'", "''") & "'"

                prvDatiEsterniPerBilancio.GetTable(True)

                ' A table with no definitions for this balance stops the expansion with
                ' NoDataAvailableException before any cell is changed.
                If prvDatiEsterniPerBilancio.GetDataTable.Rows.Count = 0 Then
                    Throw New NoDataAvailableException
                End If
                ' The column names come from the balance's definitions and become the pivoted
                ' columns of the query text; CreaElencoColonne also fills CampiDescrizione with
                ' the columns marked DESCR.
                FromString = CreaSQLTabellaTemp(CodTabella, prvDatiEsterniPerBilancio.LeggiElencoColonne(DefaultParameters("BilanciTeste.Codice")))
                FromField = CreaElencoColonne(CodColonne, CampiDescrizione)

                DE = New TempData(_myEnv.EnvConnLocal.Conn, "DatiEsterniTemp")
                DE.FromString = FromString
                DE.FieldsNameList = FromField
                DE.WhereString = OrderByCol
                DE.OrderByFieldsList = ParamSeparatore
                DE.GetTable()
                TempDT = DE.GetDataTable

                ' Must run after TempDT is loaded, because it overwrites the code values in TempDT
                ' with their descriptions.
                TrovaDescrizioni(CampiDescrizione)

                ' Number of decimal places used to scale Decimal values. For example, with
                ' NumeroDecimali 2, a stored 12345 is written as 123.45. Without the parameter the
                ' divisor is 10^0 = 1.
                PosFiltroSpec = CInt(IIf(DefaultParameters.Contains("NumeroDecimali"), DefaultParameters("NumeroDecimali"), 0))

                TBDS = New DataView(TempDT)

                RigaIniziatore = CInt(CurrCell("PosRiga"))
                ' Cells on the initiator's row, ordered by column, become the template that is
                ' copied once for every record.
                CelleOnPosRiga = CellDataTable.Select("PosRiga=" & CurrCell.Item("PosRiga"), "PosCol")
                CelleOffPosRiga = CellDataTable.Select("PosRiga>" & CurrCell.Item("PosRiga"))
                For Each CellaDefault In CelleOffPosRiga
                    ' Cells below the initiator get a negative PosRiga, so the new rows written at
                    ' original row + offset never clash with them and they can still be found
                    ' after the loop for the final shift.
                    CellaDefault("PosRiga") = -CellaDefault("PosRiga")
                Next
                RigheDefaultSuccessive = prvRigheDefault.Select("Posizione>" & CurrCell.Item("PosRiga"))
                For Each CellaDefault In RigheDefaultSuccessive
                    CellaDefault("Posizione") = -CellaDefault("Posizione")
                Next
                ' Each template copy is a detached row with a negative PosRiga, and the original
                ' cell is deleted. The initiator row therefore exists only as these copies until
                ' the loop adds them back.
                ReDim DatiEsterniGrid(CelleOnPosRiga.GetLength(0) - 1)
                For j = 0 To CelleOnPosRiga.GetUpperBound(0)
                    CellaDefault = CelleOnPosRiga(j)
                    NewCell = CellDataTable.NewRow
                    NewCell.ItemArray = CellaDefault.ItemArray
                    NewCell.Item("PosRiga") = -CellaDefault.Item("PosRiga")
                    CellaDefault.Delete()
                    DatiEsterniGrid(j) = NewCell
                Next

                ' After this flip, -CurrCell("PosRiga") gives the original row number, and the
                ' code below uses that form throughout.
                CurrCell("PosRiga") = -CurrCell("PosRiga")
                prvRigaDefault = prvRigheDefault.Select("Codice=" & CurrCell.Item("Codice").ToString & " AND Posizione=" & (-CurrCell.Item("PosRiga")).ToString)

                ' The bound is inclusive of OverLoadedOffset, so an offset of 0 writes only the
                ' first record and an offset of 2 writes three. A query with no records skips the
                ' loop entirely.
                For j = 0 To Math.Min(OverLoadedOffset, TBDS.Count - 1)
                    ' The first record reuses the existing default row; from the second record on,
                    ' a copy is added at original row + RowOffSet.
                    If prvRigaDefault.Length > 0 And RowOffSet > 0 Then
                        NewCell = prvRigheDefault.NewRow
                        NewCell.ItemArray = prvRigaDefault(0).ItemArray
                        NewCell("Posizione") = -CurrCell("PosRiga") + RowOffSet
                        prvRigheDefault.Rows.Add(NewCell)
                    End If

                    ' Cells of the row being built, keyed by PosCol. The lookups below convert the
                    ' position with CShort, and OttieniNuovaRiga adds to the same table.
                    DatiEsterniCellColl = New Hashtable
                    For Each RigaCorrente In DatiEsterniGrid
                        '   Inserimento nel dataset celle delle celle sotto la cella iniziatore
                        NewCell = CellDataTable.NewRow
                        NewCell.ItemArray = RigaCorrente.ItemArray
                        If Not IsDBNull(NewCell("Formula")) AndAlso NewCell("Formula") <> "" Then
                            ' The one-argument ReplicaFormula shifts every single-cell reference
                            ' by RowOffSet. The copy for the third record (RowOffSet 2) therefore
                            ' points two rows below the template.
                            NewCell("Formula") = ReplicaFormula(RigaCorrente("Formula"), RowOffSet)
                        End If
                        If Not IsDBNull(NewCell("FormulaControllo")) AndAlso NewCell("FormulaControllo") <> "" Then
                            NewCell("FormulaControllo") = ReplicaFormula(RigaCorrente("FormulaControllo"), RowOffSet)
                        End If
                        NewCell("PosRiga") = -CurrCell("PosRiga") + RowOffSet
                        DatiEsterniCellColl.Add(NewCell("PosCol"), NewCell)
                    Next

                    ' ColPos is reset for each record and only grows within it, so one skipped
                    ' column moves all later result columns one place to the right.
                    ColPos = 0
                    'Ciclo sulle colonne per l'inserimento del valore nella cella
                    For ColIndex = 0 To TempDT.Columns.Count - 1
                        CELL_COL = TempDT.Columns(ColIndex)
                        NewCell = Nothing
                        ' The Hashtable indexer returns Nothing for a missing key, which ends the
                        ' skip loop and marks the column as free.
                        NewCell = CType(DatiEsterniCellColl(CShort(CurrCell("PosCol") + ColIndex + ColPos)), DataRow)
                        ' Template cells that hold a formula are never overwritten. For example,
                        ' with the initiator at column 2 and a formula in column 3, the first
                        ' result column goes to column 2 and the second to column 4.
                        Do While Not NewCell Is Nothing AndAlso Not IsDBNull(NewCell("Formula")) AndAlso NewCell("Formula") <> ""
                            ColPos += 1
                            NewCell = CType(DatiEsterniCellColl(CShort(CurrCell("PosCol") + ColIndex + ColPos)), DataRow)
                        Loop
                        ' A null value leaves the slot untouched: no new cell is created for it.
                        If Not IsDBNull(TBDS.Item(j).Item(CELL_COL.ColumnName)) Then
                            RigaCorrente = OttieniNuovaRiga(CShort(CurrCell("PosCol") + ColIndex + ColPos), -CurrCell("PosRiga") + RowOffSet, DatiEsterniCellColl)
                            ' Only String and Decimal result columns write content. A column of
                            ' any other type creates the cell but leaves its content empty.
                            If CELL_COL.DataType.Name = "String" Then
                                RigaCorrente("TipoContenuto") = 1
                                RigaCorrente("Contenuto") = TBDS.Item(j).Item(CELL_COL.ColumnName)
                                ' Text cells take the initiator's translation code, or the default
                                ' one when the initiator has none.
                                RigaCorrente("CodTraduzione") = IIf(IsDBNull(CurrCell("CodTraduzione")), DefaultParameters("TraduzioneDefault"), CurrCell("CodTraduzione"))
                            ElseIf CELL_COL.DataType.Name = "Decimal" Then
                                RigaCorrente("TipoContenuto") = 3
                                RigaCorrente("Valore1") = TBDS.Item(j).Item(CELL_COL.ColumnName) / 10 ^ PosFiltroSpec
                                RigaCorrente("Valore2") = TBDS.Item(j).Item(CELL_COL.ColumnName) / 10 ^ PosFiltroSpec
                            End If
                        End If
                    Next

                    'Inserimento nel dataset celle delle celle alla riga dopo la cella iniziatore
                    For Each NewCell In DatiEsterniCellColl.Values
                        ' Cells are added in Hashtable enumeration order, which need not follow
                        ' column order.
                        CellDataTable.Rows.Add(NewCell)
                    Next

                    RowOffSet += 1
                Next

                ' RowOffSet now equals the record count, so after subtracting one it is the number
                ' of extra rows. With three records it is 2; with no records it is -1, which moves
                ' the rows below up by one to fill the emptied initiator row.
                RowOffSet = RowOffSet - 1
                For Each CellaDefault In CelleOffPosRiga
                    ' Undoes the sign flip and adds the shift. For example, with the initiator at
                    ' row 5 and three records, a cell from row 6 (stored as -6) moves to row 8,
                    ' leaving rows 5 to 7 for the records.
                    CellaDefault("PosRiga") = -CellaDefault("PosRiga") + RowOffSet
                Next
                For Each CellaDefault In RigheDefaultSuccessive
                    CellaDefault("Posizione") = -CellaDefault("Posizione") + RowOffSet
                Next

                ' The return value is set before the rewrite loop, so that loop cannot change it.
                CustomFunction = RowOffSet
                For Each CellaDefault In CellDataTable.Rows
                    ' Deleted and detached rows are filtered out before their fields are read,
                    ' because reading a deleted row's fields throws.
                    If (Not CellaDefault.RowState = DataRowState.Deleted And Not CellaDefault.RowState = DataRowState.Detached) AndAlso Not IsDBNull(CellaDefault("Formula")) AndAlso CellaDefault("Formula") <> "" Then
                        ' References to rows from the one below the initiator onward are shifted
                        ' only inside cells at or below the moved block, or when DetCellRif
                        ' reports the row as absolute. References above that point are left
                        ' unchanged.
                        CellaDefault("Formula") = ReplicaFormula(CellaDefault("Formula"), RowOffSet, RigaIniziatore + 1, CellaDefault("PosRiga"), True)
                    End If
                    If (Not CellaDefault.RowState = DataRowState.Deleted And Not CellaDefault.RowState = DataRowState.Detached) AndAlso Not IsDBNull(CellaDefault("FormulaControllo")) AndAlso CellaDefault("FormulaControllo") <> "" Then
                        CellaDefault("FormulaControllo") = ReplicaFormula(CellaDefault("FormulaControllo"), RowOffSet, RigaIniziatore + 1, CellaDefault("PosRiga"), True)
                    End If
                Next
            Case "IMPRAGGRUPPAMENTODATIESTERNI"
                ' The grouped form takes up to seven arguments. Unlike the plain form, it has no
                ' blank substitution, so an empty argument after a ';' ends the list.
                Dim TempParam(6) As String
                Dim i, j As Integer
                Dim CodTabella As String
                Dim CodColonne As String
                Dim OrderByCol As String
                Dim GroupByCol As String
                Dim OverLoadedOffset As Integer
                Dim CampiDescr As ArrayList
                Dim DE As TempData
                Dim FromString, FromField As String
                Dim CelleOnPosRiga() As DataRow
                Dim CelleOffPosRiga() As DataRow
                Dim RigheDefaultSuccessive() As DataRow
                Dim DatiEsterniGrid() As DataRow    'Griglia delle righe da associare alle celle che iniziano al di sotto della riga in cui è posizionata la cella iniziatore
                Dim CELL_COL As DataColumn
                Dim Val As String
                Dim PosFiltroSpec As Integer
                Dim DS As DataView
                Dim RowOffSet As Integer
                Dim RigaIniziatore As Integer
                Dim RigaCorrente As DataRow
                Dim DatiEsterniCellColl As Hashtable
                Dim NewCell As DataRow
                Dim ColPos As Integer
                Dim CellaDefault As DataRow
                Dim SubTotalCampoOrdinamento As String

                Expression = Expression.Remove(0, 1)
                i = 0
                SubTotalCampoOrdinamento = ""
                Val = Trim(get_param(Expression))
                ' The loop stops at the first empty argument.
                While Not Val = ""
                    TempParam(i) = MyBase.livello1(MyBase.get_token(Val), Val)
                    i = i + 1
                    If Expression.Length > 0 AndAlso Expression(0) = ";"c Then
                        Expression = Expression.Remove(0, 1)
                        Val = Trim(get_param(Expression))
                    Else
                        Val = Trim(get_param(Expression))
                    End If
                End While
                Expression = Expression.Remove(0, 1)  'tolgo la parentesi
                Select Case i
                    ' Three to six arguments are accepted. Without a leading table code, the
                    ' default external table is used, and the first two argument positions become
                    ' the grouping and column lists.
                    Case 3
                        CodTabella = DefaultParameters("TesteTabelle.CodiceEsterno")
                        GroupByCol = TempParam(0)
                        CodColonne = TempParam(1)
                        OrderByCol = CostruisciFiltro(TempParam(2))
                        ' Without an explicit limit, every grouped record is written.
                        OverLoadedOffset = 9999999
                    Case 4
                        CodTabella = TempParam(0)
                        GroupByCol = TempParam(1)
                        CodColonne = TempParam(2)
                        OrderByCol = CostruisciFiltro(TempParam(3))
                        OverLoadedOffset = 9999999
                    Case 5
                        CodTabella = TempParam(0)
                        GroupByCol = TempParam(1)
                        CodColonne = TempParam(2)
                        OrderByCol = CostruisciFiltro(TempParam(3))
                        If Not TempParam(4) Is Nothing Then
                            OverLoadedOffset = TempParam(4)
                        Else
                            OverLoadedOffset = 9999999
                        End If
                    Case 6
                        CodTabella = TempParam(0)
                        GroupByCol = TempParam(1)
                        CodColonne = TempParam(2)
                        OrderByCol = CostruisciFiltro(TempParam(3))
                        If Not TempParam(4) Is Nothing Then
                            OverLoadedOffset = TempParam(4)
                        Else
                            OverLoadedOffset = 9999999
                        End If
                        ' The sixth argument names the sort used in place of the grouping order.
                        SubTotalCampoOrdinamento = TempParam(5)
                    Case Else
                        CustomFunction = 0
                        prvErrore = ErrorType.OBJECT_NOT_FOUND
                End Select
                prvDatiEsterniPerBilancio.Param(0) = DefaultParameters("BilanciTeste.Codice")
                prvDatiEsterniPerBilancio.WhereString = "CodTabella='" & Replace(CodTabella, "'", "''") & "'"

                prvDatiEsterniPerBilancio.GetTable(True)

                If prvDatiEsterniPerBilancio.GetDataTable.Rows.Count = 0 Then
                    Throw New NoDataAvailableException
                End If
                FromString = CreaSQLTabellaTemp(CodTabella, prvDatiEsterniPerBilancio.LeggiElencoColonne(DefaultParameters("BilanciTeste.Codice")))
                FromField = CreaElencoColonne(CodColonne, CampiDescr)

                DE = New TempData(_myEnv.EnvConnLocal.Conn, "DatiEsterniTemp")
                DE.FromString = FromString
                DE.FieldsNameList = FromField
                DE.WhereString = OrderByCol
                ' The grouping columns drive GROUP BY. They also drive the SQL ordering unless an
                ' in-memory sort was requested.
                DE.GroupByFieldsList = GroupByCol
                If SubTotalCampoOrdinamento = "" Then
                    DE.OrderByFieldsList = GroupByCol
                End If
                DE.GetTable()

                TempDT = DE.GetDataTable
                TrovaDescrizioni(CampiDescr)
                PosFiltroSpec = CInt(IIf(DefaultParameters.Contains("NumeroDecimali"), DefaultParameters("NumeroDecimali"), 0))

                DS = New DataView(TempDT)
                If Not SubTotalCampoOrdinamento = "" Then
                    ' The sort is applied on the DataView through CreaElencoOrdinamento, which
                    ' turns SOMMA(x) or MEDIA(x) into the alias columns the query produced.
                    ' Aggregated values can therefore be sorted by name.
                    DS.Sort = CreaElencoOrdinamento(SubTotalCampoOrdinamento)
                End If

                RigaIniziatore = CInt(CurrCell("PosRiga"))
                CelleOnPosRiga = CellDataTable.Select("PosRiga=" & CurrCell.Item("PosRiga"), "PosCol")
                CelleOffPosRiga = CellDataTable.Select("PosRiga>" & CurrCell.Item("PosRiga"))
                For Each CellaDefault In CelleOffPosRiga
                    CellaDefault("PosRiga") = -CellaDefault("PosRiga")
                Next
                RigheDefaultSuccessive = prvRigheDefault.Select("Posizione>" & CurrCell.Item("PosRiga"))
                For Each CellaDefault In RigheDefaultSuccessive
                    CellaDefault("Posizione") = -CellaDefault("Posizione")
                Next
                ReDim DatiEsterniGrid(CelleOnPosRiga.GetLength(0) - 1)
                For j = 0 To CelleOnPosRiga.GetUpperBound(0)
                    CellaDefault = CelleOnPosRiga(j)
                    NewCell = CellDataTable.NewRow
                    NewCell.ItemArray = CellaDefault.ItemArray
                    NewCell.Item("PosRiga") = -CellaDefault.Item("PosRiga")
                    CellaDefault.Delete()
                    DatiEsterniGrid(j) = NewCell
                Next

                CurrCell("PosRiga") = -CurrCell("PosRiga")
                prvRigaDefault = prvRigheDefault.Select("Codice=" & CurrCell.Item("Codice").ToString & " AND Posizione=" & (-CurrCell.Item("PosRiga")).ToString)

                ' Unlike IMPDATIESTERNI, the bound here subtracts one, so a limit of 2 writes
                ' exactly two grouped records. Reading DS rather than TempDT applies the optional
                ' sort.
                For j = 0 To Math.Min(OverLoadedOffset - 1, DS.Count - 1)
                    ' The first record reuses the existing default row; later records add a copy
                    ' one row further down each time.
                    If prvRigaDefault.Length > 0 And RowOffSet > 0 Then
                        NewCell = prvRigheDefault.NewRow
                        NewCell.ItemArray = prvRigaDefault(0).ItemArray
                        NewCell("Posizione") = -CurrCell("PosRiga") + RowOffSet
                        prvRigheDefault.Rows.Add(NewCell)
                    End If

                    DatiEsterniCellColl = New Hashtable
                    For Each RigaCorrente In DatiEsterniGrid
                        '   Inserimento nel dataset celle delle celle sotto la cella iniziatore
                        NewCell = CellDataTable.NewRow
                        NewCell.ItemArray = RigaCorrente.ItemArray
                        ' Shifts every single-cell reference in the template copy by the offset of
                        ' the record being written.
                        If Not IsDBNull(NewCell("Formula")) AndAlso NewCell("Formula") <> "" Then
                            NewCell("Formula") = ReplicaFormula(RigaCorrente("Formula"), RowOffSet)
                        End If
                        If Not IsDBNull(NewCell("FormulaControllo")) AndAlso NewCell("FormulaControllo") <> "" Then
                            NewCell("FormulaControllo") = ReplicaFormula(RigaCorrente("FormulaControllo"), RowOffSet)
                        End If
                        NewCell("PosRiga") = -CurrCell("PosRiga") + RowOffSet
                        DatiEsterniCellColl.Add(NewCell("PosCol"), NewCell)
                    Next

                    ColPos = 0
                    'Ciclo sulle colonne per l'inserimento del valore nella cella
                    For ColIndex = 0 To TempDT.Columns.Count - 1
                        CELL_COL = TempDT.Columns(ColIndex)
                        NewCell = Nothing
                        NewCell = CType(DatiEsterniCellColl(CShort(CurrCell("PosCol") + ColIndex + ColPos)), DataRow)
                        ' Skips over template cells that hold formulas, so the computed columns in
                        ' the row are kept and data fills the gaps.
                        Do While Not NewCell Is Nothing AndAlso Not IsDBNull(NewCell("Formula")) AndAlso NewCell("Formula") <> ""
                            ColPos += 1
                            NewCell = CType(DatiEsterniCellColl(CShort(CurrCell("PosCol") + ColIndex + ColPos)), DataRow)
                        Loop

                        ' Null aggregates or texts leave their slot empty; no new cell is created
                        ' for them.
                        If Not IsDBNull(DS.Item(j).Item(CELL_COL.ColumnName)) Then
                            RigaCorrente = OttieniNuovaRiga(CShort(CurrCell("PosCol") + ColIndex + ColPos), -CurrCell("PosRiga") + RowOffSet, DatiEsterniCellColl)
                            If CELL_COL.DataType.Name = "String" Then
                                RigaCorrente("TipoContenuto") = 1
                                RigaCorrente("Contenuto") = DS.Item(j).Item(CELL_COL.ColumnName)
                                RigaCorrente("CodTraduzione") = IIf(IsDBNull(CurrCell("CodTraduzione")), DefaultParameters("TraduzioneDefault"), CurrCell("CodTraduzione"))
                            ElseIf CELL_COL.DataType.Name = "Decimal" Then
                                RigaCorrente("TipoContenuto") = 3
                                ' Aggregated decimals are scaled by the same 10^NumeroDecimali
                                ' divisor as in the plain form.
                                RigaCorrente("Valore1") = DS.Item(j).Item(CELL_COL.ColumnName) / 10 ^ PosFiltroSpec
                                RigaCorrente("Valore2") = DS.Item(j).Item(CELL_COL.ColumnName) / 10 ^ PosFiltroSpec
                            End If
                        End If
                    Next

                    'Inserimento nel dataset celle delle celle alla riga dopo la cella iniziatore
                    For Each NewCell In DatiEsterniCellColl.Values
                        CellDataTable.Rows.Add(NewCell)
                    Next

                    RowOffSet += 1
                Next

                ' Same final shift as IMPDATIESTERNI: with N written records the rows below move
                ' down N-1 rows, or up one when N is 0.
                RowOffSet = RowOffSet - 1
                For Each CellaDefault In CelleOffPosRiga
                    CellaDefault("PosRiga") = -CellaDefault("PosRiga") + RowOffSet
                Next
                For Each CellaDefault In RigheDefaultSuccessive
                    CellaDefault("Posizione") = -CellaDefault("Posizione") + RowOffSet
                Next

                ' The caller receives the extra row count, which is -1 when no grouped record was
                ' written.
                CustomFunction = RowOffSet
                For Each CellaDefault In CellDataTable.Rows
                    ' Rewrites formulas in every remaining cell, so that references into the moved
                    ' block follow it.
                    If (Not CellaDefault.RowState = DataRowState.Deleted And Not CellaDefault.RowState = DataRowState.Detached) AndAlso Not IsDBNull(CellaDefault("Formula")) AndAlso CellaDefault("Formula") <> "" Then
                        CellaDefault("Formula") = ReplicaFormula(CellaDefault("Formula"), RowOffSet, RigaIniziatore + 1, CellaDefault("PosRiga"), True)
                    End If
                    If (Not CellaDefault.RowState = DataRowState.Deleted And Not CellaDefault.RowState = DataRowState.Detached) AndAlso Not IsDBNull(CellaDefault("FormulaControllo")) AndAlso CellaDefault("FormulaControllo") <> "" Then
                        CellaDefault("FormulaControllo") = ReplicaFormula(CellaDefault("FormulaControllo"), RowOffSet, RigaIniziatore + 1, CellaDefault("PosRiga"), True)
                    End If
                Next
        End Select
    End Function

    '-------------------------------------------------------------------------------------
    'Funzione che sostituisce le cui formule che agiscono sulla riga
    '-------------------------------------------------------------------------------------
    Private Function ReplicaFormula(ByRef Formula As String, ByVal OffsetRiga As Integer) As String
        ' CellRowPos -1 selects the branch that shifts every single-cell reference by OffsetRiga,
        ' with DaRiga ignored and ChangeFixed False. It is used for the template copies.
        Return ReplicaFormula(Formula, OffsetRiga, 0, -1, False)
    End Function

    ''' <summary>
    ''' Rebuilds the formula token by token and returns the new text. Only SINGLECELL tokens can
    ''' change; everything else is copied through. An empty Formula returns Nothing because Es is
    ''' never assigned.
    ''' </summary>
    Private Function ReplicaFormula(ByRef Formula As String, ByVal OffsetRiga As Integer, ByVal DaRiga As Integer, ByVal CellRowPos As Integer, ByVal ChangeFixed As Boolean) As String
        Dim tok As Token
        Dim ColCella As Integer
        Dim RigaCella As Integer
        Dim RigaAssoluta As Boolean
        Dim ColAssoluta As Boolean
        Dim Es As String
        ' Works on a copy, since get_token consumes the text it reads and Formula itself must stay
        ' intact for the caller.
        Dim FormulaDaAnalizzare As String = Formula

        If Not Formula = "" Then
            tok = MyBase.get_token(FormulaDaAnalizzare)
            Do While Not tok.token_type = TokenType.EMPTY

                If tok.token_type = TokenType.SINGLECELL Then
                    DetCellRif(tok.token_item, RigaCella, ColCella, RigaAssoluta, ColAssoluta)
                    If CellRowPos < 0 Then
                        Es = Es & MyBase.CellRifAdd(tok.token_item, OffsetRiga, 0, ChangeFixed)
                    Else
                        ' For example, with the initiator on row 5 and two extra rows, DaRiga is 6
                        ' and the moved block starts at 8. A cell now on row 9 has its reference
                        ' to row 6 shifted by 2. A cell on row 3 keeps a non-absolute reference to
                        ' row 6 as it is. A reference to row 4 is never touched.
                        If RigaCella >= DaRiga Then
                            If CellRowPos >= DaRiga + OffsetRiga Then
                                Es = Es & MyBase.CellRifAdd(tok.token_item, OffsetRiga, 0, ChangeFixed)
                            ElseIf RigaAssoluta Then
                                Es = Es & MyBase.CellRifAdd(tok.token_item, OffsetRiga, 0, ChangeFixed)
                            Else
                                Es = Es & tok.token_item
                            End If
                        Else
                            Es = Es & tok.token_item
                        End If
                    End If
                ElseIf tok.token_type = TokenType.CHARACTERS Then
                    ' Text tokens are written back between single quotes so they stay literals in
                    ' the rebuilt formula.
                    Es = Es & "'" & tok.token_item & "'"
                ElseIf tok.token_type = TokenType.SEPARATOR And tok.token_item = "" Then
                    Es = Es & ";"
                    ' After an empty separator token, the code writes ';' and drops the first
                    ' character of the remaining text itself before reading the next token.
                    FormulaDaAnalizzare = Right(FormulaDaAnalizzare, Len(FormulaDaAnalizzare) - 1)
                Else
                    Es = Es & tok.token_item
                End If
                tok = MyBase.get_token(FormulaDaAnalizzare)
            Loop
        End If

        Return Es
    End Function

    ''' <summary>
    ''' Returns the cell already registered at PosizioneCol or creates a new one. A new cell
    ''' inherits Codice from the initiator, gets fixed format defaults, and is registered in Riga so
    ''' that the row's insertion loop adds it to CellDataTable.
    ''' </summary>
    Private Function OttieniNuovaRiga(ByVal PosizioneCol As Short, ByVal PosizioneRiga As Integer, ByRef Riga As Hashtable) As DataRow
        Dim NewCell As DataRow

        If Not Riga.Contains(PosizioneCol) Then
            NewCell = CellDataTable.NewRow
            NewCell.Item("Codice") = CurrCell("Codice")
            NewCell.Item("PosRiga") = PosizioneRiga
            NewCell.Item("PosCol") = PosizioneCol
            NewCell.Item("AppCambioRidDec") = "F"
            NewCell.Item("NumeroDecimali") = -1
            NewCell("Bordo") = 0
            Riga.Add(NewCell("PosCol"), NewCell)
        Else
            NewCell = Riga.Item(PosizioneCol)
        End If
        Return NewCell
    End Function

    ''' <summary>
    ''' Builds a SELECT DISTINCT over PosRiga that pivots the external-data rows of one table and
    ''' balance. Each name in Campi becomes a correlated subquery that picks that column's value at
    ''' the same PosRiga. With Campi "A,B", the result looks like SELECT DISTINCT PosRiga,(SELECT
    ''' Valore ...) AS A,(SELECT Testo ...) AS B FROM DatiEsterni DE ....
    ''' </summary>
    Private Function CreaSQLTabellaTemp(ByVal CodiceTabella As String, ByRef Campi As String) As String
        Dim DR As DataRow
        Dim cmpmd As String
        Dim devCamp() As String
        Dim devC As Integer
        Dim FromBuilder As String = ""
        Dim TempVal As String

        devCamp = Campi.Split(",")
        FromBuilder = "SELECT DISTINCT PosRiga,"
        For devC = 0 To devCamp.Length - 1
            cmpmd = devCamp(devC)
            ' Names with no matching attribute in prvAttributi are left out of the pivot entirely.
            If GetAndCacheRows(prvAttributi, "CodInterno='" & cmpmd & "'", DR) Then
                TempVal = ""
                ' Attribute type 1 reads the numeric Valore column, and types 10 and 20 read
                ' Testo.
                Select Case DR("Tipo")
                    Case 1
                        TempVal = "SELECT Valore "
                    Case 10, 20
                        TempVal = "SELECT Testo "
                End Select
                ' The inner aliases _DE and _BDE keep the subquery apart from the outer DE, and
                ' the final PosRiga=DE.PosRiga ties each value to the outer row.
                TempVal = TempVal + "FROM DatiEsterni _DE INNER JOIN BilanciDatiEsterni _BDE ON _DE.CodDefinizione=_BDE.DatiEsterniID WHERE Colonna='" & cmpmd & "' AND _BDE.BilancioID=" & DefaultParameters("BilanciTeste.Codice") & " AND CodTabella='" & Replace(CodiceTabella, "'", "''") & "' AND PosRiga=DE.PosRiga"
                FromBuilder = FromBuilder & "(" + TempVal + ") AS " + cmpmd + ","
            End If
        Next
        ' Drops the trailing comma left by the loop before appending the outer FROM and the
        ' balance and table filter.
        Return FromBuilder.TrimEnd(",") & " FROM DatiEsterni DE INNER JOIN BilanciDatiEsterni BDE ON DE.CodDefinizione=BDE.DatiEsterniID WHERE BDE.BilancioID=" & DefaultParameters("BilanciTeste.Codice") & " AND CodTabella='" & Replace(CodiceTabella, "'", "''") & "'"
    End Function

    ''' <summary>
    ''' Turns the user's column list into SQL select items. SOMMA(x) becomes SUM(x) AS SOMMAx,
    ''' MEDIA(x) becomes AVG(x) AS MEDIAx, DESCR(x) becomes plain x and is recorded in CampiDescr,
    ''' and a double-quoted item becomes a single-quoted literal. CampiDescr is always replaced by a
    ''' new list, even when the input is Nothing.
    ''' </summary>
    Public Function CreaElencoColonne(ByVal ElencoCampiAVideo As String, ByRef CampiDescr As ArrayList) As String
        Dim devCamp() As String
        Dim devC As Integer

        CampiDescr = New ArrayList

        If ElencoCampiAVideo Is Nothing Then
            Return ""
        End If

        devCamp = ElencoCampiAVideo.Split(",")

        Dim IndEndDevCamp As Integer
        Dim StrDevCamp As String
        For devC = 0 To devCamp.GetUpperBound(0)
            StrDevCamp = devCamp(devC)
            If (StrDevCamp.Trim.ToUpper.IndexOf("SOMMA(") = 0) AndAlso (StrDevCamp.Length >= 6) Then
                IndEndDevCamp = StrDevCamp.IndexOf(")", 6)
                If IndEndDevCamp > 0 Then
                    ' Tracing "SOMMA(Imp)": the closing bracket is at index 9, so the name is
                    ' Substring(6, 3) = "Imp". The item becomes "SOMMA(Imp) AS SOMMAImp", and
                    ' cutting the first six characters and prefixing "SUM(" gives "SUM(Imp) AS
                    ' SOMMAImp".
                    StrDevCamp = StrDevCamp & " AS SOMMA" & StrDevCamp.Substring(6, (IndEndDevCamp - 1) - 6 + 1)
                    StrDevCamp = "SUM(" & StrDevCamp.Substring(6)
                    devCamp(devC) = StrDevCamp
                End If
            ElseIf (StrDevCamp.Trim.ToUpper.IndexOf("MEDIA(") = 0) AndAlso (StrDevCamp.Length >= 6) Then
                IndEndDevCamp = StrDevCamp.IndexOf(")", 6)
                If IndEndDevCamp > 0 Then
                    StrDevCamp = StrDevCamp & " AS MEDIA" & StrDevCamp.Substring(6, (IndEndDevCamp - 1) - 6 + 1)
                    StrDevCamp = "AVG(" & StrDevCamp.Substring(6)
                    devCamp(devC) = StrDevCamp
                End If
            ElseIf (StrDevCamp.Trim.ToUpper.IndexOf("DESCR(") = 0) AndAlso (StrDevCamp.Length >= 6) Then
                IndEndDevCamp = StrDevCamp.IndexOf(")", 6)
                If IndEndDevCamp > 0 Then
                    ' Only the inner column name is kept, so the query returns the raw codes and
                    ' TrovaDescrizioni replaces them afterwards.
                    StrDevCamp = StrDevCamp.Substring(6, (IndEndDevCamp - 1) - 6 + 1)
                    devCamp(devC) = StrDevCamp
                    CampiDescr.Add(StrDevCamp)
                End If
            ElseIf StrDevCamp.Trim.StartsWith("""") AndAlso StrDevCamp.Trim.EndsWith("""") Then
                StrDevCamp = StrDevCamp.Replace("""", "'")
                devCamp(devC) = StrDevCamp
            End If
        Next

        Return String.Join(",", devCamp)

    End Function

    ''' <summary>
    ''' Maps the same list syntax onto the column names the query produces, for use as a DataView
    ''' sort. Text after the closing bracket is kept, so "SOMMA(Imp) DESC" becomes "SOMMAImp DESC"
    ''' and "DESCR(Cod)" becomes "Cod".
    ''' </summary>
    Public Function CreaElencoOrdinamento(ByVal ElencoCampiOrdinamento As String) As String
        Dim devCamp() As String
        Dim devC As Integer
        Dim StrDevCamp As String
        Dim IndEndDevCamp As Integer

        If ElencoCampiOrdinamento Is Nothing Then
            Return ""
        End If

        devCamp = ElencoCampiOrdinamento.Split(",")

        For devC = 0 To devCamp.GetUpperBound(0)
            StrDevCamp = devCamp(devC)
            If (StrDevCamp.Trim.ToUpper.IndexOf("SOMMA(") = 0) AndAlso (StrDevCamp.Length >= 6) Then
                IndEndDevCamp = StrDevCamp.IndexOf(")", 6)
                If IndEndDevCamp > 0 Then
                    StrDevCamp = "SOMMA" & StrDevCamp.Substring(6, (IndEndDevCamp - 1) - 6 + 1) & StrDevCamp.Substring(IndEndDevCamp + 1)
                    devCamp(devC) = StrDevCamp
                End If
            ElseIf (StrDevCamp.Trim.ToUpper.IndexOf("MEDIA(") = 0) AndAlso (StrDevCamp.Length >= 6) Then
                IndEndDevCamp = StrDevCamp.IndexOf(")", 6)
                If IndEndDevCamp > 0 Then
                    StrDevCamp = "MEDIA" & StrDevCamp.Substring(6, (IndEndDevCamp - 1) - 6 + 1) & StrDevCamp.Substring(IndEndDevCamp + 1)
                    devCamp(devC) = StrDevCamp
                End If
            ElseIf (StrDevCamp.Trim.ToUpper.IndexOf("DESCR(") = 0) AndAlso (StrDevCamp.Length >= 6) Then
                IndEndDevCamp = StrDevCamp.IndexOf(")", 6)
                If IndEndDevCamp > 0 Then
                    StrDevCamp = StrDevCamp.Substring(6, (IndEndDevCamp - 1) - 6 + 1) & StrDevCamp.Substring(IndEndDevCamp + 1)
                    devCamp(devC) = StrDevCamp
                End If
            ElseIf StrDevCamp.Trim.StartsWith("""") AndAlso StrDevCamp.Trim.EndsWith("""") Then
                StrDevCamp = StrDevCamp.Replace("""", "'")
                devCamp(devC) = StrDevCamp
            End If
        Next

        Return String.Join(",", devCamp)

    End Function


    ''' <summary>
    ''' Turns the compact filter syntax into a WHERE clause: commas become AND, '§' becomes LIKE,
    ''' and double quotes become single quotes. For example, Conto=5,Nome§"A%" becomes Conto=5 AND
    ''' Nome LIKE 'A%'. Nothing or empty input gives an empty string.
    ''' </summary>
    Public Function CostruisciFiltro(ByVal DatiFiltro As String) As String
        If Not DatiFiltro Is Nothing AndAlso DatiFiltro.Length > 0 Then
            DatiFiltro = DatiFiltro.Replace(",", " AND ")
            DatiFiltro = DatiFiltro.Replace("§", " LIKE ")
            DatiFiltro = DatiFiltro.Replace("""", "'")
        Else
            DatiFiltro = ""
        End If
        Return DatiFiltro
    End Function

    'Trova le descrizioni associate ai codcli per ottimizzare le prestazioni
    Private Sub TrovaDescrizioni(ByRef campiDescrizioni As ArrayList)
        Dim MD As DataRow
        Dim Desc As String
        Dim Colonna As Integer
        Dim ValoriCampiDescr As New Hashtable
        ' Iterates over a copy because names with no type-20 attribute are removed from the list
        ' itself, which would break enumeration of the original.
        For Each Desc In New ArrayList(campiDescrizioni)
            If Not GetAndCacheRows(prvAttributi, "CodInterno='" + Desc + "' AND Tipo=20", MD) Then
                campiDescrizioni.Remove(Desc)
            Else
                ' Maps each attribute's Codice to the TempDT column that holds its codes.
                ValoriCampiDescr.Add(MD("Codice"), Desc)
            End If
        Next

        If ValoriCampiDescr.Count > 0 Then

            Dim ValD() As DataRow
            Dim ValDV As AppDBBaseClass.AttributiValori
            ' The whole AttributiValori table is loaded once through the global connection and
            ' then filtered in memory for each cell.
            ValDV = New AppDBBaseClass.AttributiValori(_myEnv.EnvConnGlobal.Conn, "AttributiValori")
            ValDV.GetTable()

            For Each MD In TempDT.Rows
                For Each Colonna In ValoriCampiDescr.Keys
                    ' The match uses the attribute code and the value currently in the cell, so
                    ' each code is replaced at most once per row.
                    ValD = ValDV.GetDataTable.Select("CodiceAttributo=" & Colonna.ToString & " AND Codice='" & MD.Item(ValoriCampiDescr(Colonna)) & "'")
                    If ValD.Length > 0 Then
                        MD.Item(ValoriCampiDescr(Colonna)) = ValD(0).Item("Descrizione")
                    Else
                        ' Codes with no matching description are blanked rather than left as
                        ' codes.
                        MD.Item(ValoriCampiDescr(Colonna)) = ""
                    End If
                Next
            Next
        End If
    End Sub


End Class
End Namespace
