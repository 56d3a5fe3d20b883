' Builds a table in a DocumentManager from a stored table definition, and fills formula tags
' inside a rich text document. TabellaToDocMgr loads the cell rows for the current table head,
' lets a VistaTabella compute the grid, and merges the result with caller-supplied overrides. It
' then derives column widths, per-cell formatting and border flags into parallel rowsNo × colsNo
' arrays, and hands them to the DocumentManager before calling AddTable. NotaValorizzata scans
' rtfDocument for "< Formula :" tags and evaluates each one with an AnalizzatoreTabelle configured
' from its constructor fields. It writes each result into the text right after its tag, and AppEnv
' and rtfDocument must be assigned before Valorizza runs.
Imports System.Runtime.InteropServices.Marshal
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Office.Interop
Imports System.Data.OleDb
Imports System.Data.SqlClient

Namespace AppBase
Partial Public Class ToWord

    ''' <summary>
    ''' Does nothing when the table head has no current row. CellValue must cover at least rowsNo ×
    ''' colsNo of the computed view; any non-Nothing entry there replaces the computed content of
    ''' that cell.
    ''' </summary>
    Public Shared Sub TabellaToDocMgr(ByVal AppEnv As AppObject.AppEnv, _
                                    ByVal conn As AppDb.AppDbConnection, _
                                    ByVal prvTesteTab As AppDBBaseClass.TabelleTeste, _
                                    ByVal _TestaBilancioColl As DataRow, _
                                    ByVal docMgr As DocumentManager.DocumentMgr, _
                                    ByVal FormatoTabellePredefinito As Char, _
                                    ByVal CurrentRTF As String, _
                                    ByVal CellValue(,) As String)

        ' Never set to True in this method, so the fit type passed to AddTable stays
        ' WindowDivideEqualy.
        Dim adjustColumns As Boolean = False

        Dim cellData As String(,)
        ' One four-flag array per cell, where True means that edge's border is switched off. Index
        ' 3 of a cell copies index 0 of the cell above, and index 1 copies index 2 of the cell to
        ' its left. So 0/3 are the lower/upper edges and 2/1 the right/left edges.
        Dim cellBordersOff As Boolean(,)()
        Dim cellInfo As DocumentManager.CellProperties(,)
        Dim cellWidth As Single(,)
        Dim cellMerge As List(Of DocumentManager.CellsToMerge)

        Dim tableAlignment As DocumentManager.TableAlignment

        Dim cellProp As DocumentManager.CellProperties
        Dim cellStyle As VistaTabella.CellStyle

        Dim rowsNo As Integer
        Dim colsNo As Integer

        ' Both delete lists stay empty here, so the document manager receives no rows or columns
        ' to remove.
        Dim rowToDelete As New List(Of Integer)
        Dim columnsToDelete As New List(Of Integer)

        Dim cellBordersOffObj As Boolean()
        Dim x, y As Integer
        Dim infoCellaVista As Integer
        Dim infoCellaTabella As Integer


        Dim numColumnsNoMin As Integer
        Dim numColumnShow As Integer
        Dim defaultColWidth As Double
        Dim totColWidth As Decimal

        Dim preferedWidth As Double = 0
        '----------------------
        Dim i As Integer
        Dim j As Integer

        Dim AzzeraNuovaTabella As Boolean

        With prvTesteTab

            '' esco se la tabella non ha righe
            If .NoMoreRows Then
            Else

                Dim tabellaCelle As DETabellaCelle
                Dim VistaTabellaCelle As VistaTabella

                ' Loads every cell row whose table code matches the head's Codice, built directly
                ' into the filter text.
                tabellaCelle = New DETabellaCelle(conn, "TabelleCelle", 1)
                tabellaCelle.WhereString = "TC.Codice = " & .Item("Codice")
                tabellaCelle.GetTable()

                ' The view computes the displayed grid. Its sizes and contents are read only after
                ' AggiornaVista has run with AutoCalc on, using first-currency amounts.
                VistaTabellaCelle = New VistaTabella(AppEnv, prvTesteTab, tabellaCelle, _TestaBilancioColl)
                VistaTabellaCelle.TipoImporto = AppObject.Analizzatore.TipiImporto.PRIMA_DIVISA
                VistaTabellaCelle.AutoCalc = True
                VistaTabellaCelle.AggiornaVista(tabellaCelle)

                ' The view uses 1-based row and column numbers, while the arrays below are
                ' 0-based. Index 0 of the view, read later for borders, lies outside the copied
                ' range.
                rowsNo = VistaTabellaCelle.NumeroRighe
                colsNo = VistaTabellaCelle.NumeroColonne

                ReDim cellData(rowsNo - 1, colsNo - 1)
                ReDim cellWidth(rowsNo - 1, colsNo - 1)
                ReDim cellBordersOff(rowsNo - 1, colsNo - 1)
                ReDim cellInfo(rowsNo - 1, colsNo - 1)

                '''' ciclo primo per inserire tutti i valori letti
                For x = 1 To rowsNo
                    For y = 1 To colsNo
                        'mette i primi valori letti se non sono presenti altri
                        If CellValue(x - 1, y - 1) Is Nothing Then
                            ' Example: if CellValue(2,3) is Nothing, cellData(2,3) takes the
                            ' view's ContenutoCella(3,4).
                            cellData(x - 1, y - 1) = VistaTabellaCelle.ContenutoCella(x, y)
                        Else
                            cellData(x - 1, y - 1) = CellValue(x - 1, y - 1)
                        End If
                    Next y
                Next x


                ' AndAlso keeps a DBNull width from being compared. A null or negative Larghezza
                ' falls back to the document manager's preferred width.
                If Not .Item("Larghezza") Is System.DBNull.Value AndAlso .Item("Larghezza") >= 0 Then
                    preferedWidth = .Item("Larghezza")
                Else
                    preferedWidth = docMgr.GetPreferredWidth
                End If

                ' Columns marked NonInStampa are counted in numColumnShow and take no width. Other
                ' columns with a width of zero or more add it to totColWidth and are counted in
                ' numColumnsNoMin. Columns with a negative width later receive the default width.
                numColumnsNoMin = 0
                numColumnShow = 0
                totColWidth = 0
                For i = 1 To colsNo
                    If VistaTabellaCelle.LeggiTipoVisibilita(AppDBBaseClass.TabelleRigheCol.Tipo.Colonna, i) = DETabelleRigheCol.TipoVisibilita.NonInStampa Then
                        numColumnShow += 1
                    Else
                        If VistaTabellaCelle.LeggiLarghezzaCol(i) >= 0 Then
                            totColWidth += VistaTabellaCelle.LeggiLarghezzaCol(i)
                            numColumnsNoMin += 1
                        End If
                    End If
                Next

                ' Example: preferred width 500, 5 columns, 1 NonInStampa, fixed widths 100 and
                ' 150. totColWidth is 250 and numColumnsNoMin is 2. Since 4 > 2, defaultColWidth =
                ' 250 / 2 = 125. If the fixed widths summed to 600 instead, each of the 4 printed
                ' columns would get 500 / 4 = 125 and fixed widths would be ignored.
                If preferedWidth >= totColWidth And colsNo - numColumnShow > numColumnsNoMin Then
                    defaultColWidth = (preferedWidth - totColWidth) / (colsNo - numColumnShow - numColumnsNoMin)
                Else
                    defaultColWidth = preferedWidth / (colsNo - numColumnShow)
                End If


                ' NonInStampa columns keep the array default width of 0. When the fixed widths
                ' fit, a column keeps its own width and only negative-width columns take the
                ' default.
                For i = 1 To colsNo
                    If VistaTabellaCelle.LeggiTipoVisibilita(AppDBBaseClass.TabelleRigheCol.Tipo.Colonna, i) = DETabelleRigheCol.TipoVisibilita.NonInStampa Then
                    Else
                        If preferedWidth >= totColWidth Then
                            cellWidth(0, i - 1) = IIf(VistaTabellaCelle.LeggiLarghezzaCol(i) >= 0, VistaTabellaCelle.LeggiLarghezzaCol(i), defaultColWidth)
                        Else
                            cellWidth(0, i - 1) = defaultColWidth
                        End If
                    End If
                Next

                ' Every later row copies row 0's widths, so all rows share the same column widths.
                For i = 1 To rowsNo - 1
                    For j = 0 To colsNo - 1
                        cellWidth(i, j) = cellWidth(0, j)
                    Next
                Next


                ' "F" uses the formatting stored in each cell; any other value applies the flat
                ' style below.
                If FormatoTabellePredefinito = "F" Then

                    For i = 1 To rowsNo
                        For j = 1 To colsNo
                            infoCellaTabella = VistaTabellaCelle.LeggiInfoCella(i, j)
                            cellStyle = VistaTabellaCelle.LeggiStileCella(i, j)

                            'tabella 
                            cellProp = New DocumentManager.CellProperties
                            ' Bits 5-6 of the cell info give a value from 0 to 3. Example: info
                            ' &H40 gives 64 / 32 = 2, which means right. 3 means center, and 0 or
                            ' 1 mean left.
                            Select Case ((infoCellaTabella And &H60L) / 32)
                                Case 2
                                    cellProp.Alignment = DocumentManager.Alignment.Right
                                Case 3
                                    cellProp.Alignment = DocumentManager.Alignment.Center
                                Case Else
                                    cellProp.Alignment = DocumentManager.Alignment.Left
                            End Select
                            cellProp.Font = cellStyle.Font
                            cellProp.ForeColor = cellStyle.ForeColor
                            cellProp.BackColor = cellStyle.BackColor
                            cellInfo(i - 1, j - 1) = cellProp

                            'cellBorderOff
                            cellBordersOffObj = {False, False, False, False}

                            ' The top edge of row 1 is read from bit &H400 of view row 0, switched
                            ' off when the bit is clear. Later rows reuse the lower-edge flag of
                            ' the cell above, which is already filled because the loops run row by
                            ' row.
                            If i = 1 Then
                                infoCellaVista = VistaTabellaCelle.LeggiInfoCella(0, j)
                                cellBordersOffObj(3) = Not (infoCellaVista And &H400L) = &H400L
                            Else
                                cellBordersOffObj(3) = cellBordersOff(i - 2, j - 1)(0)
                            End If

                            ' The left edge of column 1 comes from bit &H2000 of view column 0.
                            ' Other columns reuse the right-edge flag of the left neighbour, so a
                            ' shared edge gets one consistent value.
                            If j = 1 Then
                                infoCellaVista = VistaTabellaCelle.LeggiInfoCella(i, 0)
                                cellBordersOffObj(1) = Not (infoCellaVista And &H2000L) = &H2000L
                            Else
                                cellBordersOffObj(1) = cellBordersOff(i - 1, j - 2)(2)
                            End If

                            ' The cell's own right edge (bit &H2000) and lower edge (bit &H400)
                            ' are shown only when the bit is set.
                            cellBordersOffObj(2) = Not (infoCellaTabella And &H2000L) = &H2000L
                            cellBordersOffObj(0) = Not (infoCellaTabella And &H400L) = &H400L

                            cellBordersOff(i - 1, j - 1) = cellBordersOffObj

                        Next
                    Next
                Else
                    'formattazione piatta 
                    For i = 1 To rowsNo
                        For j = 1 To colsNo
                            cellProp = New DocumentManager.CellProperties
                            ' The first row, the first column and any cell whose text is exactly
                            ' "NN" get the bold blue heading style. All other cells are black on
                            ' white.
                            If i = 1 Or j = 1 Or cellData(i - 1, j - 1) = "NN" Then
                                cellProp.Font = New Font("Arial", 9, FontStyle.Bold)
                                cellProp.ForeColor = Color.FromArgb(0, 64, 128)
                                cellProp.BackColor = Color.FromArgb(203, 223, 240)
                            Else
                                cellProp.Font = New Font("Arial", 9, FontStyle.Regular)
                                cellProp.ForeColor = Color.Black
                                cellProp.BackColor = Color.White
                            End If

                            ' Only cell (1,1) skips this block. Numeric text is right-aligned and
                            ' reformatted with the current culture's grouping, with parentheses
                            ' for negatives.
                            If i > 1 Or j > 1 Then
                                If IsNumeric(cellData(i - 1, j - 1)) Then
                                    cellProp.Alignment = DocumentManager.Alignment.Right
                                    Dim decValue As Decimal = cellData(i - 1, j - 1), SX As Decimal, DX As Decimal
                                    ' Example: 12.30 gives DX 12 and SX 0.30, so it prints with
                                    ' two decimals as "12.30". A value of 7 gives SX 0, so it
                                    ' prints as "7".
                                    DX = Math.Truncate(decValue)
                                    SX = decValue - DX
                                    If SX = 0 Then
                                        cellData(i - 1, j - 1) = FormatNumber(cellData(i - 1, j - 1), 0, TriState.True, TriState.True, TriState.True)
                                    Else
                                        cellData(i - 1, j - 1) = FormatNumber(cellData(i - 1, j - 1), 2, TriState.True, TriState.True, TriState.True)
                                    End If

                                Else
                                    cellProp.Alignment = DocumentManager.Alignment.Left
                                End If
                            End If

                            ' The first row is centered, but the first-column rule runs
                            ' afterwards. So cell (1,1) and every first-column cell end up
                            ' left-aligned.
                            If i = 1 Then
                                cellProp.Alignment = DocumentManager.Alignment.Center
                            End If

                            If j = 1 Then
                                cellProp.Alignment = DocumentManager.Alignment.Left
                            End If

                            cellInfo(i - 1, j - 1) = cellProp

                            ' In flat formatting no border is switched off.
                            cellBordersOffObj = {False, False, False, False}
                            cellBordersOff(i - 1, j - 1) = cellBordersOffObj
                        Next
                    Next
                End If

                cellMerge = New List(Of DocumentManager.CellsToMerge)

                '
                ' *** table alignment 
                '
                If InStr(CurrentRTF, "\qr") > 0 Then
                    tableAlignment = DocumentManager.TableAlignment.Right
                ElseIf InStr(CurrentRTF, "\qc") > 0 Then
                    tableAlignment = DocumentManager.TableAlignment.Center
                Else
                    tableAlignment = DocumentManager.TableAlignment.Left
                End If

                '
                ' *** table fit type 
                '
                Dim fitTableType As DocumentManager.FitTableType
                fitTableType = DocumentManager.FitTableType.WindowDivideEqualy
                If adjustColumns Then
                    fitTableType = DocumentManager.FitTableType.AutoFitContent
                End If

                'Aggiunta la possibilita di visualizzare anche le tabelle vuote
                AzzeraNuovaTabella = False

                ' *** add, format, fill and adjust table 
                docMgr.CellData = cellData
                docMgr.CellBordersOff = cellBordersOff
                docMgr.CellWidth = cellWidth
                docMgr.CellInfo = cellInfo
                docMgr.CellMerge = cellMerge
                docMgr.RowsToDelete = rowToDelete
                docMgr.ColumnsToDelete = columnsToDelete
                docMgr.AddTable(rowsNo, colsNo, fitTableType, tableAlignment, AzzeraNuovaTabella)

            End If
        End With

    End Sub

End Class
''' <summary>
''' Replaces formula tags in rtfDocument with values computed for one balance, as set by the
''' constructor arguments.
''' </summary>
Public Class NotaValorizzata

    Public AppEnv As AppObject.AppEnv
    'attributi 
    Private AnalizzatoreFormule As AnalizzatoreTabelle
    Private prvBilancioID As Integer
    Private prvCodStruttura As Integer
    Private prvTipoBilancio As Integer
    Private prvCodHolding As Object = System.DBNull.Value
    Private prvPerConsolidare As String = "F"
    Private prvBilancioRiferimento As AppObject.CategoriaBilancio
    Private prvTipoImporto As AppObject.Analizzatore.TipiImporto
    ''' <summary>
    ''' Trim removes only the outer spaces, so the text searched (case-sensitively) is "&lt; Formula
    ''' :", which is 11 characters long.
    ''' </summary>
    Private FormulaTag As String = Trim("< Formula : ")
    Private prvAmbito As Integer = 0

    Public rtfDocument As AppComponents.EnhRichTextBox

    ' creazione della nota valorizzata in oggetto 
    Public Sub New(ByVal BilancioID As Integer, _
                    ByVal CodStruttura As Integer, _
                    ByVal TipoBilancio As Integer, _
                    ByVal BilancioRiferimento As AppObject.CategoriaBilancio, _
                    ByVal TipoImporto As AppObject.Analizzatore.TipiImporto, _
                    ByVal CodiceHolding As Object, _
                    ByVal PerConsolidare As String)

        prvBilancioID = BilancioID
        prvTipoBilancio = TipoBilancio
        prvBilancioRiferimento = BilancioRiferimento
        prvTipoImporto = TipoImporto
        prvCodStruttura = CodStruttura
        prvPerConsolidare = PerConsolidare
        prvCodHolding = CodiceHolding

    End Sub


    ''' <summary>
    ''' Same as the first constructor plus Ambito. The first constructor leaves prvAmbito at 0.
    ''' </summary>
    Public Sub New(ByVal BilancioID As Integer, _
                    ByVal CodStruttura As Integer, _
                    ByVal TipoBilancio As Integer, _
                    ByVal BilancioRiferimento As AppObject.CategoriaBilancio, _
                    ByVal TipoImporto As AppObject.Analizzatore.TipiImporto, _
                    ByVal CodiceHolding As Object, _
                    ByVal PerConsolidare As String, _
                    ByVal Ambito As Integer)

        prvBilancioID = BilancioID
        prvTipoBilancio = TipoBilancio
        prvBilancioRiferimento = BilancioRiferimento
        prvTipoImporto = TipoImporto
        prvCodStruttura = CodStruttura
        prvPerConsolidare = PerConsolidare
        prvCodHolding = CodiceHolding
        prvAmbito = Ambito

    End Sub

    ''' <summary>
    ''' Each tag is kept, and its result is inserted right after it as "&lt;value&gt;". The next
    ''' search starts at the inserted text, so the same tag is not found twice.
    ''' </summary>
    Public Sub Valorizza()
        Dim TagIndice As Integer
        Dim tmpTag As String
        Dim ContenutoTag As String
        Dim startIndex As Integer = 0
        Dim SelColor As Color
        Dim SelFont As Font

        InitializeAnalizztore()

        'Cerca il Tag di apertura (se esiste), nel documento (partendo dalla posizione specificata)
        TagIndice = FindTag(startIndex)

        Do While TagIndice > -1

            'Legge il contenuto del tag
            tmpTag = GetTag(TagIndice)

            'Legge il contenuto della formula
            'in pratica toglie il "<Formula : " e l'ultimo carattere ">"

            'alla posizione del <
            If TagIndice > 0 Then
                'imposta caratteristiche carattere
                rtfDocument.SelectionStart -= 1
                ' GetTag leaves the tag selected, so stepping back one position selects the
                ' character just before it. Its font and colour are then reused for the value. The
                ' guard avoids moving before position 0.
                rtfDocument.SelectionLength = 1
                SelFont = rtfDocument.SelectionFont
                SelColor = rtfDocument.SelectionColor
                rtfDocument.SelectionStart += 1

            End If



            ' Strips the tag prefix and the closing ">". Example: "< Formula : Valuta;A+B>" (23
            ' characters) gives Mid from 12 with length 11, then " Valuta;A+B", then "Valuta;A+B"
            ' after Trim.
            ContenutoTag = Trim(Mid(tmpTag, Len(FormulaTag) + 1, Len(tmpTag) - Len(FormulaTag) - 1))
            ' The insertion point and the next search position are both the first character after
            ' the original tag.
            startIndex = TagIndice + tmpTag.Length

            'seleziona il carattere che e dopo con una riga bianca
            rtfDocument.SelectionStart = startIndex
            rtfDocument.SelectionLength = 0

            ' With a preceding character, the value takes that character's font and colour and the
            ' closing ">" is green Verdana 10. A tag at position 0 gets the whole "<value>" in the
            ' current insertion formatting.
            If TagIndice > 0 Then
                rtfDocument.SelectedText = "<"
                rtfDocument.SelectionFont = SelFont
                rtfDocument.SelectionColor = SelColor
                rtfDocument.SelectedText = CalcolaFormula(ContenutoTag) & ""
                rtfDocument.SelectionFont = New Font("Verdana", 10, FontStyle.Regular)
                rtfDocument.SelectionColor = Color.Green
                rtfDocument.SelectedText = ">"
            Else
                rtfDocument.SelectedText = "<" & CalcolaFormula(ContenutoTag) & ">"
            End If

            'Cerca il Tag di apertura (se esiste), nel documento (partendo dalla posizione specificata)
            TagIndice = FindTag(startIndex)

        Loop


    End Sub

    ''' <summary>
    ''' Returns the position of the next tag, or -1 when there is none, which ends Valorizza's loop.
    ''' Valorizza only passes positions of zero or more.
    ''' </summary>
    Private Function FindTag(ByVal StartIndex As Integer) As Integer

        If StartIndex >= 0 Then
            'Cerca il tag nel testo (partendo da startIndex)
            FindTag = rtfDocument.Find(Me.FormulaTag, StartIndex, RichTextBoxFinds.MatchCase)
        Else

        End If

    End Function

    ''' <summary>
    ''' Selects from Index up to and including the next "&gt;" and returns that text. The selection
    ''' stays in place, which Valorizza relies on. A position that does not hold "&lt;" returns
    ''' Nothing.
    ''' </summary>
    Private Function GetTag(ByVal Index As Integer) As String

        If (Index >= 0) And (Index < rtfDocument.TextLength) Then

            Select Case rtfDocument.Text.Chars(Index)

                Case "<"
                    'Cerca il tag di chiusura
                    rtfDocument.SelectionStart = Index
                    rtfDocument.SelectionLength = rtfDocument.Text.IndexOf(">", Index) - Index + 1

                    'Restituisce l'intero tag
                    GetTag = rtfDocument.SelectedText

            End Select
        Else

        End If

    End Function

    ''' <summary>
    ''' ByRef lets GetTypeResult strip the type prefix before evaluation. A currency formula that
    ''' throws yields 0, formatted with AppEnv's currency format. Dates use the "Short Date" named
    ''' format.
    ''' </summary>
    Private Function CalcolaFormula(ByRef Espressione As String) As String

        Dim impValue As Decimal

        Select Case GetTypeResult(Espressione)

            Case TipoRisultato.Testo, TipoRisultato.Nessuno

                'in ogni caso valuto tutto come testo
                CalcolaFormula = AnalizzatoreFormule.Analizza(Espressione)

            Case TipoRisultato.Valuta

                'imposto default a 0
                impValue = 0
                Try
                    impValue = AnalizzatoreFormule.Analizza(Espressione)
                Catch
                    impValue = 0
                End Try

                CalcolaFormula = Format(impValue, AppEnv.FormatoValuta)

            Case TipoRisultato.Data

                CalcolaFormula = Format(AnalizzatoreFormule.Analizza(Espressione), "Short Date")

        End Select

    End Function

    Private Function GetTypeResult(ByRef Espressione As String) As TipoRisultato
        ' Only an exact, case-sensitive first segment selects a type, and only the first ";" is
        ' removed. Example: "Testo;a;b" becomes "a;b". Without a known prefix the expression is
        ' left unchanged and the type is Nessuno.
        Dim tmpRes() As String = Espressione.Split(";"c)

        Select Case tmpRes(0)
            Case "Testo"
                Espressione = Espressione.Substring(Espressione.IndexOf(";") + 1)
                Return TipoRisultato.Testo
            Case "Valuta"
                Espressione = Espressione.Substring(Espressione.IndexOf(";") + 1)
                Return TipoRisultato.Valuta
            Case "Data"
                Espressione = Espressione.Substring(Espressione.IndexOf(";") + 1)
                Return TipoRisultato.Data
            Case Else
                Return TipoRisultato.Nessuno
        End Select

    End Function

    Private Sub InitializeAnalizztore()

        ' A new analyzer is created on every Valorizza call, so parameter changes take effect on
        ' the next run. It needs AppEnv to be set.
        AnalizzatoreFormule = New AnalizzatoreTabelle(AppEnv)
        AnalizzatoreFormule.TipoImporto = prvTipoImporto
        AnalizzatoreFormule.Parameter("BilanciTeste.Codice") = prvBilancioID
        AnalizzatoreFormule.Parameter("BilanciTeste.CodStruttura") = prvCodStruttura
        AnalizzatoreFormule.Parameter("BilanciTeste.Tipo") = prvTipoBilancio
        ' Numeric parsing uses the current culture's currency decimal separator.
        AnalizzatoreFormule.DecimalSeparator = Application.CurrentCulture.NumberFormat.CurrencyDecimalSeparator()
        AnalizzatoreFormule.Parameter("TesteTabelle.TipoBilRif") = prvBilancioRiferimento
        AnalizzatoreFormule.Parameter("BilanciTeste.PerConsolidare") = prvPerConsolidare
        AnalizzatoreFormule.Parameter("BilanciTeste.CodHolding") = prvCodHolding
        AnalizzatoreFormule.Parameter("BilanciTeste.Ambito") = prvAmbito

        ' BILANCIO and BILANCIO_AGGREGATO use the original intercompany type; every other category uses the
        ' signed one.
        If prvBilancioRiferimento = AppObject.CategoriaBilancio.BILANCIO Or prvBilancioRiferimento = AppObject.CategoriaBilancio.BILANCIO_AGGREGATO Then
            AnalizzatoreFormule.Parameter("Intercompany.TipoIntercompany") = AppDBBaseClass.Intercompany.TipiIntercompany.IntercompanyOriginale
        Else
            AnalizzatoreFormule.Parameter("Intercompany.TipoIntercompany") = AppDBBaseClass.Intercompany.TipiIntercompany.IntercompanySegno
        End If

        ' The source company is the one currently selected in AppEnv.
        AnalizzatoreFormule.Parameter("Intercompany.AziendaSrcID") = AppEnv.EnvAziende.AziendaCorrente
        AnalizzatoreFormule.Parameter("Tabelle.Tipo") = AppDBBaseClass.TabelleTeste.TipoTabella.BILANCIO

    End Sub

    ''' <summary>
    ''' Numbering starts at 1, so Testo, Data and Nessuno are 2, 3 and 4.
    ''' </summary>
    Enum TipoRisultato

        Valuta = 1
        Testo
        Data
        Nessuno

    End Enum

    ''' <summary>
    ''' Leaves the defaults in place: zero codes, PerConsolidare "F", CodHolding DBNull and Ambito
    ''' 0.
    ''' </summary>
    Public Sub New()
    End Sub

End Class

End Namespace
