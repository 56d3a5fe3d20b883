' Keeps the in-memory model behind one configurable table: a DataTable of display strings, a
' per-cell bit map of alignment, merged-region and border flags, a per-cell style map, and column
' widths and row heights. The constructor loads column, row and merge properties and builds an
' AnalizzatoreTabelle with balance parameters plus a VistaCella. It then fills the maps in a fixed
' order: column properties, row properties, cell records, and finally RenderArea, which derives
' the shared edge lines. AggiornaVista fills display values through VistaCella, and the
' AggiornaVista*, insert and delete methods rebuild parts of the maps in that same order.
' LeggiInfoCella, ContenutoCella and ExportToExcel read the finished maps.
Imports System.Drawing
Imports AppObject
Imports AppDb
Imports AppDBBaseClass

Imports GemBox.ExcelLite

Namespace AppBase
''' <summary>
''' Cells are addressed 1-based in every map and in the Posizione, PosRiga and PosCol fields. Index
''' 0 of each map, and the extra last slot of the border arrays, are edge slots that the border code
''' reads and writes next to the real cells.
''' </summary>
Public Class VistaTabella
    ''' <summary>
    ''' One string column per table column, named "1", "2", ... with captions A, B, ..., and one row
    ''' per table row. Only AggiornaVista and AggiornaValoreCella write values into it. After an
    ''' insert or delete clears it, it stays blank until AggiornaVista runs again.
    ''' </summary>
    Public prvTempTab As New DataTable
    Private prvAnaTab As AnalizzatoreTabelle
    ''' <summary>
    ''' Of these, UpdateBitmapFromCell uses Mask as its scratch alignment mask; it is a class field,
    ''' so its value carries over between calls.
    ''' </summary>
    Private Mask, Mask1, MaskInfoBordo, CMask, CMask1, CMaskInfoBordo As Integer
    ''' <summary>
    ''' Per-cell flag word, bounds (0 To rows, 0 To columns). These are the bits as this class uses
    ''' them. &amp;H20, &amp;H40 and &amp;H60 are left, right and centre alignment. &amp;H4 marks a
    ''' merged-region anchor, &amp;H2 a cell covered by a region, and &amp;H100 a formula-check
    ''' error. &amp;H100000, &amp;H800000, &amp;H4000000 and &amp;H20000000 are the top, bottom,
    ''' left and right borders. &amp;H400 and &amp;H2000 are the lines below and to the right that
    ''' RenderArea derives.
    ''' </summary>
    Private MappaInterna(,) As Integer
    ''' <summary>
    ''' Style code per cell, with the same bounds as MappaInterna; LeggiStileCella resolves it
    ''' through CacheStili. Later writes win: the table style, then the column's CodStile, then the
    ''' row's, then a cell's positive CodStile.
    ''' </summary>
    Private MappaStili(,) As Integer
    ''' <summary>
    ''' -1 marks a column without a width. Otherwise the value is either the column's Dimensione or
    ''' a share of the header's Larghezza.
    ''' </summary>
    Private ColWidth() As Integer
    ''' <summary>
    ''' Alignment value from each column's property row, or 0 when the column has none.
    ''' </summary>
    Private ColAll() As Byte
    ''' <summary>
    ''' The header's AltezzaRighe applied to every row, or -1 when the header leaves it null.
    ''' </summary>
    Private RowHeight() As Integer
    ''' <summary>
    ''' Raw Bordo values per row or column position; positions without a property row hold 0. The
    ''' bits &amp;H1000, &amp;H2000, &amp;H4000 and &amp;H8000 say that the top, left, bottom or
    ''' right side is specified. The bits 1, 2, 4 and 8 say whether that side is drawn.
    ''' </summary>
    Private BordiRighe() As Integer
    Private BordiCol() As Integer
    Private NumRighe, NumCol As Integer
    ''' <summary>
    ''' Built once per style code by LoadCacheStili and shared by every cell that uses that code.
    ''' The font and both brushes are made in advance.
    ''' </summary>
    Structure CellStyle
        Dim Font As Font
        Dim BackColor, ForeColor As Color
        Dim BackColorBrush, ForeColorBrush As SolidBrush
    End Structure
    ''' <summary>
    ''' Keyed by the style's Codice, with a CellStyle as the value. LeggiStileCella falls back to
    ''' key 0.
    ''' </summary>
    Private CacheStili As New Hashtable

    ''' <summary>
    ''' When loaded by the constructor, these rows are ordered by Posizione. The position walks in
    ''' this class assume ascending order with at most one row per position. A duplicate position
    ''' stalls the walk, so the rows after it are never matched.
    ''' </summary>
    Public prvTabelleCol, prvTabelleRighe As AppDBBaseClass.TabelleRigheCol
    Private prvCelleUnione As AppDBBaseClass.TabelleCelleUnione
    Private prvRiduzioneCifre As Integer
    Private prvTempCopyCelle As DataTable
    Private prvTipoImporto As Analizzatore.TipiImporto
    Private prvCelle As DETabellaCelle
    ''' <summary>
    ''' While IsTabStrutt is True, AggiornaVista passes False as the calculate flag and skips
    ''' ControllaCella. IsTabStruttCopy records whether the table is a structure table, so AutoCalc
    ''' cannot switch that back.
    ''' </summary>
    Private IsTabStrutt As Boolean = False, IsTabStruttCopy As Boolean = False
    Private prvInfoEntitaColl As DataRow
    Private prvVistaCella As VistaCella
    Private prvTestaTab As TabelleTeste

    Private prvTabellaStile As Integer
    Private prvTipoBilRif As CategoriaBilancio

    Private prvAppEnv As AppEnv

    Public ReadOnly Property NumeroRighe() As Integer
        Get
            Return NumRighe
        End Get
    End Property
    Public ReadOnly Property NumeroColonne() As Integer
        Get
            Return NumCol
        End Get
    End Property
    Public ReadOnly Property RiduzioneCifre() As Integer
        Get
            Return prvRiduzioneCifre
        End Get
    End Property
    Public Property AutoCalc() As Boolean
        Get
        End Get
        Set(ByVal value As Boolean)
            ' A structure table keeps IsTabStrutt True whatever value is set. For any other table,
            ' AutoCalc=False sets IsTabStrutt True, so AggiornaVista stops calculating and
            ' checking formulas until AutoCalc is set True again.
            IsTabStrutt = IsTabStruttCopy Or Not value
        End Set
    End Property

    ''' <summary>
    ''' Tabella must be positioned on the header row that holds NumRighe, NumColonne, Tipo, Codice
    ''' and the layout fields; TabellaCelle supplies the cell records. Property tables that the
    ''' caller does not pass are read from the database by the header's Codice. Every later method
    ''' relies on the arrays sized here, so the header counts must match the data.
    ''' </summary>
    Public Sub New(ByRef MyEnv As AppEnv, ByRef Tabella As TabelleTeste, ByRef TabellaCelle As DETabellaCelle, ByRef InfoEntitaColl As DataRow, Optional ByRef TabellaPropRighe As AppDBBaseClass.TabelleRigheCol = Nothing, Optional ByRef TabellaPropColonne As AppDBBaseClass.TabelleRigheCol = Nothing)
        Dim i, j As Integer


        prvAppEnv = MyEnv
        prvTabelleCol = TabellaPropColonne
        prvTabelleRighe = TabellaPropRighe
        prvTestaTab = Tabella
        Dim ColOffset As Integer = 0

        ' Columns are named "1".."N" because AggiornaVista writes them by ordinal position.
        ' Captions come from CalcColLabelFromNumber, so column 28 is labelled "AB".
        For j = ColOffset To CInt(Tabella("NumColonne") - 1)
            prvTempTab.Columns.Add((j + 1).ToString)
            prvTempTab.Columns.Item((j + 1).ToString).Caption = CalcColLabelFromNumber(j + 1)
        Next
        For i = 0 To CInt(Tabella("NumRighe") - 1)
            prvTempTab.Rows.Add(prvTempTab.NewRow)
        Next

        ' A negative Tipo marks a structure table, and so does a table with no balance row (a
        ' standard note's). IsTabStruttCopy pins IsTabStrutt on, so the calculate flag passed to
        ' VistaCella stays False and formula checks are skipped whatever AutoCalc is set to.
        If Tabella("Tipo") < 0 OrElse InfoEntitaColl Is Nothing Then
            IsTabStrutt = True
            IsTabStruttCopy = IsTabStrutt
        End If

        prvInfoEntitaColl = InfoEntitaColl
        ' Tipo must be one of the listed values; any other leaves prvAnaTab Nothing and the
        ' Parameter call after the Select throws. Types 2, 4 and 5 take the balance code from the
        ' table's CodEntitaColl and type 1 from InfoEntitaColl. Type 3 uses CodEntitaColl as the
        ' print layout and sets no TipoBilRif or CodiceEsterno. Negative types, and a table with no
        ' balance row, get no balance parameters.
        Select Case CInt(IIf(InfoEntitaColl Is Nothing, -1, Tabella("Tipo")))
            Case 2, 4, 5
                prvAnaTab = New AnalizzatoreTabelle(MyEnv)
                prvAnaTab.TipoImporto = Analizzatore.TipiImporto.PRIMA_DIVISA
                prvAnaTab.Parameter("BilanciTeste.Codice") = Tabella("CodEntitaColl")
                prvAnaTab.Parameter("BilanciTeste.Tipo") = InfoEntitaColl.Item("Tipo")
                prvAnaTab.Parameter("BilanciTeste.CodStruttura") = InfoEntitaColl.Item("CodStruttura")
                prvAnaTab.Parameter("TesteTabelle.TipoBilRif") = Tabella("TipoBilRif")
                prvAnaTab.Parameter("TesteTabelle.CodiceEsterno") = Tabella("CodEsterno")
                prvAnaTab.Parameter("BilanciTeste.CodHolding") = InfoEntitaColl.Item("CodHolding")
                prvAnaTab.Parameter("BilanciTeste.Ambito") = InfoEntitaColl.Item("Ambito")
                prvAnaTab.Parameter("BilanciTeste.PerConsolidare") = InfoEntitaColl.Item("PerConsolidare")
                prvAnaTab.Parameter("BilanciTeste.CodPrimaDivisa") = InfoEntitaColl.Item("CodPrimaDivisa")
                prvAnaTab.Parameter("BilanciTeste.CodSecondaDivisa") = InfoEntitaColl.Item("CodSecondaDivisa")
                prvAnaTab.Parameter("Intercompany.TipoIntercompany") = IIf(Tabella("TipoBilRif") = 1, 0, 1)
                prvAnaTab.Parameter("Intercompany.AziendaSrcID") = MyEnv.EnvAziende.AziendaCorrente
            Case 1
                prvAnaTab = New AnalizzatoreTabelle(MyEnv)
                prvAnaTab.TipoImporto = Analizzatore.TipiImporto.PRIMA_DIVISA
                prvAnaTab.Parameter("BilanciTeste.Codice") = InfoEntitaColl.Item("Codice")
                prvAnaTab.Parameter("BilanciTeste.Tipo") = InfoEntitaColl.Item("Tipo")
                prvAnaTab.Parameter("BilanciTeste.CodStruttura") = InfoEntitaColl.Item("CodStruttura")
                prvAnaTab.Parameter("TesteTabelle.TipoBilRif") = Tabella("TipoBilRif")
                prvAnaTab.Parameter("TesteTabelle.CodiceEsterno") = Tabella("CodEsterno")
                prvAnaTab.Parameter("BilanciTeste.CodHolding") = InfoEntitaColl.Item("CodHolding")
                prvAnaTab.Parameter("BilanciTeste.Ambito") = InfoEntitaColl.Item("Ambito")
                prvAnaTab.Parameter("BilanciTeste.PerConsolidare") = InfoEntitaColl.Item("PerConsolidare")
                prvAnaTab.Parameter("BilanciTeste.CodPrimaDivisa") = InfoEntitaColl.Item("CodPrimaDivisa")
                prvAnaTab.Parameter("BilanciTeste.CodSecondaDivisa") = InfoEntitaColl.Item("CodSecondaDivisa")
                prvAnaTab.Parameter("Intercompany.TipoIntercompany") = IIf(Tabella("TipoBilRif") = 1, 0, 1)
                prvAnaTab.Parameter("Intercompany.AziendaSrcID") = MyEnv.EnvAziende.AziendaCorrente
            Case 3
                prvAnaTab = New AnalizzatoreTabelle(MyEnv)
                prvAnaTab.TipoImporto = Analizzatore.TipiImporto.PRIMA_DIVISA
                prvAnaTab.Parameter("BilanciTeste.Codice") = InfoEntitaColl.Item("Codice")
                prvAnaTab.Parameter("BilanciTeste.Tipo") = InfoEntitaColl.Item("Tipo")
                prvAnaTab.Parameter("BilanciTeste.CodStruttura") = InfoEntitaColl.Item("CodStruttura")
                prvAnaTab.Parameter("StampaBilancio.CodLayout") = Tabella("CodEntitaColl")
                prvAnaTab.Parameter("BilanciTeste.CodHolding") = InfoEntitaColl.Item("CodHolding")
                prvAnaTab.Parameter("BilanciTeste.Ambito") = InfoEntitaColl.Item("Ambito")
                prvAnaTab.Parameter("BilanciTeste.PerConsolidare") = InfoEntitaColl.Item("PerConsolidare")
                prvAnaTab.Parameter("BilanciTeste.CodPrimaDivisa") = InfoEntitaColl.Item("CodPrimaDivisa")
                prvAnaTab.Parameter("BilanciTeste.CodSecondaDivisa") = InfoEntitaColl.Item("CodSecondaDivisa")
                prvAnaTab.Parameter("Intercompany.TipoIntercompany") = IIf(Tabella("TipoBilRif") = 1, 0, 1)
                prvAnaTab.Parameter("Intercompany.AziendaSrcID") = MyEnv.EnvAziende.AziendaCorrente
            Case -3, -2, -1
                prvAnaTab = New AnalizzatoreTabelle(MyEnv)
        End Select
        ' These parameters are set for every accepted Tipo. The five exclusion flags start at "F"
        ' and the currency at PRIMA_DIVISA; the Escludi* and TipoImporto properties change them
        ' later through the same Parameter keys.
        prvAnaTab.Parameter("Tabelle.Tipo") = Tabella("Tipo")
        prvAnaTab.Parameter("TabelleCelle.Codice") = Tabella("Codice")
        prvAnaTab.Parameter("TesteTabelle.CodTraduzione") = Tabella("TraduzioneDefault")
        prvAnaTab.Parameter("StampaBilancio.EscludiCommenti") = "F"
        prvAnaTab.Parameter("StampaBilancio.EscludiSottoconti") = "F"
        prvAnaTab.Parameter("StampaBilancio.EscludiSottocontiAZero") = "F"
        prvAnaTab.Parameter("StampaBilancio.EscludiContiAZero") = "F"
        prvAnaTab.Parameter("StampaBilancio.EscludiSoloContiConTuttiSottocontiAZero") = "F"
        prvAnaTab.Parameter("StampaBilancio.Divisa") = Analizzatore.TipiImporto.PRIMA_DIVISA
        ' The analyser reads cells from TabellaCelle and gets a reference back to this view.
        prvAnaTab.CellDataTable = TabellaCelle
        prvAnaTab.CurrVistaTab = Me
        ' Runs only when the caller passed no column properties. Ordering by Posizione is what the
        ' merge-walks below and in UpdateBitmapFromColumn rely on.
        If prvTabelleCol Is Nothing Then
            prvTabelleCol = New AppDBBaseClass.TabelleRigheCol(Tabella.GetConnection, "VistaTab_RigheCol", AppDBBaseClass.TabelleRigheCol.Tipo.Colonna)
            prvTabelleCol.WhereString = "Codice=?"
            prvTabelleCol.OrderFieldsList = "Posizione"
            prvTabelleCol.Param(0) = Tabella("Codice")
            prvTabelleCol.GetTable()
        End If

        If prvTabelleRighe Is Nothing Then
            prvTabelleRighe = New AppDBBaseClass.TabelleRigheCol(Tabella.GetConnection, "VistaTab_RigheCol", AppDBBaseClass.TabelleRigheCol.Tipo.Riga)
            prvTabelleRighe.WhereString = "Codice=?"
            prvTabelleRighe.OrderFieldsList = "Posizione"
            prvTabelleRighe.Param(0) = Tabella("Codice")
            prvTabelleRighe.GetTable()
        End If

        ' prvCelleUnione has not been assigned before this point, so merge regions are always read
        ' from the database here. LeggiInfoCellaUnione searches them later.
        If prvCelleUnione Is Nothing Then
            prvCelleUnione = New AppDBBaseClass.TabelleCelleUnione(Tabella.GetConnection, "VistaTab_CelleUnione")
            prvCelleUnione.WhereString = "Codice=?"
            prvCelleUnione.Param(0) = Tabella("Codice")
            prvCelleUnione.GetTable(True)
        End If

        ' The style cache is filled once per view; style changes made afterwards are not seen
        ' until a new view is built.
        LoadCacheStili(MyEnv, CacheStili)

        prvRiduzioneCifre = Tabella("RiduzioneCifre")
        NumRighe = Tabella("NumRighe")
        NumCol = Tabella("NumColonne")
        ' Arrays run from 0 to the count. Index 0 is the edge row and column that RenderArea
        ' writes above and left of the first cells. The border arrays get one extra slot past the
        ' last position.
        ReDim MappaInterna(0 To Tabella("NumRighe"), 0 To Tabella("NumColonne"))
        ReDim MappaStili(0 To Tabella("NumRighe"), 0 To Tabella("NumColonne"))
        ReDim ColWidth(0 To Tabella("NumColonne"))
        ReDim ColAll(0 To Tabella("NumColonne"))
        ReDim RowHeight(0 To Tabella("NumRighe"))
        ReDim BordiRighe(0 To Tabella("NumRighe") + 1)
        ReDim BordiCol(0 To Tabella("NumColonne") + 1)
        ' A null Stile becomes style code 0, which is also LeggiStileCella's fallback key.
        prvTabellaStile = IIf(IsDBNull(Tabella("Stile")), 0, Tabella("Stile"))
        For i = 1 To Tabella("NumRighe")
            For j = 1 To Tabella("NumColonne")
                MappaStili(i, j) = prvTabellaStile
            Next
            If IsDBNull(Tabella("AltezzaRighe")) Then
                RowHeight(i) = -1
            Else
                RowHeight(i) = Tabella("AltezzaRighe")
            End If
        Next

        Dim tmpNumPrp As Integer
        Dim PropW As Decimal = 0
        Dim NumPropW As Integer = 0
        tmpNumPrp = 0
        ' Walks the columns and the ordered property rows together. tmpNumPrp advances only when a
        ' property row's Posizione equals j, so columns without a row keep width -1 and alignment
        ' 0. PropW sums the fixed widths and NumPropW counts them.
        For j = 1 To CInt(Tabella("NumColonne"))
            ColWidth(j) = -1
            ColAll(j) = 0
            If tmpNumPrp < prvTabelleCol.GetDataTable().Rows.Count AndAlso j = prvTabelleCol.GetDataTable().Rows(tmpNumPrp).Item("Posizione") Then
                If Not IsDBNull(prvTabelleCol.GetDataTable().Rows(tmpNumPrp).Item("Dimensione")) Then
                    ColWidth(j) = CInt(prvTabelleCol.GetDataTable().Rows(tmpNumPrp).Item("Dimensione"))
                    PropW += ColWidth(j)
                    NumPropW += 1
                End If
                ColAll(j) = IIf(IsDBNull(prvTabelleCol.GetDataTable().Rows(tmpNumPrp).Item("Allineamento")), 0, prvTabelleCol.GetDataTable().Rows(tmpNumPrp).Item("Allineamento"))
                tmpNumPrp += 1
            End If
        Next j

        ' Leftover header width is shared equally by the columns without a width, and only when it
        ' is not smaller than the fixed total. Example: Larghezza 500, fixed widths 100 and 200,
        ' and three other columns give 200/3. Assigning that to an Integer rounds it to 67.
        If Not IsDBNull(Tabella("Larghezza")) AndAlso NumCol > NumPropW Then
            For j = 1 To CInt(Tabella("NumColonne"))
                If ColWidth(j) = -1 And Tabella("Larghezza") >= PropW Then
                    ColWidth(j) = (Tabella("Larghezza") - PropW) / (NumCol - NumPropW)
                End If
            Next
        End If

        ' The order matters. The column pass wipes every flag above bit 15 before setting its own,
        ' the row pass then adds top and bottom borders, cell records add regions and their own
        ' borders, and RenderArea derives the shared lines last.
        UpdateBitmapFromColumn()
        UpdateBitmapFromRow()
        Dim Cella As DataRow
        For Each Cella In TabellaCelle.GetDataTable().Rows

            ' Records positioned beyond the table size are skipped; UpdateBitmapFromCell also
            ' rejects positions below 1.
            If Cella("PosCol") <= NumCol And Cella("PosRiga") <= NumRighe Then
                UpdateBitmapFromCell(Cella)
            End If
        Next
        ' Arguments are (Row, Column, Width, Height), so this covers every cell from (1,1).
        RenderArea(1, 1, NumCol, NumRighe)
        prvCelle = TabellaCelle
        ' VistaCella is built last. It shares the same analyser and property tables, so later
        ' parameter changes reach it too.
        prvVistaCella = New VistaCella(MyEnv, prvAnaTab, prvTabelleRighe, prvTabelleCol)
    End Sub
    Public Function GetVistaCella() As VistaCella
        Return prvVistaCella
    End Function

    Private Sub RenderCol()
        Dim i, iRowAtt As Integer

        For i = 1 To BordiCol.GetUpperBound(0)
            With prvTabelleCol.GetDataTable()
                If iRowAtt < .Rows.Count AndAlso (.Rows(iRowAtt)("Posizione") = i) Then
                    BordiCol(i) = .Rows(iRowAtt).Item("Bordo")
                    iRowAtt += 1
                Else
                    BordiCol(i) = 0
                End If
            End With
        Next

        For Each Colonna As DataRow In prvTabelleCol.GetDataTable().Rows()
            RenderCol(Colonna)
        Next

    End Sub

    Private Sub RenderCol(ByRef Column As DataRow)
        RenderCol(Column, 1, NumRighe)
    End Sub

    Private Sub RenderCol(ByRef Column As DataRow, ByVal FromRow As Integer, ByVal ToRow As Integer)
        Dim Riga As Integer
        Dim Mask As Integer = 0
        Dim Mask1 As Integer = 0
        Dim ColBorder As Integer = -1
        Dim Col1Border As Integer = -1
        Dim ColTemp As Integer = Column("Posizione")

        If (BordiCol(ColTemp) And &H2000) <> 0 Then
            'Aggiorna la MappaInterna di ColTemp sulle colonne ColTemp-1 e ColTemp
            If (BordiCol(ColTemp) And 2) <> 0 Then
                Mask1 = &H2000
            Else
                If (BordiCol(ColTemp - 1) And 8) = 0 Then
                    Col1Border = Not &H2000
                End If
            End If
        End If

        If (BordiCol(ColTemp) And &H8000) <> 0 Then
            If (BordiCol(ColTemp) And 8) <> 0 Then
                Mask = &H2000
            Else
                If (BordiCol(ColTemp + 1) And 2) = 0 Then
                    ColBorder = Not &H2000
                End If
            End If
        End If

        If IsDBNull(Column("Allineamento")) Then
            Mask = Mask Or &H20
        Else
            Select Case (Column("Allineamento"))
                Case 2
                    Mask = Mask Or &H40
                Case 3
                    Mask = Mask Or &H60
                Case Else
                    Mask = Mask Or &H20
            End Select
        End If

        For Riga = FromRow To ToRow
            MappaInterna(Riga, Column("Posizione")) = MappaInterna(Riga, Column("Posizione")) And &HFF9F And ColBorder Or Mask
            MappaInterna(Riga, Column("Posizione") - 1) = (MappaInterna(Riga, Column("Posizione") - 1) And Col1Border) Or Mask1
            If Not IsDBNull(Column("CodStile")) Then
                MappaStili(Riga, Column("Posizione")) = Column("CodStile")
            End If
        Next

        If (BordiCol(ColTemp) And &H1000) <> 0 Then
            If (BordiCol(ColTemp) And 1) <> 0 Then
                MappaInterna(0, ColTemp) = MappaInterna(0, ColTemp) Or &H400 Or &H100000
            Else
                MappaInterna(0, ColTemp) = MappaInterna(0, ColTemp) And Not &H100400
            End If
        End If

        If (BordiCol(ColTemp) And &H4000) <> 0 Then
            If (BordiCol(ColTemp) And 4) <> 0 Then
                MappaInterna(NumRighe, ColTemp) = MappaInterna(NumRighe, ColTemp) Or &H400 Or &H800000
            Else
                MappaInterna(NumRighe, ColTemp) = MappaInterna(NumRighe, ColTemp) And Not &H800400
            End If
        End If

    End Sub

    ''' <summary>
    ''' Sets one column's alignment, style and left/right borders over a row range, and adds the top
    ''' and bottom borders when that range reaches the table edge. Column may be Nothing. Its cells
    ''' then get left alignment and the table style. AggiornaVistaRiga uses this to reset columns
    ''' that have no property row.
    ''' </summary>
    Private Sub UpdateBitmapFromColumn(ByRef Column As DataRow, ByVal Posizione As Integer, ByVal FromRow As Integer, ByVal ToRow As Integer)
        Dim Mask As Integer
        Dim i As Integer
        Dim Val As Object

        ' A position outside 1..NumCol leaves the maps untouched.
        If Posizione > NumCol Or Posizione < 1 Then
            Exit Sub
        End If

        ' The row range is clamped into 1..NumRighe. On a 10-row table, FromRow 0 and ToRow 99
        ' become 1 and 10.
        If FromRow < 1 Then FromRow = 1
        If ToRow < 1 Then ToRow = 1
        If FromRow > NumRighe Then FromRow = NumRighe
        If ToRow > NumRighe Then ToRow = NumRighe

        Mask = 0
        ' Borders are only added here, never cleared, because the And at the cell loop has already
        ' removed every border bit of these cells.
        If (BordiCol(Posizione) And &H2000) <> 0 And (BordiCol(Posizione) And 2) <> 0 Then
            Mask = Mask Or &H4000000
        End If
        If (BordiCol(Posizione) And &H8000) <> 0 And (BordiCol(Posizione) And 8) <> 0 Then
            Mask = Mask Or &H20000000
        End If
        ' A column with no alignment gets &H20, the value ApplicaAllineamentoACella reads as left.
        If Column Is Nothing OrElse IsDBNull(Column("Allineamento")) Then
            Mask = Mask Or &H20
        Else
            Val = Column("Allineamento")
            If (Val = 2) Then
                Mask = Mask Or &H40
            ElseIf (Val = 3) Then
                Mask = Mask Or &H60
            Else
                Mask = Mask Or &H20
            End If
        End If

        For i = FromRow To ToRow
            ' &HFF9F keeps only the low 16 bits except the alignment pair. This drops every border
            ' bit and region-edge marker of the cell before the column's own bits go in. Row and
            ' cell updates must therefore run after this.
            MappaInterna(i, Posizione) = (MappaInterna(i, Posizione) And &HFF9F) Or Mask
            ' The style is reset to the table style when the column has none. Any row or cell
            ' style has to be applied again afterwards.
            If (Column Is Nothing) OrElse IsDBNull(Column("CodStile")) Then
                MappaStili(i, Posizione) = prvTabellaStile
            Else
                MappaStili(i, Posizione) = Column("CodStile")
            End If
        Next

        ' The top border is applied only when the range starts at row 1, and the bottom border
        ' only when it reaches the last row.
        If (BordiCol(Posizione) And &H1000) <> 0 And (BordiCol(Posizione) And 1) <> 0 And (FromRow <= 1) Then
            MappaInterna(1, Posizione) = MappaInterna(1, Posizione) Or &H100000
        End If
        If (BordiCol(Posizione) And &H4000) <> 0 And (BordiCol(Posizione) And 4) <> 0 And (ToRow >= NumRighe) Then
            MappaInterna(NumRighe, Posizione) = MappaInterna(NumRighe, Posizione) Or &H800000
        End If
    End Sub

    Private Sub UpdateBitmapFromColumn(ByRef Column As DataRow, ByVal FromRow As Integer, ByVal ToRow As Integer)
        UpdateBitmapFromColumn(Column, Column("Posizione"), FromRow, ToRow)
    End Sub

    Private Sub UpdateBitmapFromColumn(ByRef Column As DataRow)
        UpdateBitmapFromColumn(Column, 1, NumRighe)
    End Sub

    ''' <summary>
    ''' Reloads BordiCol from the ordered property rows, using 0 for positions without a row, then
    ''' applies every column property row to all rows. Columns with no property row keep whatever
    ''' flags they already had.
    ''' </summary>
    Private Sub UpdateBitmapFromColumn()
        Dim i, iRowAtt As Integer
        For i = 1 To BordiCol.GetUpperBound(0)
            With prvTabelleCol.GetDataTable()

                If (iRowAtt < .Rows.Count) AndAlso (.Rows(iRowAtt)("Posizione") = i) Then
                    BordiCol(i) = .Rows(iRowAtt).Item("Bordo")
                    iRowAtt += 1
                Else
                    BordiCol(i) = 0
                End If
            End With
        Next

        For Each Colonna As DataRow In prvTabelleCol.GetDataTable().Rows()
            UpdateBitmapFromColumn(Colonna)
        Next
    End Sub

    ''' <summary>
    ''' Applies one row's alignment, style and borders across a column range. Unlike the column
    ''' pass, it also clears a top or bottom border that is specified but not drawn. It sets left
    ''' and right borders only on the first and last columns.
    ''' </summary>
    Private Sub UpdateBitmapFromRow(ByRef Row As DataRow, ByVal Posizione As Integer, ByVal FromCol As Integer, ByVal ToCol As Integer)
        Dim Mask, Mask1, Mask2 As Integer
        Dim j As Integer
        Dim Val As Object

        If Posizione > NumRighe Or Posizione < 1 Then
            Exit Sub
        End If

        If FromCol < 1 Then FromCol = 1
        If ToCol < 1 Then ToCol = 1
        If FromCol > NumCol Then FromCol = NumCol
        If ToCol > NumCol Then ToCol = NumCol

        Mask = 0
        Mask2 = -1

        ' A specified side that is not drawn clears its bit through Mask2. A side that is not
        ' specified leaves the column's bits untouched.
        If (BordiRighe(Posizione) And &H1000) <> 0 Then
            If (BordiRighe(Posizione) And 1) <> 0 Then
                Mask = Mask Or &H100000
            Else
                Mask2 = Mask2 And Not &H100000
            End If
        End If
        If (BordiRighe(Posizione) And &H4000) <> 0 Then
            If (BordiRighe(Posizione) And 4) <> 0 Then
                Mask = Mask Or &H800000
            Else
                Mask2 = Mask2 And Not &H800000
            End If
        End If
        ' Without a row alignment, Mask1 is -1 and the column's alignment survives. With one,
        ' Mask1 clears &H60 before the row's value is ORed in.
        If Row Is Nothing OrElse IsDBNull(Row("Allineamento")) Then
            Mask1 = -1
        Else
            Mask1 = Not &H60
            Val = Row("Allineamento")
            If (Val = 2) Then
                Mask = Mask Or &H40
            ElseIf (Val = 3) Then
                Mask = Mask Or &H60
            Else
                Mask = Mask Or &H20
            End If
        End If

        For j = FromCol To ToCol
            ' And Mask1 And Mask2 removes what the row overrides, then Or Mask adds what it sets.
            ' Bits the row does not mention keep their column values.
            MappaInterna(Posizione, j) = (MappaInterna(Posizione, j) And Mask1 And Mask2) Or Mask
            If (Not Row Is Nothing) AndAlso Not IsDBNull(Row("CodStile")) Then
                MappaStili(Posizione, j) = Row("CodStile")
            End If
        Next

        ' CInt of a Boolean is -1 or 0, so the And keeps &H2000 only when FromCol <= 1. The left
        ' border therefore changes only when the range includes column 1.
        If (BordiRighe(Posizione) And &H2000 And CInt(FromCol <= 1)) <> 0 Then
            If (BordiRighe(Posizione) And 2) <> 0 Then
                MappaInterna(Posizione, 1) = MappaInterna(Posizione, 1) Or &H4000000
            Else
                MappaInterna(Posizione, 1) = MappaInterna(Posizione, 1) And Not &H4000000
            End If
        End If

        ' The same trick limits the right border to ranges that reach the last column.
        If (BordiRighe(Posizione) And &H8000 And CInt(ToCol >= NumCol)) <> 0 Then
            If (BordiRighe(Posizione) And 8) <> 0 Then
                MappaInterna(Posizione, NumCol) = MappaInterna(Posizione, NumCol) Or &H20000000
            Else
                MappaInterna(Posizione, NumCol) = MappaInterna(Posizione, NumCol) And Not &H20000000
            End If
        End If

    End Sub

    Private Sub UpdateBitmapFromRow(ByRef Row As DataRow, ByVal FromCol As Integer, ByVal ToCol As Integer)
        UpdateBitmapFromRow(Row, Row("Posizione"), FromCol, ToCol)
    End Sub

    Private Sub UpdateBitmapFromRow(ByRef Row As DataRow)
        UpdateBitmapFromRow(Row, 1, NumCol)
    End Sub

    ''' <summary>
    ''' Reloads BordiRighe the same way as UpdateBitmapFromColumn reloads BordiCol, then applies
    ''' each row property row across every column.
    ''' </summary>
    Private Sub UpdateBitmapFromRow()
        Dim i, iRowAtt As Integer
        For i = 1 To BordiRighe.GetUpperBound(0)
            With prvTabelleRighe.GetDataTable()
                If (iRowAtt < .Rows.Count) AndAlso (.Rows(iRowAtt)("Posizione") = i) Then
                    BordiRighe(i) = .Rows(iRowAtt).Item("Bordo")
                    iRowAtt += 1
                Else
                    BordiRighe(i) = 0
                End If
            End With
        Next

        For Each Riga As DataRow In prvTabelleRighe.GetDataTable().Rows()
            UpdateBitmapFromRow(Riga)
        Next

    End Sub

    ''' <summary>
    ''' Writes one cell record into the maps. A record with ThereIsUnion set marks its whole merged
    ''' region, with corners, edges and interior coded separately. Any other record marks a single
    ''' cell, unless that cell is already covered by a region. It also applies the cell's own
    ''' borders, alignment and positive style code.
    ''' </summary>
    Private Sub UpdateBitmapFromCell(ByRef Cella As DataRow)
        Dim Bordo As Integer
        Dim ColSpan, RowSpan As Integer
        Dim Val As Object
        Dim i, j As Integer
        Dim PosRiga, PosCol As Integer


        PosRiga = Cella("PosRiga")
        PosCol = Cella("PosCol")

        ' Records outside the table are ignored, so the callers' lower-bound checks are not needed
        ' here.
        If PosRiga < 1 Or PosRiga > NumRighe Or PosCol < 1 Or PosCol > NumCol Then Exit Sub

        ' A null Bordo counts as 0, which skips every border change below.
        Bordo = IIf(IsDBNull(Cella("Bordo")), 0, Cella("Bordo"))

        If Not IsDBNull(Cella("ThereIsUnion")) Then
            ' Spans are clipped to the table. In a 4x4 table, a record at row 2, column 3 with
            ' Larghezza 3 gives ColSpan 4+1-3 = 2, while Lunghezza 3 fits, so RowSpan stays 3.
            If PosRiga + Cella("Lunghezza") - 1 > NumRighe Then RowSpan = NumRighe + 1 - PosRiga Else RowSpan = Cella("Lunghezza")
            If PosCol + Cella("Larghezza") - 1 > NumCol Then ColSpan = NumCol + 1 - PosCol Else ColSpan = Cella("Larghezza")

            ' Mask stays 0 when the cell has no alignment, and the region loop then leaves the
            ' column and row alignment in place.
            Mask = 0

            If IsDBNull(Cella("Allineamento")) Then
                'L'allineamento di default viene preso dalle proprietà Colonna
                Mask = 0
            Else
                MappaInterna(PosRiga, PosCol) = (MappaInterna(PosRiga, PosCol) And Not &H60)

                Val = Cella("Allineamento")
                If (Val = 2) Then
                    Mask = Mask Or &H40
                ElseIf (Val = 3) Then
                    Mask = Mask Or &H60
                Else
                    Mask = Mask Or &H20
                End If

            End If

            ' Anchor, top-right, bottom-left and bottom-right are written in this order. For a 1x1
            ' region all four hit one cell. The third write clears &H80000 (it lies in &HD0000),
            ' and the fourth restores it, so the cell ends with &H7, &H20000 and &H80000.
            MappaInterna(PosRiga, PosCol) = (MappaInterna(PosRiga, PosCol) Or &H7) And Not &HF0000
            MappaInterna(PosRiga, PosCol + ColSpan - 1) = (MappaInterna(PosRiga, PosCol + ColSpan - 1) Or &H3 Or &H80000) And Not &H70000
            MappaInterna(PosRiga + RowSpan - 1, PosCol) = (MappaInterna(PosRiga + RowSpan - 1, PosCol) Or &H3 Or &H20000) And Not &HD0000
            MappaInterna(PosRiga + RowSpan - 1, PosCol + ColSpan - 1) = (MappaInterna(PosRiga + RowSpan - 1, PosCol + ColSpan - 1) Or &H3 Or &H20000 Or &H80000) And Not &H50000

            ' Each side uses the same rule as rows and columns: the high bit says the side is
            ' specified, and the low bit sets or clears that border on the two corners along the
            ' side.
            If Bordo > 0 Then
                If (Bordo And &H8000) <> 0 Then
                    If (Bordo And 8) <> 0 Then
                        MappaInterna(PosRiga, PosCol + ColSpan - 1) = MappaInterna(PosRiga, PosCol + ColSpan - 1) Or &H20000000
                        MappaInterna(PosRiga + RowSpan - 1, PosCol + ColSpan - 1) = MappaInterna(PosRiga + RowSpan - 1, PosCol + ColSpan - 1) Or &H20000000
                    Else
                        MappaInterna(PosRiga + RowSpan - 1, PosCol + ColSpan - 1) = MappaInterna(PosRiga + RowSpan - 1, PosCol + ColSpan - 1) And Not &H20000000
                        MappaInterna(PosRiga, PosCol + ColSpan - 1) = MappaInterna(PosRiga, PosCol + ColSpan - 1) And Not &H20000000
                    End If
                End If

                If (Bordo And &H2000) <> 0 Then
                    If (Bordo And 2) <> 0 Then
                        MappaInterna(PosRiga, PosCol) = MappaInterna(PosRiga, PosCol) Or &H4000000
                        MappaInterna(PosRiga + RowSpan - 1, PosCol) = MappaInterna(PosRiga + RowSpan - 1, PosCol) Or &H4000000
                    Else
                        MappaInterna(PosRiga, PosCol) = MappaInterna(PosRiga, PosCol) And Not &H4000000
                        MappaInterna(PosRiga + RowSpan - 1, PosCol) = MappaInterna(PosRiga + RowSpan - 1, PosCol) And Not &H4000000
                    End If
                End If

                If (Bordo And &H4000) <> 0 Then
                    If (Bordo And 4) <> 0 Then
                        MappaInterna(PosRiga + RowSpan - 1, PosCol) = MappaInterna(PosRiga + RowSpan - 1, PosCol) Or &H800000
                        MappaInterna(PosRiga + RowSpan - 1, PosCol + ColSpan - 1) = MappaInterna(PosRiga + RowSpan - 1, PosCol + ColSpan - 1) Or &H800000
                    Else
                        MappaInterna(PosRiga + RowSpan - 1, PosCol) = MappaInterna(PosRiga + RowSpan - 1, PosCol) And Not &H800000
                        MappaInterna(PosRiga + RowSpan - 1, PosCol + ColSpan - 1) = MappaInterna(PosRiga + RowSpan - 1, PosCol + ColSpan - 1) And Not &H800000
                    End If
                End If

                If (Bordo And &H1000) <> 0 Then
                    If (Bordo And 1) <> 0 Then
                        MappaInterna(PosRiga, PosCol) = MappaInterna(PosRiga, PosCol) Or &H100000
                        MappaInterna(PosRiga, PosCol + ColSpan - 1) = MappaInterna(PosRiga, PosCol + ColSpan - 1) Or &H100000
                    Else
                        MappaInterna(PosRiga, PosCol) = MappaInterna(PosRiga, PosCol) And Not &H100000
                        MappaInterna(PosRiga, PosCol + ColSpan - 1) = MappaInterna(PosRiga, PosCol + ColSpan - 1) And Not &H100000
                    End If
                End If
            End If

            ' These are the middle rows of the left and right edges. The masks keep the outer
            ' border bit of that side, and 3 marks them as region cells. The right edge also gets
            ' &H80000 as the region's right-column marker. Bordo then sets or clears that side's
            ' border.
            For i = 1 To RowSpan - 2
                MappaInterna(PosRiga + i, PosCol) = MappaInterna(PosRiga + i, PosCol) And &H1C0AFFFF Or 3
                If (Bordo And &H2000) <> 0 Then
                    If (Bordo And 2) <> 0 Then
                        MappaInterna(PosRiga + i, PosCol) = MappaInterna(PosRiga + i, PosCol) Or &H4000000
                    Else
                        MappaInterna(PosRiga + i, PosCol) = MappaInterna(PosRiga + i, PosCol) And Not &H4000000
                    End If
                End If
                MappaInterna(PosRiga + i, PosCol + ColSpan - 1) = MappaInterna(PosRiga + i, PosCol + ColSpan - 1) And Not &H1FF70000 Or &H80003
                If (Bordo And &H8000) <> 0 Then
                    If (Bordo And 8) <> 0 Then
                        MappaInterna(PosRiga + i, PosCol + ColSpan - 1) = MappaInterna(PosRiga + i, PosCol + ColSpan - 1) Or &H20000000
                    Else
                        MappaInterna(PosRiga + i, PosCol + ColSpan - 1) = MappaInterna(PosRiga + i, PosCol + ColSpan - 1) And Not &H20000000
                    End If
                End If
            Next

            ' These are the middle columns of the top and bottom edges. Bottom cells get &H20000
            ' as the bottom-row marker, and top and bottom borders follow Bordo.
            For i = 1 To ColSpan - 2
                MappaInterna(PosRiga, PosCol + i) = MappaInterna(PosRiga, PosCol + i) And &H70FFFF Or 3
                If (Bordo And &H1000) <> 0 Then
                    If (Bordo And 1) <> 0 Then
                        MappaInterna(PosRiga, PosCol + i) = MappaInterna(PosRiga, PosCol + i) Or &H100000
                    Else
                        MappaInterna(PosRiga, PosCol + i) = MappaInterna(PosRiga, PosCol + i) And Not &H100000
                    End If
                End If
                MappaInterna(PosRiga + RowSpan - 1, PosCol + i) = MappaInterna(PosRiga + RowSpan - 1, PosCol + i) And &H38FFFFF Or &H20003
                If (Bordo And &H4000) <> 0 Then
                    If (Bordo And 4) <> 0 Then
                        MappaInterna(PosRiga + RowSpan - 1, PosCol + i) = MappaInterna(PosRiga + RowSpan - 1, PosCol + i) Or &H800000
                    Else
                        MappaInterna(PosRiga + RowSpan - 1, PosCol + i) = MappaInterna(PosRiga + RowSpan - 1, PosCol + i) And Not &H800000
                    End If
                End If
            Next

            ' Interior cells are ANDed with &H3FF, which drops every bit from &H400 up, so no
            ' border or derived line shows inside the region. When the cell has its own alignment,
            ' Mask replaces the alignment of every cell in the region.
            For i = 0 To RowSpan - 1
                For j = 0 To ColSpan - 1
                    If i > 0 And i < RowSpan - 1 And (j > 0 And j < ColSpan - 1) Then
                        MappaInterna(PosRiga + i, PosCol + j) = (MappaInterna(PosRiga + i, PosCol + j) Or 3) And &H3FF
                    End If
                    If Mask > 0 Then
                        MappaInterna(PosRiga + i, PosCol + j) = MappaInterna(PosRiga + i, PosCol + j) And Not &H60 Or Mask
                    End If
                Next
            Next
        Else
            'Devo resettare il bordo se lo aveva
            If CInt(Not (CBool(MappaInterna(PosRiga, PosCol) And 2))) Then
                ' Runs only when bit 2 is clear, so a cell already covered by a merged region
                ' keeps that region's marks. A plain cell is marked as its own 1x1 region with &H1
                ' plus both edge markers, then takes its own borders by the specified/drawn rule.
                MappaInterna(PosRiga, PosCol) = MappaInterna(PosRiga, PosCol) Or &H1 Or &H20000 Or &H80000
                If Bordo > 0 Then
                    If (Bordo And &H8000) <> 0 Then
                        If (Bordo And 8) <> 0 Then
                            MappaInterna(PosRiga, PosCol) = MappaInterna(PosRiga, PosCol) Or &H20000000
                        Else
                            MappaInterna(PosRiga, PosCol) = MappaInterna(PosRiga, PosCol) And Not &H20000000
                        End If
                    End If
                    If (Bordo And &H2000) <> 0 Then
                        If (Bordo And 2) <> 0 Then
                            MappaInterna(PosRiga, PosCol) = MappaInterna(PosRiga, PosCol) Or &H4000000
                        Else
                            MappaInterna(PosRiga, PosCol) = MappaInterna(PosRiga, PosCol) And Not &H4000000
                        End If
                    End If
                    If (Bordo And &H4000) <> 0 Then
                        If (Bordo And 4) <> 0 Then
                            MappaInterna(PosRiga, PosCol) = MappaInterna(PosRiga, PosCol) Or &H800000
                        Else
                            MappaInterna(PosRiga, PosCol) = MappaInterna(PosRiga, PosCol) And Not &H800000
                        End If
                    End If
                    If (Bordo And &H1000) <> 0 Then
                        If (Bordo And 1) <> 0 Then
                            MappaInterna(PosRiga, PosCol) = MappaInterna(PosRiga, PosCol) Or &H100000
                        Else
                            MappaInterna(PosRiga, PosCol) = MappaInterna(PosRiga, PosCol) And Not &H100000
                        End If
                    End If
                End If

                ' The cell's own alignment replaces whatever the column or row set.
                If Not IsDBNull(Cella("Allineamento")) Then
                    MappaInterna(PosRiga, PosCol) = MappaInterna(PosRiga, PosCol) And Not &H60
                    Val = Cella("Allineamento")
                    If (Val = 2) Then
                        MappaInterna(PosRiga, PosCol) = MappaInterna(PosRiga, PosCol) Or &H40
                    ElseIf (Val = 3) Then
                        MappaInterna(PosRiga, PosCol) = MappaInterna(PosRiga, PosCol) Or &H60
                    Else
                        MappaInterna(PosRiga, PosCol) = MappaInterna(PosRiga, PosCol) Or &H20
                    End If
                End If
            End If
        End If
        ' Only a positive CodStile overrides the style. A null or 0 code leaves the column or row
        ' style in place.
        If Not Cella("CodStile") Is DBNull.Value AndAlso Cella("CodStile") > 0 Then
            MappaStili(PosRiga, PosCol) = Cella("CodStile")
        End If
    End Sub
    ''' <summary>
    ''' Recomputes the derived line flags for an area. &amp;H400 means a line under the cell: the
    ''' cell's bottom border or the top border of the cell below. &amp;H2000 means a line on its
    ''' right: the cell's right border or the left border of the next cell. The row above and the
    ''' column to the left of the area are refreshed too, because their lines depend on the area's
    ''' top and left borders.
    ''' </summary>
    Private Sub RenderArea(ByVal Row As Integer, ByVal Column As Integer, ByVal Width As Integer, ByVal Height As Integer)
        Dim i, j As Integer

        For i = Row To Row + Height - 1
            For j = Column To Column + Width - 1
                ' Clears bits &H400 to &H8000 so each derived flag is rebuilt from the current
                ' border bits.
                MappaInterna(i, j) = MappaInterna(i, j) And Not &HFC00
                ' In the last row, only the cell's own bottom border counts, since there is no row
                ' below to read.
                If (((MappaInterna(i, j) And &H800000) <> 0) OrElse ((i < NumRighe) AndAlso ((MappaInterna(i + 1, j) And &H100000) <> 0))) Then
                    MappaInterna(i, j) = MappaInterna(i, j) Or &H400
                End If
                If (((MappaInterna(i, j) And &H20000000) <> 0) OrElse (j < NumCol) AndAlso (MappaInterna(i, j + 1) And &H4000000) <> 0) Then
                    MappaInterna(i, j) = MappaInterna(i, j) Or &H2000
                End If
                ' At the area's first column, the cell to the left, possibly edge column 0, loses
                ' &H2000 to &H8000. It gets &H2000 back when either side of the shared edge has a
                ' border.
                If j = Column Then
                    MappaInterna(i, j - 1) = MappaInterna(i, j - 1) And Not &HE000
                    If (MappaInterna(i, j) And &H4000000) <> 0 OrElse (MappaInterna(i, j - 1) And &H20000000) <> 0 Then
                        MappaInterna(i, j - 1) = MappaInterna(i, j - 1) Or &H2000
                    End If
                End If
                ' At the first row, the cell above, possibly edge row 0, is refreshed the same way
                ' through &H400.
                If i = Row Then
                    MappaInterna(i - 1, j) = MappaInterna(i - 1, j) And Not &H1C00
                    If (MappaInterna(i, j) And &H100000) <> 0 OrElse (MappaInterna(i - 1, j) And &H800000) <> 0 Then
                        MappaInterna(i - 1, j) = MappaInterna(i - 1, j) Or &H400
                    End If
                End If
            Next
        Next
    End Sub
    Private Sub RenderRighe()
        Dim i, iRowAtt As Integer
        For i = 1 To BordiRighe.GetUpperBound(0)
            With prvTabelleRighe.GetDataTable()

                If iRowAtt < .Rows.Count AndAlso (.Rows(iRowAtt)("Posizione") = i) Then
                    BordiRighe(i) = .Rows(iRowAtt).Item("Bordo")
                    iRowAtt += 1
                Else
                    BordiRighe(i) = 0
                End If
            End With
        Next

        For Each Riga As DataRow In prvTabelleRighe.GetDataTable().Rows()
            RenderRighe(Riga)
        Next
    End Sub
    Private Sub RenderRighe(ByRef Row As DataRow)
        RenderRighe(Row, 1, NumCol)
    End Sub
    Private Sub RenderRighe(ByRef Row As DataRow, ByVal FromColumn As Integer, ByVal ToColumn As Integer)
        Dim j As Integer
        Dim Mask As Integer = 0
        Dim Mask1 As Integer = 0
        Dim RowBorder As Integer = -1
        Dim Row1Border As Integer = -1
        Dim RowTemp As Integer = Row("Posizione")

        If (BordiRighe(RowTemp) And &H1000) <> 0 Then
            'Aggiorna la MappaInterna di RowTemp sulle righe RowTemp-1 e RowTemp
            If (BordiRighe(RowTemp) And 1) <> 0 Then
                Mask1 = &H400
            Else
                If (BordiRighe(RowTemp - 1) And 4) = 0 Then
                    Row1Border = Not &H400
                End If
            End If
        End If

        If (BordiRighe(RowTemp) And &H4000) <> 0 Then
            If (BordiRighe(RowTemp) And 4) <> 0 Then
                Mask = &H400
            Else
                If (BordiRighe(RowTemp + 1) And 1) = 0 Then
                    RowBorder = Not &H400
                End If
            End If
        End If

        For j = FromColumn To ToColumn
            If Not IsDBNull(Row("Allineamento")) Then
                MappaInterna(Row("Posizione"), j) = (MappaInterna(Row("Posizione"), j) And Not &H60)
                Select Case (Row("Allineamento"))
                    Case 2
                        MappaInterna(Row("Posizione"), j) = (MappaInterna(Row("Posizione"), j) Or &H40)
                    Case 3
                        MappaInterna(Row("Posizione"), j) = (MappaInterna(Row("Posizione"), j) Or &H60)
                    Case Else
                        MappaInterna(Row("Posizione"), j) = (MappaInterna(Row("Posizione"), j) Or &H20)
                End Select
            End If
            MappaInterna(Row("Posizione"), j) = MappaInterna(Row("Posizione"), j) And RowBorder Or Mask
            MappaInterna(Row("Posizione") - 1, j) = MappaInterna(Row("Posizione") - 1, j) And Row1Border Or Mask1
            If Not IsDBNull(Row("CodStile")) Then
                MappaStili(Row("Posizione"), j) = Row("CodStile")
            End If
        Next

        If (FromColumn <= 1) AndAlso (BordiRighe(RowTemp) And &H2000) <> 0 Then
            If (BordiRighe(RowTemp) And 2) <> 0 Then
                MappaInterna(RowTemp, 0) = MappaInterna(RowTemp, 0) Or &H2000 Or &H4000000
            Else
                MappaInterna(RowTemp, 0) = MappaInterna(RowTemp, 0) And Not &H4002000
            End If
        End If

        If (ToColumn >= NumCol) AndAlso (BordiRighe(RowTemp) And &H8000) <> 0 Then
            If (BordiRighe(RowTemp) And 8) <> 0 Then
                MappaInterna(RowTemp, NumCol) = MappaInterna(RowTemp, NumCol) Or &H2000 Or &H20000000
            Else
                MappaInterna(RowTemp, NumCol) = MappaInterna(RowTemp, NumCol) And Not &H20002000
            End If
        End If

    End Sub
    ''' <summary>
    ''' Besides keeping the value, this sets the analyser's StampaBilancio.Divisa. AggiornaVista
    ''' passes the value to VistaCella on its next run, and ContenutoCella uses it to choose between
    ''' Valore1 and Valore2.
    ''' </summary>
    Public Property TipoImporto() As Analizzatore.TipiImporto
        Get
            Return prvTipoImporto
        End Get
        Set(ByVal value As Analizzatore.TipiImporto)
            prvTipoImporto = value
            prvAnaTab.Parameter("StampaBilancio.Divisa") = value
        End Set
    End Property
    Public Property TipoBilRif() As CategoriaBilancio
        Get
            Return prvTipoBilRif
        End Get
        Set(ByVal value As CategoriaBilancio)
            ' Only the analyser's StampaBilancio.TipoBilRif parameter changes; nothing in this
            ' class reads prvTipoBilRif except the getter.
            prvTipoBilRif = value
            prvAnaTab.Parameter("StampaBilancio.TipoBilRif") = value
        End Set
    End Property
    ''' <summary>
    ''' The Escludi* properties store their Char directly in the analyser parameter of the same
    ''' name; the constructor starts each at "F". Getting one converts the stored parameter back
    ''' with CChar.
    ''' </summary>
    Public Property EscludiCommenti() As Char
        Get
            Return CChar(prvAnaTab.Parameter("StampaBilancio.EscludiCommenti"))
        End Get
        Set(ByVal value As Char)
            prvAnaTab.Parameter("StampaBilancio.EscludiCommenti") = value
        End Set
    End Property
    Public Property EscludiSottoconti() As Char
        Get
            Return CChar(prvAnaTab.Parameter("StampaBilancio.EscludiSottoconti"))
        End Get
        Set(ByVal value As Char)
            prvAnaTab.Parameter("StampaBilancio.EscludiSottoconti") = value
        End Set
    End Property
    Public Property EscludiSottocontiAZero() As Char
        Get
            Return CChar(prvAnaTab.Parameter("StampaBilancio.EscludiSottocontiAZero"))
        End Get
        Set(ByVal value As Char)
            prvAnaTab.Parameter("StampaBilancio.EscludiSottocontiAZero") = value
        End Set
    End Property
    Public Property EscludiContiAZero() As Char
        Get
            Return CChar(prvAnaTab.Parameter("StampaBilancio.EscludiContiAZero"))
        End Get
        Set(ByVal value As Char)
            prvAnaTab.Parameter("StampaBilancio.EscludiContiAZero") = value
        End Set
    End Property
    Public Property EscludiSoloContiConTuttiSottocontiAZero() As Char
        Get
            Return CChar(prvAnaTab.Parameter("StampaBilancio.EscludiSoloContiConTuttiSottocontiAZero"))
        End Get
        Set(ByVal value As Char)
            prvAnaTab.Parameter("StampaBilancio.EscludiSoloContiConTuttiSottocontiAZero") = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the live display table, not a copy. Its values exist only after AggiornaVista or
    ''' AggiornaValoreCella has run.
    ''' </summary>
    Function GetTable() As DataTable
        Return prvTempTab
    End Function
    Sub AggiornaVista(ByRef Tabella As DETabellaCelle)
        ' The one-argument form always clears the analyser cache before refreshing.
        AggiornaVista(Tabella, True)
    End Sub
    Sub AggiornaVista(ByRef Tabella As DETabellaCelle, ByVal ClearCache As Boolean)
        Dim i, PosRiga, PosCol As Integer
        Dim Row, Cella As DataRow

        If ClearCache Then
            prvAnaTab.ClearCache()
        End If
        'Controlla se è cambiato il tipo di rappresentazione dei numeri
        prvVistaCella.TipoImporto = prvTipoImporto
        For i = 0 To Tabella.GetDataTable().Rows.Count - 1
            Cella = Tabella.GetDataTable().Rows(i)
            PosRiga = Cella("PosRiga")
            PosCol = Cella("PosCol")

            ' Records past the table size are skipped. Row and column are 1-based, so the
            ' DataTable is indexed with PosRiga-1 and PosCol-1.
            If PosRiga <= NumRighe And PosCol <= NumCol Then

                ' The third argument asks VistaCella to calculate only when the table is not in
                ' structure mode.
                prvTempTab.Rows(PosRiga - 1).Item(PosCol - 1) = prvVistaCella.AggiornaVistaCella(Cella, prvRiduzioneCifre, Not IsTabStrutt)

                'Se c'è errore setta bitmap interna
                If (Not IsTabStrutt) AndAlso Cella.RowState <> DataRowState.Detached AndAlso prvVistaCella.ControllaCella(Cella, 0, Not IsTabStrutt) <> VistaCella.ErroreFormulaControllo.NESSUNO Then
                    ' &H100 is set here and nowhere else in this class. RenderArea and the region
                    ' masks keep it, so it lasts until ResetCellRegion zeroes the cell or an
                    ' insert or delete reallocates the map.
                    MappaInterna(Cella("PosRiga"), Cella("PosCol")) = MappaInterna(Cella("PosRiga"), Cella("PosCol")) Or &H100
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Refreshes one display value from the first cell record at that 1-based position. A position
    ''' without a record is set to DBNull.
    ''' </summary>
    Sub AggiornaValoreCella(ByVal Riga As Integer, ByVal Colonna As Integer)
        Dim tmpRow() As DataRow

        tmpRow = prvCelle.GetDataTable.Select("PosRiga=" & Riga.ToString & " And PosCol=" & Colonna.ToString)
        If tmpRow.Length > 0 Then
            prvTempTab.Rows(Riga - 1).Item(Colonna - 1) = prvVistaCella.AggiornaVistaCella(tmpRow(0), prvRiduzioneCifre, Not IsTabStrutt)
        Else
            prvTempTab.Rows(Riga - 1).Item(Colonna - 1) = DBNull.Value
        End If
    End Sub
    Function DetTipoFormula(ByRef Formula As String) As TipoFormula
        Dim RootNode As Object, NodeMess As String

        ' An empty formula falls through and returns the enum's zero value. A parse exception
        ' means Indeterminata, a null result Null, and IsNumeric separates Numero from
        ' Stringa.
        If Not Formula = "" Then
            NodeMess = Formula
            Try
                RootNode = prvAnaTab.Analizza(NodeMess)
            Catch ex As Exception
                RootNode = Nothing
                Return TipoFormula.Indeterminata
            End Try
            If IsDBNull(RootNode) OrElse RootNode Is Nothing Then
                Return TipoFormula.Null
            End If
            If IsNumeric(RootNode) Then
                Return TipoFormula.Numero
            End If
            Return TipoFormula.Stringa
        End If
    End Function

    Sub CalcolaTabella(ByRef Tabella As DETabellaCelle)
        Dim Row As DataRow
        prvAnaTab.ClearCache()
        For Each Row In Tabella.GetDataTable().Rows
            ' A text cell's formula result is the Contenuto the view's calculation wrote and
            ' accepted: assigning it to itself marks the row changed, so Update stores the text.
            If Row("TipoContenuto") = DETabellaCelle.TipiContenuto.Testo And Row("Formula") & "" <> "" Then
                Row("Contenuto") = Row("Contenuto")
            End If
            ' Number and currency cells (the types above Testo) have the amounts the view calculated,
            ' PValore1 and PValore2, copied into Valore1 and Valore2 before Update writes the table.
            If Row("TipoContenuto") > DETabellaCelle.TipiContenuto.Testo Then
                Row("Valore1") = Row("PValore1")
                Row("Valore2") = Row("PValore2")
            End If
        Next
        Tabella.Update()
    End Sub
    ''' <summary>
    ''' Uses the cell table the view was built with.
    ''' </summary>
    Sub CalcolaTabella()
        CalcolaTabella(prvCelle)
    End Sub

    ''' <summary>
    ''' VistaCella computes PValore1 and PValore2, and both are copied into the stored Valore1 and
    ''' Valore2 of this one record.
    ''' </summary>
    Sub CalcolaCella(ByRef Cella As DataRow)
        prvVistaCella.CalcolaCella(Cella, prvRiduzioneCifre)
        Cella("Valore1") = Cella("PValore1")
        Cella("Valore2") = Cella("PValore2")
    End Sub
    ''' <summary>
    ''' Returns the header row the view was built from, through TabelleTeste.GetCurrentRow.
    ''' </summary>
    Function LeggiInfoTabella() As DataRow
        Return prvTestaTab.GetCurrentRow
    End Function
    ''' <summary>
    ''' Looks up the row or column property at that position. A missing row, or a null
    ''' TipoVisibilita, gives Sempre.
    ''' </summary>
    Function LeggiTipoVisibilita(ByVal Tipo As AppDBBaseClass.TabelleRigheCol.Tipo, ByVal Posizione As Integer) As DETabelleRigheCol.TipoVisibilita
        Dim Riga() As DataRow

        If Tipo = AppDBBaseClass.TabelleRigheCol.Tipo.Colonna Then
            Riga = prvTabelleCol.GetDataTable().Select("Posizione=" & Posizione.ToString)
        Else
            Riga = prvTabelleRighe.GetDataTable().Select("Posizione=" & Posizione.ToString)
        End If
        If Riga.Length > 0 Then
            Return IIf(IsDBNull(Riga(0)("TipoVisibilita")), DETabelleRigheCol.TipoVisibilita.Sempre, Riga(0)("TipoVisibilita"))
        End If
        Return DETabelleRigheCol.TipoVisibilita.Sempre
    End Function
    Function LeggiInfoCella(ByVal Riga As Integer, ByVal Colonna As Integer) As Integer
        Return MappaInterna(Riga, Colonna)
    End Function
    ''' <summary>
    ''' Returns the map array itself, so any write through it changes this view's flags.
    ''' </summary>
    Function LeggiInfoCella() As Integer(,)
        Return MappaInterna
    End Function
    ''' <summary>
    ''' An unknown style code falls back to key 0. If the cache has no 0 entry either, the Hashtable
    ''' yields Nothing, which becomes an empty CellStyle.
    ''' </summary>
    Function LeggiStileCella(ByVal Riga As Integer, ByVal Colonna As Integer) As CellStyle
        If CacheStili.Contains(MappaStili(Riga, Colonna)) Then
            Return CacheStili(MappaStili(Riga, Colonna))
        Else
            Return CacheStili(CInt(0))
        End If
    End Function
    Function LeggiStileCella() As Integer(,)
        Return MappaStili
    End Function
    ''' <summary>
    ''' -1 means the header sets no row height.
    ''' </summary>
    Function LeggiAltezzaRighe(ByVal Riga As Integer) As Integer
        Return RowHeight(Riga)
    End Function
    ''' <summary>
    ''' -1 means no width. ExportToExcel leaves such columns at the sheet's default width.
    ''' </summary>
    Function LeggiLarghezzaCol(ByVal Colonna As Integer) As Integer
        Return ColWidth(Colonna)
    End Function
    Function LeggiAllineamentoColonna(ByVal Colonna As Integer) As Integer
        Return ColAll(Colonna)
    End Function

    ''' <summary>
    ''' Searches the loaded merge regions, which use X as the column and Y as the row, for the first
    ''' one overlapping the 1x1 rectangle at that cell. When none overlaps, the function ends
    ''' without a Return and gives an empty Rectangle.
    ''' </summary>
    Function LeggiInfoCellaUnione(ByVal riga As Integer, ByVal Colonna As Integer) As System.Drawing.Rectangle
        Dim TmpRegion, FilterRegion As System.Drawing.Rectangle
        FilterRegion = New Rectangle(Colonna, riga, 1, 1)
        For Each TmpRegion In prvCelleUnione.GetCellRegion
            If TmpRegion.IntersectsWith(FilterRegion) Then
                Return TmpRegion
            End If
        Next
    End Function
    Function RuotaInStampa() As Boolean
        Return False
    End Function
    ''' <summary>
    ''' Zeroes every flag, alignment included, for Lung rows and Larg columns starting at (Riga,
    ''' Col). Nothing is re-rendered, so the caller must rebuild the area with the AggiornaVista*
    ''' methods.
    ''' </summary>
    Sub ResetCellRegion(ByVal Riga As Integer, ByVal Col As Integer, ByVal Larg As Integer, ByVal Lung As Integer)
        Dim i, j As Integer
        For i = Riga To Riga + Lung - 1
            For j = Col To Col + Larg - 1
                MappaInterna(i, j) = 0
            Next
        Next
    End Sub

    ''' <summary>
    ''' Same text as the three-argument form, with the decimal count discarded.
    ''' </summary>
    Public Function ContenutoCella(ByVal Riga As Integer, ByVal Colonna As Integer) As String
        Dim NumDec As Integer
        Return ContenutoCella(Riga, Colonna, NumDec)
    End Function
    ''' <summary>
    ''' True only when the row has at least one cell record and every Numero and Formula value in
    ''' it is null or zero. Numero cells never count, and a row with no records returns False.
    ''' </summary>
    Function ContenutoRigaZero(ByVal Riga As Integer) As Boolean
        Dim RowList() As DataRow, Row As DataRow

        RowList = prvCelle.GetDataTable.Select("PosRiga=" & Riga.ToString)
        If RowList.Length > 0 Then
            For Each Row In RowList
                Select Case (Row("TipoContenuto"))
                    Case DETabellaCelle.TipiContenuto.Testo
                    ' Testo cells are ignored. A Numero cell with a non-zero Valore1 ends the
                    ' check with False. A Formula cell is judged on Valore1 under PRIMA_DIVISA and
                    ' on Valore2 otherwise.
                    Case DETabellaCelle.TipiContenuto.Numero
                        If Not CBool(IsDBNull(Row("Valore1"))) AndAlso CBool(Not (Row("Valore1") = 0)) Then Return False
                    Case DETabellaCelle.TipiContenuto.Formula
                        If prvTipoImporto = Analizzatore.TipiImporto.PRIMA_DIVISA Then
                            If Not CBool(IsDBNull(Row("Valore1"))) AndAlso CBool(Not (Row("Valore1") = 0)) Then Return False
                        Else
                            If Not CBool(IsDBNull(Row("Valore2"))) AndAlso CBool(Not (Row("Valore2") = 0)) Then Return False
                        End If
                End Select
            Next
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Same rule as ContenutoRigaZero, over the cell records of one column: True only when at least
    ''' one record exists and none holds a non-zero value.
    ''' </summary>
    Function ContenutoColonnaZero(ByVal Colonna As Integer) As Boolean
        Dim RowList() As DataRow, Row As DataRow

        RowList = prvCelle.GetDataTable.Select("PosCol=" & Colonna.ToString)
        If RowList.Length > 0 Then
            For Each Row In RowList
                Select Case (Row("TipoContenuto"))
                    Case DETabellaCelle.TipiContenuto.Testo
                    Case DETabellaCelle.TipiContenuto.Numero
                        If Not CBool(IsDBNull(Row("Valore1"))) AndAlso CBool(Not (Row("Valore1") = 0)) Then Return False
                    Case DETabellaCelle.TipiContenuto.Formula
                        If prvTipoImporto = Analizzatore.TipiImporto.PRIMA_DIVISA Then
                            If Not CBool(IsDBNull(Row("Valore1"))) AndAlso CBool(Not (Row("Valore1") = 0)) Then Return False
                        Else
                            If Not CBool(IsDBNull(Row("Valore2"))) AndAlso CBool(Not (Row("Valore2") = 0)) Then Return False
                        End If
                End Select
            Next
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Returns the display text for one cell and passes out the decimal count it used. The count
    ''' comes from the column, then the row, then the cell, each later non-negative value overriding
    ''' the earlier one. Example: column 2, row 0 and cell -1 give 0 decimals. The count is -1 when
    ''' no level sets it.
    ''' </summary>
    Function ContenutoCella(ByVal Riga As Integer, ByVal Colonna As Integer, ByRef NumeroDecimali As Integer) As String
        Dim RetValue As String
        Dim Cella() As DataRow, ColProp() As DataRow, RowProp() As DataRow
        Dim StrFormato As String
        Dim NumDec As Integer

        StrFormato = ""
        NumDec = -1
        ColProp = prvTabelleCol.GetDataTable.Select("Posizione=" & Colonna.ToString)
        RowProp = prvTabelleRighe.GetDataTable.Select("Posizione=" & Riga.ToString)
        Cella = prvCelle.GetDataTable.Select("PosRiga=" & Riga.ToString & " And PosCol=" & Colonna.ToString)
        If ColProp.Length > 0 AndAlso Not IsDBNull(ColProp(0).Item("NumeroDecimali")) AndAlso ColProp(0).Item("NumeroDecimali") > -1 Then
            NumDec = ColProp(0).Item("NumeroDecimali")
        End If
        If RowProp.Length > 0 AndAlso Not IsDBNull(RowProp(0).Item("NumeroDecimali")) AndAlso RowProp(0).Item("NumeroDecimali") > -1 Then
            NumDec = RowProp(0).Item("NumeroDecimali")
        End If

        If Cella.Length > 0 Then
            If Not IsDBNull(Cella(0).Item("NumeroDecimali")) AndAlso Cella(0).Item("NumeroDecimali") > -1 Then
                NumDec = Cella(0).Item("NumeroDecimali")
            End If
            Select Case (Cella(0)("TipoContenuto"))
                Case DETabellaCelle.TipiContenuto.Testo
                    RetValue = IIf(IsDBNull(Cella(0).Item("Contenuto")), "", Cella(0).Item("Contenuto"))
                Case DETabellaCelle.TipiContenuto.Numero
                    ' Null and zero both show as an empty string, so a zero amount is never
                    ' printed.
                    If Not CBool(IsDBNull(Cella(0).Item("Valore1"))) AndAlso CBool(Not (Cella(0).Item("Valore1") = 0)) Then
                        If Not IsDBNull(Cella(0).Item("Formato")) Then
                            RetValue = Format(Cella(0).Item("Valore1"), Cella(0).Item("Formato"))
                        ElseIf NumDec > -1 Then
                            ' With NumDec 2 the format is "#,##0.00", so 1234.5 becomes 1,234.50
                            ' under the current culture's separators.
                            StrFormato = "#,##0." & New String("0", NumDec)
                            RetValue = Format(Cella(0).Item("Valore1"), StrFormato)
                        Else
                            RetValue = Cella(0).Item("Valore1").ToString
                        End If
                    Else
                        RetValue = ""
                    End If
                Case DETabellaCelle.TipiContenuto.Formula
                    ' Formula cells show Valore1 for PRIMA_DIVISA and Valore2 for any other amount
                    ' type. A stored Formato wins over the decimals, and FormatoValuta is the last
                    ' format tried.
                    If prvTipoImporto = Analizzatore.TipiImporto.PRIMA_DIVISA Then
                        If Not CBool(IsDBNull(Cella(0).Item("Valore1"))) AndAlso CBool(Not (Cella(0).Item("Valore1") = 0)) Then
                            If Not IsDBNull(Cella(0).Item("Formato")) Then
                                RetValue = Format(Cella(0).Item("Valore1"), Cella(0).Item("Formato"))
                            ElseIf NumDec > -1 Then
                                StrFormato = "#,##0." & New String("0", NumDec)
                                RetValue = Format(Cella(0).Item("Valore1"), StrFormato)
                            ElseIf Not IsDBNull(prvAppEnv.FormatoValuta) Then
                                RetValue = Format(Cella(0).Item("Valore1"), prvAppEnv.FormatoValuta)
                            Else
                                RetValue = Cella(0).Item("Valore1").ToString
                            End If
                        Else
                            RetValue = ""
                        End If
                    Else
                        If Not CBool(IsDBNull(Cella(0).Item("Valore2"))) AndAlso CBool(Not (Cella(0).Item("Valore2") = 0)) Then
                            If Not IsDBNull(Cella(0).Item("Formato")) Then
                                RetValue = Format(Cella(0).Item("Valore2"), Cella(0).Item("Formato"))
                            ElseIf NumDec > -1 Then
                                StrFormato = "#,##0." & New String("0", NumDec)
                                RetValue = Format(Cella(0).Item("Valore2"), StrFormato)
                            ElseIf Not IsDBNull(prvAppEnv.FormatoValuta) Then
                                RetValue = Format(Cella(0).Item("Valore2"), prvAppEnv.FormatoValuta)
                            Else
                                RetValue = Cella(0).Item("Valore2").ToString
                            End If
                        Else
                            RetValue = ""
                        End If
                    End If
            End Select

        Else
            RetValue = ""
        End If
        NumeroDecimali = NumDec
        Return RetValue
    End Function
    ''' <summary>
    ''' Converts a 1-based column number to spreadsheet letters. For 28: Number becomes 27, 27 Mod
    ''' 26 = 1 gives "B", Fix(27/26)-1 = 0, then 0 gives "A", and Fix(0/26)-1 = -1 ends the loop,
    ''' giving "AB".
    ''' </summary>
    Private Function CalcColLabelFromNumber(ByVal Number As Integer) As String
        Dim Resto As Integer
        Dim NumeroStr As String

        Number -= 1
        Do
            Resto = Number Mod 26
            NumeroStr = Chr(Resto + 65) & NumeroStr
            Number = Fix(Number / 26) - 1
        Loop While Number >= 0

        Return NumeroStr
    End Function
    ''' <summary>
    ''' Reads the style table (codes above 0, plus what LoadDefaultStyle adds) and turns each row
    ''' into a CellStyle. A code already in the cache is skipped, so the first row read for a code
    ''' wins. StyleTable is disposed at the end; the fonts and brushes live on in the cache.
    ''' </summary>
    Private Sub LoadCacheStili(ByRef MyEnv As AppEnv, ByRef Cache As Hashtable)
        Dim StyleTable As New AppDBBaseClass.Stili(MyEnv.EnvConnGlobal.Conn, "Tabelle_Stili")
        Dim MyStyleFont As FontStyle
        Dim i As Integer, StrArray(2) As String

        StyleTable.WhereString = "Codice>0"
        StyleTable.GetTable()
        StyleTable.LoadDefaultStyle()
        StyleTable.MoveToFirst()
        For i = 0 To StyleTable.RecordCount
            If Not Cache.Contains(StyleTable("Codice")) Then
                Dim TmpStyle As New VistaTabella.CellStyle()
                MyStyleFont = FontStyle.Regular
                ' Each flag counts only when the field is exactly "T".
                If StyleTable("Grassetto") = "T" Then MyStyleFont = MyStyleFont Or FontStyle.Bold
                If StyleTable("Corsivo") = "T" Then MyStyleFont = MyStyleFont Or FontStyle.Italic
                If StyleTable("Sottolineato") = "T" Then MyStyleFont = MyStyleFont Or FontStyle.Underline
                If StyleTable("Barrato") = "T" Then MyStyleFont = MyStyleFont Or FontStyle.Strikeout
                ' The font size comes straight from SizeFont.
                TmpStyle.Font = New Font(StyleTable("NomeFont").ToString, StyleTable("SizeFont"), MyStyleFont)
                ' Colours are stored as "R,G,B" text with each part 0 to 255, so "255,0,0" is red.
                ' A null ForeColor or BackColor becomes 0,0,0.
                StrArray = Split(IIf(IsDBNull(StyleTable("ForeColor")), "0,0,0", StyleTable("ForeColor")), ",")
                TmpStyle.ForeColor = Color.FromArgb(StrArray(0), StrArray(1), StrArray(2))
                TmpStyle.ForeColorBrush = New SolidBrush(TmpStyle.ForeColor)
                StrArray = Split(IIf(IsDBNull(StyleTable("BackColor")), "0,0,0", StyleTable("BackColor")), ",")
                TmpStyle.BackColor = Color.FromArgb(StrArray(0), StrArray(1), StrArray(2))
                TmpStyle.BackColorBrush = New SolidBrush(TmpStyle.BackColor)
                Cache.Add(StyleTable("Codice"), TmpStyle)
            End If
            StyleTable.GetNextRow()
        Next
        StyleTable.Dispose()
    End Sub

    ''' <summary>
    ''' Rebuilds the flags of one column over all rows, in the constructor's order: column, each row
    ''' restricted to this column, cell records, then lines. When PropColonna is passed in, BordiCol
    ''' for that column is not reloaded and keeps its earlier value.
    ''' </summary>
    Sub AggiornaVistaColonna(ByVal Colonna As Integer, ByRef PropColonna As DataRow)
        Dim CellList() As DataRow, Cella As DataRow
        Dim i As Integer
        Dim Row() As DataRow

        ' With no property row at that position, BordiCol becomes 0 and PropColonna stays Nothing,
        ' so UpdateBitmapFromColumn applies left alignment and the table style.
        If PropColonna Is Nothing Then
            Row = prvTabelleCol.SelectRow("Posizione=" & Colonna.ToString)
            If Row.Length > 0 Then
                PropColonna = Row(0)
                BordiCol(Colonna) = PropColonna("Bordo")
            Else
                BordiCol(Colonna) = 0
            End If
        End If

        UpdateBitmapFromColumn(PropColonna, Colonna, 1, NumRighe)
        For Each Riga As DataRow In prvTabelleRighe.GetDataTable().Rows
            UpdateBitmapFromRow(Riga, Colonna, Colonna)
        Next

        ' Records in this column are applied first, then records that start to the left and whose
        ' PosCol+Larghezza reaches at least this column. This way a region overlapping the column
        ' marks its cells again.
        CellList = prvCelle.GetDataTable.Select("PosCol=" & Colonna)
        For i = 0 To CellList.Length - 1
            Cella = CellList(i)
            UpdateBitmapFromCell(Cella)
        Next
        CellList = prvCelle.GetDataTable.Select("PosCol<" & Colonna & " And PosCol+Larghezza>=" & Colonna)
        For i = 0 To CellList.Length - 1
            Cella = CellList(i)
            UpdateBitmapFromCell(Cella)
        Next
        ' Only this one column is re-rendered. RenderArea also refreshes the right-line flag of
        ' the column to its left.
        RenderArea(1, Colonna, 1, NumRighe)
    End Sub
    Sub AggiornaVistaColonna(ByVal Colonna As Integer)
        AggiornaVistaColonna(Colonna, Nothing)
    End Sub
    ''' <summary>
    ''' Rebuilds the flags of one row across all columns in the same order as the constructor.
    ''' Passing PropRiga skips the reload of BordiRighe for that row.
    ''' </summary>
    Sub AggiornaVistaRiga(ByVal Riga As Integer, ByRef PropRiga As DataRow)
        Dim CellList() As DataRow, Cella As DataRow
        Dim i, j, Tmp As Integer
        Dim Row() As DataRow

        If PropRiga Is Nothing Then
            Row = prvTabelleRighe.SelectRow("Posizione=" & Riga.ToString)
            If Row.Length > 0 Then
                PropRiga = Row(0)
                BordiRighe(Riga) = PropRiga("Bordo")
            Else
                BordiRighe(Riga) = 0
            End If
        End If
        Tmp = 0
        ' Walks the ordered column properties alongside j. A column without a property row is
        ' reset through the Nothing overload, so every column of the row gets a fresh alignment
        ' and style.
        For j = 1 To NumCol
            If (Tmp < prvTabelleCol.GetDataTable().Rows.Count) AndAlso (prvTabelleCol.GetDataTable().Rows(Tmp)("Posizione") = j) Then
                UpdateBitmapFromColumn(prvTabelleCol.GetDataTable().Rows(Tmp), Riga, Riga)
                Tmp += 1
            Else
                UpdateBitmapFromColumn(Nothing, j, Riga, Riga)
            End If
        Next

        UpdateBitmapFromRow(PropRiga, Riga, 1, NumCol)
        CellList = prvCelle.GetDataTable.Select("PosRiga=" & Riga)
        For i = 0 To CellList.Length - 1
            Cella = CellList(i)
            UpdateBitmapFromCell(Cella)
        Next
        ' This catches merged regions that start above and whose PosRiga+Lunghezza reaches at
        ' least this row.
        CellList = prvCelle.GetDataTable.Select("PosRiga<" & Riga & " And PosRiga+Lunghezza>=" & Riga)
        For i = 0 To CellList.Length - 1
            Cella = CellList(i)
            UpdateBitmapFromCell(Cella)
        Next

        ' Re-renders one row and refreshes the line flags of the row above it.
        RenderArea(Riga, 1, NumCol, 1)


    End Sub

    Sub AggiornaVistaRiga(ByVal Riga As Integer)
        AggiornaVistaRiga(Riga, Nothing)
    End Sub
    ''' <summary>
    ''' Rebuilds the flags of one cell, or of its whole merged region when the record has
    ''' ThereIsUnion. The property rows found for the spanned positions are returned through the
    ''' ByRef arrays. When the caller passes those arrays, they are used as given.
    ''' </summary>
    Sub AggiornaVistaCella(ByVal Riga As Integer, ByVal Colonna As Integer, ByRef PropColonna() As DataRow, ByRef PropRiga() As DataRow)
        Dim ColSpan, RowSpan As Integer
        Dim Cella, CellList() As DataRow

        CellList = prvCelle.SelectRow("PosRiga=" & Riga.ToString & " And PosCol=" & Colonna.ToString)
        If CellList.Length > 0 Then
            Cella = CellList(0)
        End If
        ' A missing record, or one without a union, counts as 1x1. Here Larghezza and Lunghezza
        ' are used unclipped.
        If Cella Is Nothing OrElse IsDBNull(Cella("ThereIsUnion")) Then
            ColSpan = 1
            RowSpan = 1
        Else
            ColSpan = Cella("Larghezza")
            RowSpan = Cella("Lunghezza")
        End If

        If PropColonna Is Nothing Then
            PropColonna = prvTabelleCol.SelectRow("Posizione>=" & Colonna.ToString & " And Posizione<=" & (Colonna + ColSpan - 1).ToString)
        End If
        If PropRiga Is Nothing Then
            PropRiga = prvTabelleRighe.SelectRow("Posizione>=" & Riga.ToString & " And Posizione<=" & (Riga + RowSpan - 1).ToString)
        End If
        ' Columns in the span that have no property row are not reset here, unlike in
        ' AggiornaVistaRiga.
        For Each TmpCol As DataRow In PropColonna
            UpdateBitmapFromColumn(TmpCol, Riga, Riga + RowSpan - 1)
        Next

        For Each TmpRiga As DataRow In PropRiga
            UpdateBitmapFromRow(TmpRiga, Colonna, Colonna + ColSpan - 1)
        Next

        If Not Cella Is Nothing Then
            UpdateBitmapFromCell(Cella)
        End If

        ' Arguments are (Row, Column, Width, Height), so the whole span is re-rendered.
        RenderArea(Riga, Colonna, ColSpan, RowSpan)
    End Sub
    Sub AggiornaVistaCella(ByVal Riga As Integer, ByVal Colonna As Integer)
        AggiornaVistaCella(Riga, Colonna, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Appends empty display rows at the end and rebuilds every map from scratch; the new rows get
    ''' the table style and the header row height. DaRiga is not used. The header's NumRighe is not
    ''' changed here, so array sizes are the header count plus the added rows.
    ''' </summary>
    Sub AggiungiRighe(ByVal DaRiga As Integer, ByVal NumeroRighe As Integer)
        Dim i, j As Integer
        Dim Row As DataRow

        For i = 1 To NumeroRighe
            prvTempTab.Rows.Add(prvTempTab.NewRow)
        Next

        NumRighe = NumRighe + NumeroRighe

        ' ReDim without Preserve empties the maps, which is why all three passes and RenderArea
        ' run again below.
        ReDim MappaInterna(0 To prvTestaTab.Item("NumRighe") + NumeroRighe, 0 To prvTestaTab.Item("NumColonne"))
        ReDim MappaStili(0 To prvTestaTab.Item("NumRighe") + NumeroRighe, 0 To prvTestaTab.Item("NumColonne"))
        ReDim RowHeight(0 To prvTestaTab.Item("NumRighe") + NumeroRighe)
        ReDim BordiRighe(0 To prvTestaTab.Item("NumRighe") + NumeroRighe + 1)
        ReDim RowHeight(0 To prvTestaTab.Item("NumRighe") + NumeroRighe)
        For i = 1 To NumRighe
            For j = 1 To prvTestaTab.Item("NumColonne")
                MappaStili(i, j) = prvTabellaStile
            Next
            If IsDBNull(prvTestaTab.Item("AltezzaRighe")) Then
                RowHeight(i) = -1
            Else
                RowHeight(i) = prvTestaTab.Item("AltezzaRighe")
            End If
        Next

        UpdateBitmapFromColumn()
        UpdateBitmapFromRow()
        For Each Row In prvCelle.GetDataTable.Rows
            If Row("PosRiga") <= NumRighe AndAlso Row("PosCol") <= NumCol Then
                UpdateBitmapFromCell(Row)
            End If
        Next

        RenderArea(1, 1, NumCol, NumRighe)

    End Sub

    Function GetIntCelleUnioneTab() As AppDBBaseClass.TabelleCelleUnione
        Return prvCelleUnione
    End Function

    ''' <summary>
    ''' Opens NumeroRighe empty rows at Posizione by moving row properties and cell records down,
    ''' then rebuilds the display table and every map. The header's NumRighe is raised last, after
    ''' the arrays were sized from its old value plus the insert.
    ''' </summary>
    Sub InserisciRighe(ByVal Posizione As Integer, ByVal NumeroRighe As Integer)
        Dim i, j As Integer
        Dim Row As DataRow
        Dim PropTab As TabelleTeste


        ' Highest positions move first, so no moved row takes a position still held by a row that
        ' has not moved yet.
        For Each Row In prvTabelleRighe.GetDataTable.Select("Posizione>=" & Posizione.ToString, "Posizione DESC")
            Row("Posizione") += NumeroRighe
        Next

        ' AcceptChanges marks the moved rows Unchanged, so the renumbering no longer shows as
        ' pending changes in these DataTables.
        prvTabelleRighe.GetDataTable.AcceptChanges()


        For Each Row In prvCelle.GetDataTable.Select("PosRiga>=" & Posizione.ToString, "PosRiga DESC")
            Row("PosRiga") += NumeroRighe
        Next

        prvCelle.GetDataTable.AcceptChanges()
        ' All display values are cleared. They stay blank until AggiornaVista runs again.
        prvTempTab.Clear()
        NumRighe = NumRighe + NumeroRighe

        For i = 1 To NumRighe
            prvTempTab.Rows.Add(prvTempTab.NewRow)
        Next

        ' Sizes use the header count, which is not raised until the end of this method. Raising it
        ' earlier would count the new rows twice.
        ReDim MappaInterna(0 To prvTestaTab.Item("NumRighe") + NumeroRighe, 0 To prvTestaTab.Item("NumColonne"))
        ReDim MappaStili(0 To prvTestaTab.Item("NumRighe") + NumeroRighe, 0 To prvTestaTab.Item("NumColonne"))
        ReDim RowHeight(0 To prvTestaTab.Item("NumRighe") + NumeroRighe)
        ReDim BordiRighe(0 To prvTestaTab.Item("NumRighe") + NumeroRighe + 1)
        ReDim RowHeight(0 To prvTestaTab.Item("NumRighe") + NumeroRighe)
        For i = 1 To NumRighe
            For j = 1 To prvTestaTab.Item("NumColonne")
                MappaStili(i, j) = prvTabellaStile
            Next
            If IsDBNull(prvTestaTab.Item("AltezzaRighe")) Then
                RowHeight(i) = -1
            Else
                RowHeight(i) = prvTestaTab.Item("AltezzaRighe")
            End If
        Next

        UpdateBitmapFromColumn()
        UpdateBitmapFromRow()
        For Each Row In prvCelle.GetDataTable.Rows
            If Row("PosRiga") <= NumRighe AndAlso Row("PosCol") <= NumCol Then
                UpdateBitmapFromCell(Row)
            End If
        Next

        RenderArea(1, 1, NumCol, NumRighe)

        ' The header is raised last; the array sizes above depend on its old value.
        PropTab = prvTestaTab
        PropTab.Item("NumRighe") += NumeroRighe
    End Sub
    ''' <summary>
    ''' Opens NumeroColonne empty columns at Posizione. Column properties and cell records are
    ''' shifted, the display table's columns and labels are rebuilt, widths are recalculated the
    ''' same way as in the constructor, and every map is rebuilt. The header's NumColonne is raised
    ''' at the end.
    ''' </summary>
    Sub InserisciColonne(ByVal Posizione As Integer, ByVal NumeroColonne As Integer)
        Dim i, j As Integer
        Dim Row As DataRow
        Dim PropTab As TabelleTeste

        ' Highest positions move first, as in InserisciRighe.
        For Each Row In prvTabelleCol.GetDataTable.Select("Posizione>=" & Posizione.ToString, "Posizione DESC")
            Row("Posizione") += NumeroColonne
        Next
        For Each Row In prvCelle.GetDataTable.Select("PosCol>=" & Posizione.ToString, "PosCol DESC")
            Row("PosCol") += NumeroColonne
        Next

        prvCelle.GetDataTable.AcceptChanges()

        ' Clearing the columns removes every display value. The new columns keep the "1".."N"
        ' names and letter captions.
        prvTempTab.Clear()
        prvTempTab.Columns.Clear()
        For i = 0 To NumCol + NumeroColonne - 1
            prvTempTab.Columns.Add((i + 1).ToString)
            prvTempTab.Columns.Item((i + 1).ToString).Caption = CalcColLabelFromNumber(i + 1)
        Next

        NumCol = NumCol + NumeroColonne

        For i = 1 To NumRighe
            prvTempTab.Rows.Add(prvTempTab.NewRow)
        Next

        ' Sizes use the header's old column count plus the insert, because the header is updated
        ' only at the end.
        ReDim MappaInterna(0 To prvTestaTab.Item("NumRighe"), 0 To prvTestaTab.Item("NumColonne") + NumeroColonne)
        ReDim MappaStili(0 To prvTestaTab.Item("NumRighe"), 0 To prvTestaTab.Item("NumColonne") + NumeroColonne)
        ReDim ColWidth(0 To prvTestaTab.Item("NumColonne") + NumeroColonne)
        ReDim ColAll(0 To prvTestaTab.Item("NumColonne") + NumeroColonne)
        ReDim BordiCol(0 To prvTestaTab.Item("NumColonne") + NumeroColonne + 1)

        Dim tmpNumPrp As Integer = 0
        Dim PropW As Decimal = 0
        Dim NumPropW As Integer = 0
        ' Same ordered walk as in the constructor. Fixed widths come from Dimensione, and the
        ' remaining header width is then shared by the other columns.
        For j = 1 To NumCol
            ColWidth(j) = -1
            ColAll(j) = 0
            If tmpNumPrp < prvTabelleCol.GetDataTable().Rows.Count AndAlso j = prvTabelleCol.GetDataTable().Rows(tmpNumPrp).Item("Posizione") Then
                If Not IsDBNull(prvTabelleCol.GetDataTable().Rows(tmpNumPrp).Item("Dimensione")) Then
                    ColWidth(j) = CInt(prvTabelleCol.GetDataTable().Rows(tmpNumPrp).Item("Dimensione"))
                    PropW += ColWidth(j)
                    NumPropW += 1
                End If
                ColAll(j) = IIf(IsDBNull(prvTabelleCol.GetDataTable().Rows(tmpNumPrp).Item("Allineamento")), 0, prvTabelleCol.GetDataTable().Rows(tmpNumPrp).Item("Allineamento"))
                tmpNumPrp += 1
            End If
        Next j
        If Not IsDBNull(prvTestaTab.Item("Larghezza")) AndAlso NumCol > NumPropW Then
            For j = 1 To NumCol
                If ColWidth(j) = -1 And prvTestaTab.Item("Larghezza") >= PropW Then
                    ColWidth(j) = (prvTestaTab.Item("Larghezza") - PropW) / (NumCol - NumPropW)
                End If
            Next
        End If

        For i = 1 To NumRighe
            For j = 1 To NumCol
                MappaStili(i, j) = prvTabellaStile
            Next
        Next

        UpdateBitmapFromColumn()
        UpdateBitmapFromRow()

        For Each Row In prvCelle.GetDataTable.Rows
            If Row("PosRiga") <= NumRighe AndAlso Row("PosCol") <= NumCol Then
                UpdateBitmapFromCell(Row)
            End If
        Next

        RenderArea(1, 1, NumCol, NumRighe)

        ' The header is raised last; the array sizes above depend on its old value.
        PropTab = prvTestaTab
        PropTab.Item("NumColonne") += NumeroColonne
    End Sub
    ''' <summary>
    ''' Removes NumeroRighe rows starting at Posizione. Their row properties and cell records are
    ''' deleted, the rows below move up, and the display table and maps are rebuilt. The header's
    ''' NumRighe is lowered last.
    ''' </summary>
    Sub EliminaRighe(ByVal Posizione As Integer, ByVal NumeroRighe As Integer)
        Dim i, j As Integer
        Dim Row As DataRow
        Dim PropTab As TabelleTeste

        ' The deleted range is [Posizione, Posizione+NumeroRighe). With Posizione 3 and
        ' NumeroRighe 2, rows 3 and 4 go.
        For Each Row In prvTabelleRighe.GetDataTable.Select("Posizione>=" & Posizione.ToString & " AND Posizione<" & (Posizione + NumeroRighe).ToString)
            Row.Delete()
        Next
        For Each Row In prvCelle.GetDataTable.Select("PosRiga>=" & Posizione.ToString & " AND PosRiga<" & (Posizione + NumeroRighe).ToString)
            Row.Delete()
        Next
        ' AcceptChanges takes the deleted property rows out of the table before the survivors are
        ' renumbered.
        prvTabelleRighe.GetDataTable.AcceptChanges()
        ' Positions move up in ascending order, so each row moves into a slot that is already
        ' free. Select leaves out rows marked Deleted, so the deleted cell records are not
        ' renumbered.
        For Each Row In prvTabelleRighe.GetDataTable.Select("Posizione>=" & Posizione.ToString, "Posizione")
            Row("Posizione") -= NumeroRighe
        Next
        For Each Row In prvCelle.GetDataTable.Select("PosRiga>=" & Posizione.ToString, "PosRiga")
            Row("PosRiga") -= NumeroRighe
        Next
        prvCelle.GetDataTable.AcceptChanges()
        prvTempTab.Clear()
        NumRighe = NumRighe - NumeroRighe

        For i = 1 To NumRighe
            prvTempTab.Rows.Add(prvTempTab.NewRow)
        Next

        ' Sizes use the header's old count minus the removed rows, because the header is lowered
        ' only at the end.
        ReDim MappaInterna(0 To prvTestaTab.Item("NumRighe") - NumeroRighe, 0 To prvTestaTab.Item("NumColonne"))
        ReDim MappaStili(0 To prvTestaTab.Item("NumRighe") - NumeroRighe, 0 To prvTestaTab.Item("NumColonne"))
        ReDim RowHeight(0 To prvTestaTab.Item("NumRighe") - NumeroRighe)
        ReDim BordiRighe(0 To prvTestaTab.Item("NumRighe") - NumeroRighe + 1)
        ReDim RowHeight(0 To prvTestaTab.Item("NumRighe") - NumeroRighe)
        For i = 1 To NumRighe
            For j = 1 To prvTestaTab.Item("NumColonne")
                MappaStili(i, j) = prvTabellaStile
            Next
            If IsDBNull(prvTestaTab.Item("AltezzaRighe")) Then
                RowHeight(i) = -1
            Else
                RowHeight(i) = prvTestaTab.Item("AltezzaRighe")
            End If
        Next

        UpdateBitmapFromColumn()
        UpdateBitmapFromRow()
        For Each Row In prvCelle.GetDataTable.Rows
            If Row("PosRiga") <= NumRighe AndAlso Row("PosCol") <= NumCol Then
                UpdateBitmapFromCell(Row)
            End If
        Next

        RenderArea(1, 1, NumCol, NumRighe)

        ' The header is lowered last; the sizes above depend on its old value.
        PropTab = prvTestaTab
        PropTab.Item("NumRighe") -= NumeroRighe

    End Sub
    ''' <summary>
    ''' Removes NumeroColonne columns starting at Posizione. It deletes their properties and cell
    ''' records, moves the later columns left, rebuilds the display table's columns with fresh
    ''' labels, and rebuilds the maps. The header's NumColonne is lowered last.
    ''' </summary>
    Sub EliminaColonne(ByVal Posizione As Integer, ByVal NumeroColonne As Integer)
        Dim i, j As Integer
        Dim Row As DataRow
        Dim PropTab As TabelleTeste


        ' The deleted range is [Posizione, Posizione+NumeroColonne).
        For Each Row In prvTabelleCol.GetDataTable.Select("Posizione>=" & Posizione.ToString & " AND Posizione<" & (Posizione + NumeroColonne).ToString)
            Row.Delete()
        Next
        For Each Row In prvCelle.GetDataTable.Select("PosCol>=" & Posizione.ToString & " AND PosCol<" & (Posizione + NumeroColonne).ToString)
            Row.Delete()
        Next


        ' AcceptChanges drops the deleted column properties before the remaining ones are
        ' renumbered.
        prvTabelleCol.GetDataTable.AcceptChanges()

        ' Ascending order moves each column into a slot that is already free.
        For Each Row In prvTabelleCol.GetDataTable.Select("Posizione>=" & Posizione.ToString, "Posizione")
            Row("Posizione") -= NumeroColonne
        Next


        For Each Row In prvCelle.GetDataTable.Select("PosCol>=" & Posizione.ToString, "PosCol")
            Row("PosCol") -= NumeroColonne
        Next

        prvCelle.GetDataTable.AcceptChanges()


        ' Display values are lost until AggiornaVista runs again.
        prvTempTab.Clear()
        prvTempTab.Columns.Clear()
        For i = 0 To NumCol - NumeroColonne - 1
            prvTempTab.Columns.Add((i + 1).ToString)
            prvTempTab.Columns.Item((i + 1).ToString).Caption = CalcColLabelFromNumber(i + 1)
        Next

        NumCol = NumCol - NumeroColonne

        For i = 1 To NumRighe
            prvTempTab.Rows.Add(prvTempTab.NewRow)
        Next

        ' Sizes use the header's old column count minus the removed columns.
        ReDim MappaInterna(0 To prvTestaTab.Item("NumRighe"), 0 To prvTestaTab.Item("NumColonne") - NumeroColonne)
        ReDim MappaStili(0 To prvTestaTab.Item("NumRighe"), 0 To prvTestaTab.Item("NumColonne") - NumeroColonne)
        ReDim ColWidth(0 To prvTestaTab.Item("NumColonne") - NumeroColonne)
        ReDim BordiCol(0 To prvTestaTab.Item("NumColonne") - NumeroColonne + 1)


        For i = 1 To NumRighe
            For j = 1 To NumCol
                MappaStili(i, j) = prvTabellaStile
            Next
        Next

        UpdateBitmapFromColumn()
        UpdateBitmapFromRow()

        For Each Row In prvCelle.GetDataTable.Rows
            If Row("PosRiga") <= NumRighe AndAlso Row("PosCol") <= NumCol Then
                UpdateBitmapFromCell(Row)
            End If
        Next

        RenderArea(1, 1, NumCol, NumRighe)

        ' The header is lowered last; the sizes above depend on its old value.
        PropTab = prvTestaTab
        PropTab.Item("NumColonne") -= NumeroColonne
    End Sub

    ''' <summary>
    ''' Passes every non-empty formula through the analyser's ReplicaFormula with the row and column
    ''' shift, and the last flag set to True. A record is written only when its text actually
    ''' changes, so records with unchanged formulas keep their row state.
    ''' </summary>
    Function RimappaFormule(ByVal PosizioneRighe As Integer, ByVal NumeroRighe As Integer, ByVal PosizioneColonne As Integer, ByVal NumeroColonne As Integer)
        Dim Formula As String
        Dim Row As DataRow

        For Each Row In prvCelle.GetDataTable.Rows
            If Not IsDBNull(Row("Formula")) AndAlso Row("Formula") <> "" Then
                Formula = prvAnaTab.ReplicaFormula(Row("Formula"), NumeroRighe, PosizioneRighe, NumeroColonne, PosizioneColonne, True)
                If Row("Formula") <> Formula Then
                    Row("Formula") = Formula
                End If

            End If
        Next
    End Function
    ''' <summary>
    ''' Note the argument order: callers give the position before the count, while the analyser
    ''' takes the count first.
    ''' </summary>
    Function RimappaFormula(ByVal Formula As String, ByVal PosizioneRighe As Integer, ByVal NumeroRighe As Integer, ByVal PosizioneColonne As Integer, ByVal NumeroColonne As Integer) As String
        Return prvAnaTab.ReplicaFormula(Formula, NumeroRighe, PosizioneRighe, NumeroColonne, PosizioneColonne, True)
    End Function
    ''' <summary>
    ''' A pass-through to the analyser's AggiornaFormula, with the same reordering of position and
    ''' count.
    ''' </summary>
    Function AggiornaFormula(ByRef Formula As String, ByVal PosizioneRighe As Integer, ByVal NumeroRighe As Integer, ByVal PosizioneColonne As Integer, ByVal NumeroColonne As Integer) As String
        Return prvAnaTab.AggiornaFormula(Formula, NumeroRighe, PosizioneRighe, NumeroColonne, PosizioneColonne)
    End Function

    ''' <summary>
    ''' Registers the spreadsheet library's licence, then exports into a new workbook under a fixed
    ''' sheet name.
    ''' </summary>
    Sub ExportToExcel(ByVal FilePath As String)
        ExcelLite.SetLicense("GEMBOX-LICENSE-KEY")
        Dim ef As New ExcelFile
        ExportToExcel(FilePath, "Rendiconto finanziario", ef)
    End Sub
    ''' <summary>
    ''' Adds a sheet named WorksheetsName to outExcelFile and saves the whole workbook to FilePath.
    ''' Widths come first, then merged ranges, then every cell's style, alignment, value and
    ''' borders. Sheet rows and columns are 0-based, so each map index is reduced by 1.
    ''' </summary>
    Sub ExportToExcel(ByVal FilePath As String, ByVal WorksheetsName As String, ByVal outExcelFile As ExcelFile)

        Dim i, j As Integer
        Dim Style As CellStyle
        Dim Info As Integer
        Dim ColWidthArr(NumCol) As Integer

        outExcelFile.Worksheets.Add(WorksheetsName)

        Dim Sheet As ExcelWorksheet = outExcelFile.Worksheets(WorksheetsName)
        Dim Cell As ExcelCell

        ' Columns with width -1 keep the sheet's default width; the others are scaled by 1322.
        For j = 1 To NumCol
            If Not LeggiLarghezzaCol(j) < 0 Then Sheet.Columns(j - 1).Width = LeggiLarghezzaCol(j) * 1322
        Next


        'Gestisce le Celle con Unione
        For i = 1 To NumRighe
            For j = 1 To NumCol

                ' Only anchor cells (&H4) start a merge. The sheet range covers the region's
                ' Height rows and Width columns from that cell.
                Info = LeggiInfoCella(i, j)
                If Info And &H4 Then
                    With LeggiInfoCellaUnione(i, j)
                        Sheet.Cells.GetSubrangeAbsolute(i - 1, j - 1, i - 1 + .Height - 1, j - 1 + .Width - 1).Merged = True
                    End With
                End If

            Next
        Next

        'Gestisce le celle senza Unione
        For i = 1 To NumRighe
            For j = 1 To NumCol
                ' Every cell, including the covered cells of a merge, gets wrap, top alignment,
                ' its style and its alignment.
                Cell = Sheet.Cells(i - 1, j - 1)
                Cell.Style.WrapText = True

                Cell.Style.VerticalAlignment = VerticalAlignmentStyle.Top

                Style = LeggiStileCella(i, j)
                ApplicaStileACella(Style, Cell)

                Info = LeggiInfoCella(i, j)
                ApplicaAllineamentoACella(Info, Cell)


                ' A value is written only to cells outside a merge and to anchor cells, so covered
                ' cells stay empty.
                If (Cell.MergedRange Is Nothing) Or (Info And &H4) Then
                    Dim myTipoContenuto As Integer = 0

                    Dim MyRowCode() As DataRow = prvCelle.GetDataTable.Select("PosRiga=" & i.ToString & " And PosCol=" & j.ToString)
                    If MyRowCode.Length <> 0 Then myTipoContenuto = CInt(MyRowCode(0).Item("TipoContenuto"))


                    ' Content type 1 and empty text are written as strings. Anything else is
                    ' parsed back from the formatted text with CDec, which reads the current
                    ' culture's separators.
                    If myTipoContenuto = 1 Or ContenutoCella(i, j) = "" Then
                        Cell.Value = ContenutoCella(i, j)
                    Else

                        ' rif. a GemBox.ExcelLite sembra non indicare il valore formattato per le celle che contengono numeri

                        Dim NumDecimali As Integer
                        ' The decimal count from ContenutoCella becomes the number format. 0 and
                        ' -1 both give "#,##0", and 2 gives "#,##0.00".
                        Cell.Value = CDec(ContenutoCella(i, j, NumDecimali))
                        If NumDecimali > 0 Then
                            Cell.Style.NumberFormat = "#,##0." & New String("0", NumDecimali)
                        Else
                            Cell.Style.NumberFormat = "#,##0"
                        End If

                    End If
                End If

                ' Each border bit becomes a thin black line on that side of the sheet cell.
                If Not ((Info And &H100000) = 0) Then
                    Cell.SetBorders(MultipleBorders.Top, Color.Black, LineStyle.Thin)
                End If
                If Not ((Info And &H800000) = 0) Then
                    Cell.SetBorders(MultipleBorders.Bottom, Color.Black, LineStyle.Thin)
                End If
                If Not ((Info And &H4000000) = 0) Then
                    Cell.SetBorders(MultipleBorders.Left, Color.Black, LineStyle.Thin)
                End If
                If Not ((Info And &H20000000) = 0) Then
                    Cell.SetBorders(MultipleBorders.Right, Color.Black, LineStyle.Thin)
                End If


            Next
        Next

        outExcelFile.SaveXls(FilePath)

    End Sub

    ''' <summary>
    ''' Copies the font name, size, the four style flags and the text colour. Font.Size in points is
    ''' multiplied by 20 before it is stored.
    ''' </summary>
    Private Sub ApplicaStileACella(ByVal Stile As CellStyle, ByRef Cella As ExcelCell)
        Cella.Style.Font.Name = Stile.Font.FontFamily.Name
        Cella.Style.Font.Size = CInt(Stile.Font.Size * 20)
        If Stile.Font.Bold Then Cella.Style.Font.Weight = ExcelFont.BoldWeight
        If Stile.Font.Italic Then Cella.Style.Font.Italic = True
        If Stile.Font.Underline Then Cella.Style.Font.UnderlineStyle = UnderlineStyle.Single
        If Stile.Font.Strikeout Then Cella.Style.Font.Strikeout = True
        Cella.Style.Font.Color = Stile.ForeColor

        ' A white background sets no fill, so those cells keep the sheet's default fill.
        If Not Stile.BackColor.ToArgb = Color.White.ToArgb Then
            Cella.Style.FillPattern.SetSolid(Stile.BackColor)
        End If
    End Sub
    Private Sub ApplicaAllineamentoACella(ByVal CellInfo As Integer, ByRef Cella As ExcelCell)
        ' The alignment bits shifted down by &H20 give 1, 2 or 3. For example, &H40 gives 2, which
        ' maps to right; 3 maps to centre, and any other value maps to left.
        Dim Alinea As Double = (CellInfo And &H60) / &H20
        If Alinea = 2 Then
            Cella.Style.HorizontalAlignment = HorizontalAlignmentStyle.Right
        Else
            If Alinea = 3 Then
                Cella.Style.HorizontalAlignment = HorizontalAlignmentStyle.Center
            Else
                Cella.Style.HorizontalAlignment = HorizontalAlignmentStyle.Left
            End If
        End If
    End Sub

    ''' <summary>
    ''' Forwards to VistaCella with the same 1-based row and column.
    ''' </summary>
    Public Sub PopTempCellValue(ByVal Riga As Integer, ByVal Colonna As Integer)
        prvVistaCella.PopTempCellValue(Riga, Colonna)
    End Sub
End Class
End Namespace
