' Loads a stored table definition, resolves it through VistaTabella into a grid of cell texts,
' widths, styles, border-off flags, merges and rows or columns to drop, and hands these to docMgr,
' which builds the table. The three TabelleToDocMgr overloads all end in the four-argument
' version, which reads the table header and cells from the database and sizes every array to the
' view's rows and columns. PosColWord, HideColSx and HideColDx count columns to the left or right
' of a position. HideColSx and HideColDx shift merge ranges past columns hidden in print.
' SetParagraphFormat separately drives a late-bound Word instance to reset spacing for the whole
' story.
Imports System.Drawing

Namespace AppBase
Partial Public Class ToWord

    ''' <summary>
    ''' Starts from PosCol and subtracts one for each column from PosCol down to 1 whose merge
    ''' rectangle in PosRiga has a nonzero width and starts on a different row. For example, PosCol
    ''' = 3 with columns 2 and 3 covered by a merge that begins on an earlier row returns 1.
    ''' </summary>
    Private Function PosColWord(ByVal PosRiga As Integer, ByVal PosCol As Integer, ByVal VistaTabella As VistaTabella) As Integer
        Dim i As Integer
        Dim _PosColWord As Integer
        Dim InfoCol As Rectangle
        'Cerca la prima col non nascosta, a partire dalla posizione indicata
        _PosColWord = PosCol
        For i = PosCol To 1 Step -1
            InfoCol = VistaTabella.LeggiInfoCellaUnione(PosRiga, i)
            'Se non è un riquadro di unione che parte all'esterno (cioè ha width <> 0 e left=riga corrente
            If InfoCol.Width <> 0 And InfoCol.Top <> PosRiga Then
                _PosColWord -= 1
            End If
        Next
        PosColWord = _PosColWord
    End Function
    ''' <summary>
    ''' Counts the columns from 1 up to and including PosCol that are hidden in print; a PosCol
    ''' below 1 gives 0.
    ''' </summary>
    Private Function HideColSx(ByVal PosCol As Integer, ByVal VistaTabella As VistaTabella) As Integer
        Dim i As Integer
        Dim _HideColSx As Integer = 0


        For i = PosCol To 1 Step -1
            If VistaTabella.LeggiTipoVisibilita(AppDBBaseClass.TabelleRigheCol.Tipo.Colonna, i) = DETabelleRigheCol.TipoVisibilita.NonInStampa Then
                _HideColSx = _HideColSx + 1
            End If
        Next
        HideColSx = _HideColSx
    End Function
    ''' <summary>
    ''' Counts the columns hidden in print among the NumCol columns from PosCol, i.e. from PosCol to
    ''' PosCol + NumCol - 1.
    ''' </summary>
    Private Function HideColDx(ByVal PosCol As Integer, ByVal NumCol As Integer, ByVal VistaTabella As VistaTabella) As Integer
        Dim i As Integer
        Dim _HideColDx As Integer = 0


        ' A NumCol of 0 or less runs no iterations and returns 0.
        For i = PosCol To PosCol + NumCol - 1
            If VistaTabella.LeggiTipoVisibilita(AppDBBaseClass.TabelleRigheCol.Tipo.Colonna, i) = DETabelleRigheCol.TipoVisibilita.NonInStampa Then
                _HideColDx = _HideColDx + 1
            End If
        Next
        HideColDx = _HideColDx
    End Function
    ''' <summary>
    ''' Works on the late-bound WordApp through its Selection, so it acts on the whole current story
    ''' and not on one paragraph.
    ''' </summary>
    Private Sub SetParagraphFormat(ByVal WordApp As Object, ByVal LineSpacingRule As Integer, ByVal LineSpacing As Double)
        WordApp.Selection.WholeStory()
        WordApp.Selection.ParagraphFormat.SpaceBefore = 0
        WordApp.Selection.ParagraphFormat.SpaceBeforeAuto = False
        WordApp.Selection.ParagraphFormat.SpaceAfter = 0
        WordApp.Selection.ParagraphFormat.SpaceAfterAuto = False
        ' Codes 0 to 2 use Word's fixed rules and ignore LineSpacing. Codes 3 and 4 take
        ' LineSpacing as points. Code 5 takes it as a number of lines and converts it with
        ' LinesToPoints. Any other code leaves the line spacing rule as it was.
        Select Case LineSpacingRule
            'Singola
            Case 0
                WordApp.Selection.ParagraphFormat.LineSpacingRule = Word.WdLineSpacing.wdLineSpaceSingle
                'Un e mezzo
            Case 1
                WordApp.Selection.ParagraphFormat.LineSpacingRule = Word.WdLineSpacing.wdLineSpace1pt5
                'Doppia
            Case 2
                WordApp.Selection.ParagraphFormat.LineSpacingRule = Word.WdLineSpacing.wdLineSpaceDouble
                'Minimo
            Case 3
                WordApp.Selection.ParagraphFormat.LineSpacingRule = Word.WdLineSpacing.wdLineSpaceAtLeast
                WordApp.Selection.ParagraphFormat.LineSpacing = LineSpacing
                'Esatto
            Case 4
                WordApp.Selection.ParagraphFormat.LineSpacingRule = Word.WdLineSpacing.wdLineSpaceExactly
                WordApp.Selection.ParagraphFormat.LineSpacing = LineSpacing
                'Multipla
            Case 5
                WordApp.Selection.ParagraphFormat.LineSpacingRule = Word.WdLineSpacing.wdLineSpaceMultiple
                WordApp.Selection.ParagraphFormat.LineSpacing = WordApp.LinesToPoints(LineSpacing)
        End Select
        ' Collapses the selection to the end of the story, so later insertions append instead of
        ' replacing the whole text selected above.
        WordApp.Selection.EndKey(Unit:=Word.WdUnits.wdStory)
    End Sub

    ''' <summary>
    ''' Uses the local environment connection and no specific header row, so the TestaBilancioColl
    ''' member supplies the entity and the translation code.
    ''' </summary>
    Private Sub TabelleToDocMgr(ByVal CodTab() As String, ByVal TipoTab As Integer)
        TabelleToDocMgr(AppEnv.EnvConnLocal.Conn, CodTab, TipoTab, Nothing)
    End Sub
    Private Sub TabelleToDocMgr(ByVal Conn As AppDb.AppDbConnection, ByVal CodTab() As String, ByVal TipoTab As Integer)
        TabelleToDocMgr(Conn, CodTab, TipoTab, Nothing)
    End Sub
    ''' <summary>
    ''' CodTabParm(0) is the table code. When it is not empty, CodTabParm(1) and CodTabParm(2) are
    ''' read as well, so the array then needs at least three elements.
    ''' </summary>
    Private Sub TabelleToDocMgr(ByVal Conn As AppDb.AppDbConnection, ByVal CodTabParm() As String, ByVal TipoTab As Integer, ByVal TestaBilancioTabColl As DataRow)
        Dim CellaCollTab As DETabellaCelle
        Dim TesteTab As AppDBBaseClass.TabelleTeste
        Dim AutoFit As Boolean
        Dim TabCellAllineeDx(,)() As Boolean
        Dim TabCell(,) As String
        Dim TabCellProperties(,) As DocumentManager.CellProperties
        Dim TabCellsToMerge As List(Of DocumentManager.CellsToMerge)
        Dim TabLargCol(,) As Single
        Dim CodTab As String
        Dim RigheDaCancellare As List(Of Integer)
        Dim ColonneDaCancellare As List(Of Integer)
        Dim FitTable As DocumentManager.FitTableType
        Dim y, z As Integer
        Dim InfoCella As Integer
        Dim InfoCellaBordo As Integer
        Dim LargTab, LargReale As Double
        Dim i, j As Integer
        Dim NumColNoView As Integer = 0
        Dim NumColView As Integer = 0
        Dim TotLargTabCol As Decimal = 0
        Dim VistaTabella As VistaTabella
        Dim DaStampare As Boolean
        Dim AlignRTF As DocumentManager.TableAlignment
        Dim Style As VistaTabella.CellStyle
        Dim stringSeparator As Char() = New Char() {"."c}
        Style = New VistaTabella.CellStyle()

        LargTab = 0 'Ridondante
        DaStampare = False
        AutoFit = False
        ' An empty code skips all the work and adds no table.
        CodTab = CodTabParm(0)

        If CodTab <> "" Then
            RigheDaCancellare = New List(Of Integer)
            ColonneDaCancellare = New List(Of Integer)

            ' DaStampare is True only when the second parameter is "OO" and the
            ' OrientamentoOrizzontale member is "F"; it is passed through to AddTable.
            DaStampare = CodTabParm(1) = "OO" And OrientamentoOrizzontale = "F"
            AutoFit = CodTabParm(2) = "AUTOFIT"

            Select Case TipoNota
                Case AppDBBaseClass.Nota.TipoNota.Locale
                    ' For local notes the header is looked up on the given connection and filtered
                    ' by code, type and the entity from TestaBilancioTabColl when supplied, else
                    ' from TestaBilancioColl.
                    TesteTab = New AppDBBaseClass.TabelleTeste(Conn, "TesteTab")
                    If TestaBilancioTabColl Is Nothing Then
                        TesteTab.WhereString = "CodInterno = '" + Replace(CodTab, "'", "''") + "' " +
                            "AND Tipo = " + TipoTab.ToString + " " +
                            "AND CodEntitaColl = " & TestaBilancioColl(0)
                    Else
                        TesteTab.WhereString = "CodInterno = '" + Replace(CodTab, "'", "''") + "' " +
                            "AND Tipo = " + TipoTab.ToString + " " +
                            "AND CodEntitaColl = " & TestaBilancioTabColl(0)
                    End If

                Case AppDBBaseClass.Nota.TipoNota.Layout
                    ' For layout notes the code holds two parts separated by ";". Part 0 is the
                    ' table code and part 1 is the layout code, so a code without ";" fails on
                    ' CodParti(1).
                    Dim CodParti() As String
                    Dim LayoutTeste As AppDBBaseClass.LayoutTeste
                    'Recupera il prefisso (codinterno layout)
                    CodParti = Split(CodTab, ";")
                    'Controlla che layout sia dello schema coll specifico
                    LayoutTeste = New AppDBBaseClass.LayoutTeste(AppEnv.EnvConnGlobal.Conn, "LayoutTeste")
                    LayoutTeste.WhereString = "CodInterno = '" + Replace(CodParti(1), "'", "''") + "' AND CodStruttura = " & TestaBilancioColl("CodStruttura")
                    LayoutTeste.GetTable()
                    TesteTab = New AppDBBaseClass.TabelleTeste(AppEnv.EnvConnGlobal.Conn, "TesteTab")
                    ' The layout's own Codice, found within the current structure, becomes the
                    ' entity the table header belongs to, read on the global connection.
                    TesteTab.WhereString = "CodInterno = '" + Replace(CodParti(0), "'", "''") + "' " +
                        "AND Tipo = " + TipoTab.ToString + " " +
                        "AND CodEntitaColl = " & LayoutTeste("Codice")
            End Select
            TesteTab.GetTable()
            ' With no matching header, the method returns without building a table.
            If TesteTab.NoMoreRows Then Exit Sub

            Select Case TipoNota
                Case AppDBBaseClass.Nota.TipoNota.Locale
                    If TestaBilancioTabColl Is Nothing Then
                        CellaCollTab = New DETabellaCelle(Conn, "TabelleCelle", TestaBilancioColl("CodTradDef"))
                    Else
                        CellaCollTab = New DETabellaCelle(Conn, "TabelleCelle", TestaBilancioTabColl("CodTradDef"))
                    End If
                Case AppDBBaseClass.Nota.TipoNota.Layout
                    CellaCollTab = New DETabellaCelle(AppEnv.EnvConnGlobal.Conn, "TabelleCelle", TestaBilancioColl("CodTradDef"))
                    ' Layout tables are forced to the STRUTTURA_BILANCIO type before the view is
                    ' built from this header.
                    TesteTab("Tipo") = AppDBBaseClass.TabelleTeste.TipoTabella.STRUTTURA_BILANCIO
            End Select

            ' Loads only the cells of the header just found.
            CellaCollTab.WhereString = "TC.Codice = " & TesteTab("Codice")
            CellaCollTab.GetTable()

            If TestaBilancioTabColl Is Nothing Then
                VistaTabella = New VistaTabella(AppEnv, TesteTab, CellaCollTab, TestaBilancioColl)
            Else
                VistaTabella = New VistaTabella(AppEnv, TesteTab, CellaCollTab, TestaBilancioTabColl)
            End If

            VistaTabella.TipoImporto = DivisaTabRif
            VistaTabella.AutoCalc = AutoCalc
            Select Case TipoNota
                Case AppDBBaseClass.Nota.TipoNota.Layout
                    VistaTabella.TipoBilRif = TipoBilRif
                    VistaTabella.EscludiCommenti = EscludiCommenti
                    VistaTabella.EscludiSottoconti = EscludiSottoconti
                    VistaTabella.EscludiSottocontiAZero = EscludiSottocontiAZero
                    VistaTabella.EscludiContiAZero = EscludiContiAZero
                    VistaTabella.EscludiSoloContiConTuttiSottocontiAZero = EscludiSoloContiConTuttiSottocontiAZero
                Case AppDBBaseClass.Nota.TipoNota.Locale
            End Select
            ' The options above must be set before AggiornaVista, which recomputes the view from
            ' the cells. NumeroRighe and NumeroColonne are read after it.
            VistaTabella.AggiornaVista(CellaCollTab)
            'Carica Array dimensioni max necessarie
            z = VistaTabella.NumeroRighe
            y = VistaTabella.NumeroColonne

            'Carica Array dimensioni max necessarie
            ReDim TabCell(z - 1, y - 1)
            ReDim TabLargCol(z - 1, y - 1)
            ReDim TabCellAllineeDx(z - 1, y - 1)
            ReDim TabCellProperties(z - 1, y - 1)

            For i = 1 To z
                For j = 1 To y
                    TabCell(i - 1, j - 1) = VistaTabella.ContenutoCella(i, j)
                Next
            Next
            ' A stored width of zero or more wins, and a null or negative width falls back to the
            ' width docMgr prefers.
            If TesteTab("Larghezza") IsNot DBNull.Value AndAlso TesteTab("Larghezza") >= 0 Then
                LargTab = TesteTab("Larghezza")
            Else
                LargTab = docMgr.GetPreferredWidth()
            End If

            NumColNoView = 0
            NumColView = 0
            TotLargTabCol = 0

            ' Columns with a width of zero or more are fixed and summed into TotLargTabCol.
            ' Visible columns with a negative width are free, numbering y - NumColNoView -
            ' NumColView.
            For j = 1 To y
                If VistaTabella.LeggiTipoVisibilita(AppDBBaseClass.TabelleRigheCol.Tipo.Colonna, j) = DETabelleRigheCol.TipoVisibilita.NonInStampa Then
                    NumColNoView = NumColNoView + 1
                Else
                    If VistaTabella.LeggiLarghezzaCol(j) >= 0 Then
                        TotLargTabCol = TotLargTabCol + VistaTabella.LeggiLarghezzaCol(j)
                        NumColView = NumColView + 1
                    End If
                End If
            Next
            ' If the table covers the fixed widths and free columns exist, the remainder is shared
            ' among the free ones. Otherwise LargReale is an equal share of the table among all
            ' visible columns. Example: LargTab 500, five columns, one hidden, fixed widths 100
            ' and 150 gives LargReale (500 - 250) / 2 = 125.
            If LargTab >= TotLargTabCol And y - NumColNoView > NumColView Then
                LargReale = (LargTab - TotLargTabCol) / (y - NumColNoView - NumColView)
            Else
                LargReale = LargTab / (y - NumColNoView)
            End If
            For j = 1 To y
                If VistaTabella.LeggiTipoVisibilita(AppDBBaseClass.TabelleRigheCol.Tipo.Colonna, j) = DETabelleRigheCol.TipoVisibilita.NonInStampa Then
                Else
                    ' When the fixed widths fit, fixed columns keep their width and free ones get
                    ' LargReale. When they overflow, say 600 against 500, every visible column
                    ' gets LargReale. Hidden columns stay at the default 0.
                    If LargTab >= TotLargTabCol Then
                        TabLargCol(0, j - 1) = IIf(VistaTabella.LeggiLarghezzaCol(j) >= 0, VistaTabella.LeggiLarghezzaCol(j), LargReale)
                    Else
                        TabLargCol(0, j - 1) = CSng(LargReale)
                    End If
                End If
            Next
            ' Widths are computed once for row 0 and copied to every other row, so all rows share
            ' the same column widths.
            For i = 1 To z - 1
                For j = 0 To y - 1
                    TabLargCol(i, j) = TabLargCol(0, j)
                Next
            Next
            If FormatoTabellePredefinito = "F" Then
                For i = 1 To z
                    For j = 1 To y
                        InfoCella = VistaTabella.LeggiInfoCella(i, j)
                        Style = VistaTabella.LeggiStileCella(i, j)

                        Dim cp As New DocumentManager.CellProperties()
                        ' Bits &H60 of the cell info hold an alignment code, found by shifting
                        ' down five bits. For example, &H40 gives 2, which is Right, and &H60
                        ' gives 3, which is Center. Anything else is Left.
                        Dim CodAllineamento As Double = (InfoCella And &H60) / 32
                        If CodAllineamento = 2 Then
                            cp.Alignment = DocumentManager.Alignment.Right
                        ElseIf CodAllineamento = 3 Then
                            cp.Alignment = DocumentManager.Alignment.Center
                        Else
                            cp.Alignment = DocumentManager.Alignment.Left
                        End If
                        cp.Font = Style.Font
                        cp.ForeColor = Style.ForeColor
                        cp.BackColor = Style.BackColor
                        TabCellProperties(i - 1, j - 1) = cp

                        ' Each flag in cb is True when that border is to be turned off, matching
                        ' docMgr.CellBordersOff.
                        Dim cb As Boolean() = New Boolean(3) {}
                        'Under
                        cb(0) = False
                        'Left
                        cb(1) = False
                        'Right
                        cb(2) = False
                        'Up
                        cb(3) = False
                        ' The first row reads its top flag from row index 0 of the view. Later
                        ' rows copy the bottom flag of the cell above, which is already filled
                        ' because rows run top to bottom.
                        If i = 1 Then
                            InfoCellaBordo = VistaTabella.LeggiInfoCella(0, j)
                            cb(3) = Not ((InfoCellaBordo And &H400) = &H400)
                        Else
                            cb(3) = TabCellAllineeDx(i - 2, j - 1)(0)
                        End If
                        ' The first column reads its left flag from column index 0 of the view.
                        ' Later columns copy the right flag of the cell to the left, so
                        ' neighbouring cells always agree on a shared border.
                        If j = 1 Then
                            InfoCellaBordo = VistaTabella.LeggiInfoCella(i, 0)
                            cb(1) = Not ((InfoCellaBordo And &H2000) = &H2000)
                        Else
                            cb(1) = TabCellAllineeDx(i - 1, j - 2)(2)
                        End If
                        ' A set &H2000 bit keeps the cell's right border and a set &H400 bit keeps
                        ' its bottom border. A clear bit turns that border off.
                        cb(2) = Not ((InfoCella And &H2000) = &H2000)
                        cb(0) = Not ((InfoCella And &H400) = &H400)
                        TabCellAllineeDx(i - 1, j - 1) = cb
                    Next
                Next
            Else
                Dim cp As DocumentManager.CellProperties
                Dim cb As Boolean()
                For i = 1 To z
                    For j = 1 To y

                        cp = New DocumentManager.CellProperties()

                        ' Without the stored format, alignment comes from the column. A column
                        ' whose alignment is none of the three leaves the default of
                        ' CellProperties.
                        Select Case VistaTabella.LeggiAllineamentoColonna(j)
                            Case AppDBBaseClass.TabelleRigheCol.Allineamento.Centro
                                cp.Alignment = DocumentManager.Alignment.Center
                            Case AppDBBaseClass.TabelleRigheCol.Allineamento.Destra
                                cp.Alignment = DocumentManager.Alignment.Right
                            Case AppDBBaseClass.TabelleRigheCol.Allineamento.Sinistra
                                cp.Alignment = DocumentManager.Alignment.Left
                        End Select
                        cp.Font = New Font("Arial", 10)
                        cp.ForeColor = Color.Black
                        cp.BackColor = Color.White

                        TabCellProperties(i - 1, j - 1) = cp
                        ' In this branch all four flags are True, so every border of every cell is
                        ' turned off.
                        cb = New Boolean(3) {}
                        'Under
                        cb(0) = True
                        'Left
                        cb(1) = True
                        'Right
                        cb(2) = True
                        'Up
                        cb(3) = True
                        TabCellAllineeDx(i - 1, j - 1) = cb
                    Next

                Next
            End If
            ' The loop scans from the last column down, so the list holds 0-based indexes in
            ' descending order. Removing them in that order leaves the indexes still pending
            ' unchanged. NonInStampaSeZero columns are listed only when their content is zero.
            For j = y To 1 Step -1
                Select Case VistaTabella.LeggiTipoVisibilita(AppDBBaseClass.TabelleRigheCol.Tipo.Colonna, j)
                    Case DETabelleRigheCol.TipoVisibilita.NonInStampa
                        ColonneDaCancellare.Add(j - 1)
                    Case DETabelleRigheCol.TipoVisibilita.NonInStampaSeZero
                        If VistaTabella.ContenutoColonnaZero(j) Then
                            ColonneDaCancellare.Add(j - 1)
                        End If
                End Select
            Next
            TabCellsToMerge = New List(Of DocumentManager.CellsToMerge)()
            For i = 1 To z
                For j = y To 1 Step -1
                    ' Merges are collected only in columns whose visibility is Sempre. Columns
                    ' that are conditionally hidden produce none.
                    If VistaTabella.LeggiTipoVisibilita(AppDBBaseClass.TabelleRigheCol.Tipo.Colonna, j) = DETabelleRigheCol.TipoVisibilita.Sempre Then
                        InfoCella = VistaTabella.LeggiInfoCella(i, j)

                        ' Bit &H4 marks a merged cell. Its rectangle gives the 1-based start
                        ' column X and start row Y, with Width columns and Height rows.
                        If (InfoCella And &H4) <> 0 Then
                            'Unione
                            Dim RigaColInfoCella As Rectangle = VistaTabella.LeggiInfoCellaUnione(i, j)

                            Dim m As New DocumentManager.CellsToMerge()
                            m.RowFrom = RigaColInfoCella.Y - 1
                            ' The column bounds move left by the hidden columns. Example: X = 3,
                            ' Width = 2, j = 3 and only column 1 hidden gives CellFrom 3 - 1 - 1 =
                            ' 1 and CellTo 1 + 2 - 1 - 0 = 2. Rows are not shifted for deleted
                            ' rows.
                            m.CellFrom = RigaColInfoCella.X - 1 - HideColSx(j, VistaTabella)
                            m.RowTo = m.RowFrom + RigaColInfoCella.Height - 1
                            m.CellTo = m.CellFrom + RigaColInfoCella.Width - 1 - HideColDx(j, RigaColInfoCella.Width, VistaTabella)

                            Dim cb As Boolean() = New Boolean(3) {}
                            'Under
                            cb(0) = False
                            'Left
                            cb(1) = False
                            'Right
                            cb(2) = False
                            'Up
                            cb(3) = False

                            'All'angolo top left leggerei il bordo left e il bordo top
                            cb(1) = TabCellAllineeDx(m.RowFrom, RigaColInfoCella.X - 1)(1)
                            ' The border flags are read from the unshifted grid, which still holds
                            ' every column. The top-left cell gives the left and top flags, and
                            ' the cell at column X + Width - 2 in the last row gives the right and
                            ' bottom flags.
                            cb(3) = TabCellAllineeDx(m.RowFrom, RigaColInfoCella.X - 1)(3)

                            'Al corner bottom right leggerei il bordo right e il bordo bottom
                            cb(0) = TabCellAllineeDx(m.RowTo, RigaColInfoCella.X + RigaColInfoCella.Width - 2)(0)
                            cb(2) = TabCellAllineeDx(m.RowTo, RigaColInfoCella.X + RigaColInfoCella.Width - 2)(2)
                            m.CellBordersOff = cb
                            TabCellsToMerge.Add(m)
                        End If
                    End If
                Next
            Next
            ' Rows follow the same descending order and zero test as the columns.
            For i = z To 1 Step -1
                Select Case VistaTabella.LeggiTipoVisibilita(AppDBBaseClass.TabelleRigheCol.Tipo.Riga, i)
                    Case DETabelleRigheCol.TipoVisibilita.NonInStampa
                        RigheDaCancellare.Add(i - 1)
                    Case DETabelleRigheCol.TipoVisibilita.NonInStampaSeZero
                        If VistaTabella.ContenutoRigaZero(i) Then
                            RigheDaCancellare.Add(i - 1)
                        End If
                End Select
            Next
            ' The table follows the paragraph alignment in the current RTF. A right-alignment
            ' control word takes precedence over a centre one, and left is the fallback.
            If InStr(CurrentRTF, "\qr") > 0 Then
                AlignRTF = DocumentManager.TableAlignment.Right
            ElseIf InStr(CurrentRTF, "\qc") > 0 Then
                AlignRTF = DocumentManager.TableAlignment.Center
            Else
                AlignRTF = DocumentManager.TableAlignment.Left
            End If
            FitTable = DocumentManager.FitTableType.FixedTable
            If AutoFit Then
                FitTable = DocumentManager.FitTableType.AutoFitContent
            End If
            ' docMgr receives the full z by y grid together with the lists of rows and columns to
            ' drop.
            docMgr.CellData = TabCell
            docMgr.CellBordersOff = TabCellAllineeDx
            docMgr.CellWidth = TabLargCol
            docMgr.CellInfo = TabCellProperties
            docMgr.CellMerge = TabCellsToMerge
            docMgr.RowsToDelete = RigheDaCancellare
            docMgr.ColumnsToDelete = ColonneDaCancellare
            docMgr.AddTable(z, y, FitTable, AlignRTF, DaStampare)
        End If
    End Sub
End Class
End Namespace
