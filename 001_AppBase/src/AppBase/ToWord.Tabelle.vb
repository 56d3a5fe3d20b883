' Renders one configured table into the active Word document through late-bound COM automation.
' TabelleToWord loads a table header and its cells from the database, from the passed connection
' or, for layout notes, from the global one. It builds a VistaTabella that computes the cell
' contents, writes the grid as "|"-separated text at the end of the document and converts that
' text into a Word table. It then styles the table cell by cell or auto-formats it, sizes the
' columns in centimetres, deletes columns and rows hidden from print and merges the marked cell
' areas. Class-level members such as TipoNota, TestaBilancioColl, FormatoTabellePredefinito and
' CurrentRTF steer each stage, and the Word selection ends up at the end of the document.
Imports System.Runtime.InteropServices
Imports AppObject
Imports AppDb
Imports AppDBBaseClass
Imports System.Math

Namespace AppBase
Partial Public Class ToWord


    ''' <summary>
    ''' CodTabParm needs at least three elements: index 0 is the table code, index 1 asks for
    ''' landscape with "OO", and index 2 asks for fit-to-window with "AUTOFIT". When
    ''' TestaBilancioTabColl is given, it replaces TestaBilancioColl as the source of the linked
    ''' entity code and the translation code.
    ''' </summary>
    Private Sub TabelleToWord(ByVal Conn As AppDbConnection, ByVal WordApp As Object, ByVal CodTabParm() As String, ByVal TipoTab As Integer, ByVal TestaBilancioTabColl As DataRow)
        Dim VocePadre As String
        Dim Tabella As TabelleTeste
        Dim TabellaCelle As DETabellaCelle
        Dim VM As VistaTabella
        Dim CellStyle As VistaTabella.CellStyle = Nothing
        Dim Told As Double = 0
        Dim isOrientationOrizontale As Boolean = False
        Dim parametroAutofit As Boolean = False
        Dim MarginR As Double
        Dim ColWidthArray() As Double
        Dim ColNascoste As Integer
        Dim ColConLarghezza As Integer
        Dim Info As Integer
        Dim cella As Rectangle
        Dim larghezzadoc As Decimal
        Dim Selezione As Object
        Dim FontObj As Object
        Dim paragparms As Object
        Dim RighePadre As Object
        Dim Righeinser As Object
        Dim Colonne As Object
        Dim ColonnaImp As Object
        Dim linerighe As Object
        Dim linecolonne As Object
        Dim shd As Object
        Dim linerigheparms As Object
        Dim Unitparms As Object
        Dim Countparms As Object
        Dim Shadparms As Object
        Dim Row As Integer
        Dim Col As Integer

        Dim maxrow As Integer
        Dim maxcol As Integer

        Dim AllineaCentro As Integer
        Dim AllineaDestra As Integer
        Dim AllineaSinistra As Integer
        Dim LineaNessuna As Integer
        Dim LineaSingola As Integer
        Dim UnitaOrizzontale As Integer
        Dim UnitaVerticale As Integer
        Dim AllineaVerticale As Integer
        Dim winversion As Integer = 0
        Dim RigaFinale As String
        Dim RigaFinaleComp As String
        Dim InfoCellaBordo As Integer
        Dim delimiters() As Char = {"."c}

        Dim params As String()

        ' An empty table code means there is nothing to render, so the method returns before any
        ' database or Word access.
        If CodTabParm(0) = "" Then
            Exit Sub
        End If

        VocePadre = CodTabParm(0)

        ' Landscape needs both the caller's "OO" flag and the class-level OrientamentoOrizzontale
        ' set to "F".
        isOrientationOrizontale = ((CodTabParm(1) = "OO") And (OrientamentoOrizzontale = "F"))
        parametroAutofit = CodTabParm(2) = "AUTOFIT"

        Select Case TipoNota
            Case AppDBBaseClass.Nota.TipoNota.Locale
                Tabella = New TabelleTeste(Conn, "TesteTab")
                If TestaBilancioTabColl Is Nothing Then
                    ' For local notes the header is matched by code, table type and linked entity.
                    ' The entity is column 0 of whichever balance row is in use, and only the text
                    ' code has its apostrophes doubled.
                    Tabella.WhereString = "CodInterno = '" & Replace(VocePadre, "'", "''") & "' AND Tipo = " & TipoTab.ToString & " AND CodEntitaColl = " & TestaBilancioColl.Item(0)
                Else
                    Tabella.WhereString = "CodInterno = '" & Replace(VocePadre, "'", "''") & "' AND Tipo = " & TipoTab.ToString & " AND CodEntitaColl = " & TestaBilancioTabColl.Item(0)
                End If

            Case AppDBBaseClass.Nota.TipoNota.Layout
                ' For layout notes VocePadre holds two codes separated by ';'. params(0) is the
                ' table code and params(1) is the layout code, so a value without ';' fails when
                ' params(1) is read.
                params = Split(VocePadre, ";")

                Dim tabellaRef As LayoutTeste = New LayoutTeste(AppEnv.EnvConnGlobal.Conn, "LayoutTeste")
                ' The layout row is looked up by its code within the current structure. Its Codice
                ' then becomes the CodEntitaColl filter for the table header below.
                tabellaRef.WhereString = "CodInterno = '" & Replace(params(1), "'", "''") & "' AND CodStruttura = " & TestaBilancioColl.Item("CodStruttura")
                tabellaRef.GetTable()

                Tabella = New TabelleTeste(AppEnv.EnvConnGlobal.Conn, "TesteTab")
                Tabella.WhereString = "CodInterno = '" & Replace(params(0), "'", "''") & "' AND Tipo = " & TipoTab.ToString & " AND CodEntitaColl = " & tabellaRef("Codice")
        End Select

        Tabella.GetTable()

        ' When no header matches, nothing is written to Word.
        If Tabella.NoMoreRows Then
            Exit Sub
        End If

        Select Case TipoNota
            Case AppDBBaseClass.Nota.TipoNota.Locale
                If TestaBilancioTabColl Is Nothing Then
                    TabellaCelle = New DETabellaCelle(Conn, "TabelleCelle", TestaBilancioColl.Item("CodTradDef"))
                Else
                    TabellaCelle = New DETabellaCelle(Conn, "TabelleCelle", TestaBilancioTabColl.Item("CodTradDef"))
                End If
            Case AppDBBaseClass.Nota.TipoNota.Layout
                TabellaCelle = New DETabellaCelle(AppEnv.EnvConnGlobal.Conn, "TabelleCelle", TestaBilancioColl.Item("CodTradDef"))
                ' For layout notes the loaded header's Tipo is overwritten in memory before the
                ' view is built, so VistaTabella sees STRUTTURA_BILANCIO whatever is stored.
                Tabella.Item("Tipo") = TabelleTeste.TipoTabella.STRUTTURA_BILANCIO
        End Select
        TabellaCelle.WhereString = "TC.Codice = " & Tabella.Item("Codice")
        TabellaCelle.GetTable()

        If TestaBilancioTabColl Is Nothing Then
            VM = New VistaTabella(AppEnv, Tabella, TabellaCelle, TestaBilancioColl)
        Else
            VM = New VistaTabella(AppEnv, Tabella, TabellaCelle, TestaBilancioTabColl)
        End If
        VM.TipoImporto = DivisaTabRif
        VM.AutoCalc = AutoCalc
        ' The exclusion filters for comments, sub-accounts and zero accounts are assigned only for
        ' layout notes.
        Select Case TipoNota
            Case AppDBBaseClass.Nota.TipoNota.Layout
                VM.TipoBilRif = TipoBilRif
                VM.EscludiCommenti = EscludiCommenti
                VM.EscludiSottoconti = EscludiSottoconti
                VM.EscludiSottocontiAZero = EscludiSottocontiAZero
                VM.EscludiContiAZero = EscludiContiAZero
                VM.EscludiSoloContiConTuttiSottocontiAZero = EscludiSoloContiConTuttiSottocontiAZero
        End Select

        ' NumeroRighe and NumeroColonne are read only after AggiornaVista has filled the view.
        VM.AggiornaVista(TabellaCelle)


        maxrow = VM.NumeroRighe
        maxcol = VM.NumeroColonne


        ' The major version is the text before the first dot, so "14.0" gives 14. Any value not
        ' listed, such as 13 or 16, leaves winversion at 0. That value counts as below 12, so the
        ' measurement unit is forced, and as not above 8, so colours are skipped.
        Select Case WordApp.Application.Version.Split(delimiters(0))(0)
            Case "8"
                winversion = 8
            Case "9"
                winversion = 9
            Case "10"
                winversion = 10
            Case "11"
                winversion = 11
            Case "12"
                winversion = 12
            Case "14"
                winversion = 14
            Case "15"
                winversion = 15
        End Select

        ' Cells are joined by "|" with no trailing separator, and each row ends with vbCr. A 2x2
        ' view gives "a|b", vbCr, "c|d", vbCr. A "|" or vbCr inside a cell would change the cell
        ' count the conversion expects.
        RigaFinale = "|"
        RigaFinaleComp = ""
        For Row = 1 To maxrow
            For Col = 1 To maxcol
                RigaFinaleComp = RigaFinaleComp & VM.ContenutoCella(Row, Col) & IIf(Col = maxcol, "", RigaFinale)
            Next
            RigaFinaleComp = RigaFinaleComp & vbCr
        Next

        If isOrientationOrizontale Then
            ' Landscape is set from the selection to the end of the document before the table is
            ' inserted. The end of the method restores portrait after the table.
            WordApp.ActiveDocument.Range(Start:=WordApp.Selection.Start, End:=WordApp.ActiveDocument.Content.End).PageSetup.Orientation = Word.WdOrientation.wdOrientLandscape
        End If

        ' The selection's character and paragraph formatting is reset to plain left-aligned Arial
        ' 10 before the text goes in. The per-cell styling below overrides it where it applies.
        WordApp.Selection.Font.Name = "Arial"
        WordApp.Selection.Font.Size = 10
        WordApp.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone
        WordApp.Selection.Font.Bold = False
        WordApp.Selection.Font.Italic = False
        WordApp.Selection.Font.StrikeThrough = False
        WordApp.Selection.ParagraphFormat.Alignment = Word.WdParagraphAlignment.wdAlignParagraphLeft
        ' The whole-document range is collapsed to its end, so the grid text is appended after the
        ' existing content instead of replacing it.
        Selezione = WordApp.ActiveDocument.Range
        Selezione.Start = Selezione.End
        Selezione.Text = RigaFinaleComp
        WordApp.DefaultTableSeparator = RigaFinale
        ' The text is converted with the same separator at the explicit size maxrow by maxcol. The
        ' sixth positional argument, True, applies borders.
        Selezione.ConvertToTable(RigaFinale, maxrow, maxcol, , , True)


        If winversion < 12 Then
            ' The value 1 is Word's centimetre measurement unit.
            WordApp.Options.MeasurementUnit = 1
        End If


        ' The inner If yields 1 when Larghezza is set and non-negative, and then that stored width
        ' in centimetres is the total. Otherwise Told is the sum of the new table's column widths,
        ' converted from points to centimetres.
        If If(Tabella.Item("Larghezza") Is DBNull.Value OrElse Not Tabella.Item("Larghezza") >= 0, 0, 1) Then
            Told = Tabella.Item("Larghezza")
            Selezione.Tables.Item(1).Select()
        Else
            Selezione.Tables.Item(1).Select()
            For Col = 1 To maxcol
                Told = Told + WordApp.PointsToCentimeters(WordApp.Selection.Tables.Item(1).Columns.Item(Col).Width)
            Next
        End If

        ColConLarghezza = 0
        ColNascoste = 0
        larghezzadoc = 0

        ' NonInStampa columns count as hidden. A visible column with a width of zero or more adds
        ' to the explicit total, while a negative width leaves the column to share what remains.
        For Col = 1 To maxcol
            If VM.LeggiTipoVisibilita(AppDBBaseClass.TabelleRigheCol.Tipo.Colonna, Col) = DETabelleRigheCol.TipoVisibilita.NonInStampa Then
                ColNascoste = ColNascoste + 1
            ElseIf VM.LeggiLarghezzaCol(Col) >= 0 Then
                larghezzadoc = larghezzadoc + CType(VM.LeggiLarghezzaCol(Col), Decimal)
                ColConLarghezza = ColConLarghezza + 1
            End If
        Next Col
        ' Example: Told is 16 over four columns, none hidden, two of them with widths 4 and 2.
        ' Then larghezzadoc is 6, ColConLarghezza is 2, and MarginR = (16-6)/(4-0-2) = 5 for each
        ' unsized column. When the explicit widths exceed Told, or every visible column has a
        ' width, MarginR is Told shared evenly over the visible columns.
        If Told >= Convert.ToDouble(larghezzadoc) And (maxcol - ColNascoste > ColConLarghezza) Then
            MarginR = (Told - Convert.ToDouble(larghezzadoc)) / (maxcol - ColNascoste - ColConLarghezza)
        Else
            MarginR = (Told / (maxcol - ColNascoste))
        End If

        ' The array is indexed 1 to maxcol and index 0 is unused. Hidden columns get 0, and when
        ' the explicit widths fit, sized columns keep their width while the rest get MarginR. When
        ' the explicit widths overflow, every visible column gets the even share: Told 10 with
        ' widths 8 and 6 gives 5 and 5.
        ReDim ColWidthArray(maxcol)
        For Col = 1 To maxcol
            If VM.LeggiTipoVisibilita(AppDBBaseClass.TabelleRigheCol.Tipo.Colonna, Col) = DETabelleRigheCol.TipoVisibilita.NonInStampa Then
                ColWidthArray(Col) = 0
            ElseIf Told >= Convert.ToDouble(larghezzadoc) Then
                ColWidthArray(Col) = IIf(VM.LeggiLarghezzaCol(Col) >= 0, VM.LeggiLarghezzaCol(Col), MarginR)
            Else
                ColWidthArray(Col) = MarginR

            End If
        Next Col

        AllineaDestra = 2
        AllineaCentro = 1
        AllineaSinistra = 0
        LineaNessuna = 0
        LineaSingola = 1
        UnitaOrizzontale = 1
        UnitaVerticale = 5
        AllineaVerticale = 1
        ' These references are taken while the Selection covers the whole table. The loops below
        ' re-select cells or columns and then write through them. Shadparms is the top border,
        ' Countparms the left, Unitparms the right and linerigheparms the bottom.
        FontObj = WordApp.Selection.Font
        paragparms = WordApp.Selection.ParagraphFormat

        Righeinser = WordApp.Selection
        RighePadre = WordApp.Selection.Tables.Item(1)
        Colonne = WordApp.Selection.Columns
        ColonnaImp = WordApp.Selection.Columns.Item(1)
        linerighe = WordApp.Selection.Rows
        linecolonne = WordApp.Selection.Cells
        shd = WordApp.Selection.Cells.Shading

        Shadparms = WordApp.Selection.Cells.Borders.Item(Word.WdBorderType.wdBorderTop)
        Countparms = WordApp.Selection.Cells.Borders.Item(Word.WdBorderType.wdBorderLeft)
        Unitparms = WordApp.Selection.Cells.Borders.Item(Word.WdBorderType.wdBorderRight)
        linerigheparms = WordApp.Selection.Cells.Borders.Item(Word.WdBorderType.wdBorderBottom)

        ' "F" selects per-cell formatting from the view, and any other value uses Word's
        ' Professional auto-format.
        If FormatoTabellePredefinito = "F" Then


            ' Every outer and inner border of the table first gets a single line. The per-cell
            ' loop then removes the lines whose flags are absent.
            RighePadre.Select()
            Righeinser.Borders(Word.WdBorderType.wdBorderTop).LineStyle = LineaSingola
            Righeinser.Borders(Word.WdBorderType.wdBorderLeft).LineStyle = LineaSingola
            Righeinser.Borders(Word.WdBorderType.wdBorderBottom).LineStyle = LineaSingola
            Righeinser.Borders(Word.WdBorderType.wdBorderRight).LineStyle = LineaSingola
            Righeinser.Borders(Word.WdBorderType.wdBorderHorizontal).LineStyle = LineaSingola
            Righeinser.Borders(Word.WdBorderType.wdBorderVertical).LineStyle = LineaSingola

            linecolonne.VerticalAlignment = AllineaVerticale
            For Row = 1 To maxrow
                For Col = 1 To maxcol
                    Info = VM.LeggiInfoCella(Row, Col)
                    CellStyle = VM.LeggiStileCella(Row, Col)
                    RighePadre.Cell(Row, Col).Select()

                    ' Bits 5 and 6 (mask 96) hold the horizontal alignment, e.g. Info = 64 gives 2
                    ' for right; 3 is centre, anything else is left.
                    Select Case (Info And 96) / 32
                        Case 2
                            paragparms.Alignment = AllineaDestra
                        Case 3
                            paragparms.Alignment = AllineaCentro
                        Case Else
                            paragparms.Alignment = AllineaSinistra
                    End Select

                    FontObj.Name = CellStyle.Font.Name
                    FontObj.Size = CellStyle.Font.Size
                    FontObj.Bold = CellStyle.Font.Bold
                    FontObj.Italic = CellStyle.Font.Italic
                    FontObj.Underline = CellStyle.Font.Underline
                    If winversion > 8 Then

                        ' ToArgb packs alpha, red, green and blue, so masking and dividing
                        ' extracts each byte and RGB repacks them for Word. Red (&HFFFF0000) gives
                        ' RGB(255,0,0) = 255. The font colour and the cell shading are both set
                        ' only when winversion is above 8.
                        FontObj.Color = RGB((CellStyle.ForeColor.ToArgb And &HFF0000) / &H10000, (CellStyle.ForeColor.ToArgb And &HFF00) / &H100, (CellStyle.ForeColor.ToArgb And &HFF))

                        '5) celle confinanti con liena superiore
                        '3) se prima riga implica celle confinanti linea sup (prima col non parte, o ultima non finisce), i bordi sx e dx sono 
                        '    determinati, tutto ciò sopra in metodo leaveridata della cella. Basta disegnare le siperiori e vedere le interne 
                        '    singole nonn idcarle
                        '4) se prima col implica cella linea sx, (prima riga non parte, o ultima non finisce) i bordi up e dn sono 
                        '    determinati, tutto ciò penso lo faccia metodo in oggetto. Basta disegnare i sx e vedere interni singole

                        shd.BackgroundPatternColor = RGB((CellStyle.BackColor.ToArgb And &HFF0000) / &H10000, (CellStyle.BackColor.ToArgb And &HFF00) / &H100, (CellStyle.BackColor.ToArgb And &HFF))
                    End If


                    ' The top line of the first row follows the bottom-line flag (1024) of row 0
                    ' in the same column, and it is removed when that flag is clear. Row 0 is
                    ' never written into the table.
                    If Row = 1 Then
                        InfoCellaBordo = VM.LeggiInfoCella(0, Col)
                        If Not ((InfoCellaBordo And 1024) = 1024) Then
                            Shadparms.LineStyle = LineaNessuna
                        Else
                        End If
                    Else
                    End If

                    ' In the same way, the left line of the first column follows the right-line
                    ' flag (8192) of column 0 in that row.
                    If Col = 1 Then
                        InfoCellaBordo = VM.LeggiInfoCella(Row, 0)
                        If Not ((InfoCellaBordo And 8192) = 8192) Then
                            Countparms.LineStyle = LineaNessuna
                        Else
                        End If
                    Else
                    End If


                    ' Each cell keeps its right line only when bit 8192 is set, so Info = 8192 +
                    ' 1024 keeps both the right and the bottom line.
                    If Not ((Info And 8192) = 8192) Then
                        Unitparms.LineStyle = LineaNessuna
                    Else
                    End If


                    ' Bit 1024 decides the cell's bottom line.
                    If Not ((Info And 1024) = 1024) Then
                        linerigheparms.LineStyle = LineaNessuna
                    Else
                    End If
                Next
            Next
        Else

            ' Only the fonts and the first-column emphasis are applied, so the borders from the
            ' conversion stay.
            WordApp.Selection.Tables.Item(1).AutoFormat(Format:=Word.WdTableFormat.wdTableFormatProfessional, ApplyBorders:=False, ApplyShading:=False, ApplyFont:=True, ApplyColor:=False, ApplyHeadingRows:=False, ApplyLastRow:=False, ApplyFirstColumn:=True, ApplyLastColumn:=False, AutoFit:=True)

        End If







        'resize colonne
        For Col = maxcol To 1 Step -1

            ' The loop runs right to left so that deleting a hidden column does not shift columns
            ' still to be visited. The widths in ColWidthArray are in centimetres and are
            ' converted to points here.
            If VM.LeggiTipoVisibilita(AppDBBaseClass.TabelleRigheCol.Tipo.Colonna, Col) = DETabelleRigheCol.TipoVisibilita.NonInStampa Then
                RighePadre.Columns.Item(Col).Delete()
            Else

                RighePadre.Columns.Item(Col).Width = WordApp.CentimetersToPoints(ColWidthArray(Col))

                ' Only with "T" does each column take its paragraph alignment from the view: 1 is
                ' left, 2 right and 3 centre, and other values leave the alignment unchanged.
                If FormatoTabellePredefinito = "T" Then
                    RighePadre.Columns.Item(Col).Select()
                    Select Case VM.LeggiAllineamentoColonna(Col)
                        Case 1
                            Righeinser.ParagraphFormat.Alignment = AllineaSinistra
                        Case 2
                            Righeinser.ParagraphFormat.Alignment = AllineaDestra
                        Case 3
                            Righeinser.ParagraphFormat.Alignment = AllineaCentro
                    End Select
                End If

            End If
        Next Col

        'unisce le righhe vuote
        For Row = 1 To maxrow
            For Col = maxcol To 1 Step -1
                ' Only Sempre columns start a merge. Bit 4 marks the top-left cell of a merged
                ' area, and LeggiInfoCellaUnione gives the area's size in cells. The loop goes
                ' right to left so that merging does not renumber cells further left.
                If VM.LeggiTipoVisibilita(AppDBBaseClass.TabelleRigheCol.Tipo.Colonna, Col) = DETabelleRigheCol.TipoVisibilita.Sempre Then
                    Info = VM.LeggiInfoCella(Row, Col)
                    If (Info And 4) Then
                        cella = VM.LeggiInfoCellaUnione(Row, Col)
                        ' Hidden columns are already deleted, so the view column goes through
                        ' PosColWord and HideColSx. The selection then grows right by the width
                        ' minus 1 less HideColDx, and down by the height minus 1. A 3x2 area with
                        ' no hidden columns moves 2 right and 1 down.
                        RighePadre.Cell(Row, PosColWord(Row, Col, VM) - HideColSx(Col, VM)).Select()
                        Righeinser.MoveRight(Unit:=UnitaOrizzontale, Count:=cella.Width - 1 - HideColDx(Col, cella.Width, VM), Extend:=1)
                        Righeinser.MoveDown(Unit:=UnitaVerticale, Count:=cella.Height - 1, Extend:=1)
                        ' A failed merge is reported with the table code, row and column, and the
                        ' loop goes on.
                        Try
                            linecolonne.Merge()
                        Catch ex As Exception
                            MsgBox("Si sono verificati degli errori durante l'unione celle." + vbLf + ex.Message + vbLf + "Tabella : " + Tabella.Item("CodInterno") + Chr(10) +
                                   "Riga : " + (Row).ToString + Chr(10) + "Colonna : " + Col.ToString, MsgBoxStyle.Critical)
                        End Try
                    End If

                End If
            Next Col

        Next Row
        'elimina righe senza titolo
        For Row = maxrow To 1 Step -1
            ' Rows are deleted bottom-up so earlier row indices stay valid. NonInStampaSeZero rows
            ' are deleted only when ContenutoRigaZero is true.
            Select Case VM.LeggiTipoVisibilita(AppDBBaseClass.TabelleRigheCol.Tipo.Riga, Row)
                Case DETabelleRigheCol.TipoVisibilita.NonInStampa
                    RighePadre.cell(Row, 1).select()
                    WordApp.Selection.Rows.Delete()
                Case DETabelleRigheCol.TipoVisibilita.NonInStampaSeZero
                    If VM.ContenutoRigaZero(Row) Then
                        RighePadre.cell(Row, 1).select()
                        WordApp.Selection.Rows.Delete()
                    End If

            End Select

        Next Row

        ' The whole table is selected again so that vertical centring reaches every remaining
        ' cell.
        WordApp.Selection.Tables.Item(1).Select()

        WordApp.Selection.Cells.VerticalAlignment = Word.WdCellVerticalAlignment.wdCellAlignVerticalCenter

        ' The current RTF's paragraph control words set the row alignment. \qr is checked before
        ' \qc, so right wins when both occur, and left is the fallback.
        If InStr(CurrentRTF, "\qr") > 0 Then
            WordApp.Selection.Tables.Item(1).Rows.Alignment = Word.WdRowAlignment.wdAlignRowRight
        ElseIf InStr(CurrentRTF, "\qc") > 0 Then
            WordApp.Selection.Tables.Item(1).Rows.Alignment = Word.WdRowAlignment.wdAlignRowCenter
        Else
            WordApp.Selection.Tables.Item(1).Rows.Alignment = Word.WdRowAlignment.wdAlignRowLeft
        End If

        ' Fitting to the window runs after the explicit column widths and overrides them.
        If parametroAutofit Then
            WordApp.Selection.Tables.Item(1).AutoFitBehavior(Word.WdAutoFitBehavior.wdAutoFitWindow)
        End If

        ' The selection moves to the end of the document so that later content follows the table.
        WordApp.Selection.EndKey(Unit:=Word.WdUnits.wdStory)


        ' A next-page section break goes after the table, the start moves past it, and portrait
        ' applies from there to the end. Landscape thus stays with the table's own section.
        If isOrientationOrizontale Then
            WordApp.ActiveDocument.Range(Start:=WordApp.Selection.Start, End:=WordApp.Selection.Start).InsertBreak(Type:=Word.WdBreakType.wdSectionBreakNextPage)
            WordApp.Selection.Start = WordApp.Selection.Start + 1
            WordApp.ActiveDocument.Range(Start:=WordApp.Selection.Start, End:=WordApp.ActiveDocument.Content.End).PageSetup.Orientation = Word.WdOrientation.wdOrientPortrait
        End If
    End Sub


End Class
End Namespace
