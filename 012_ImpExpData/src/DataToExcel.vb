' Builds an Excel workbook from a DataTable by copying sheets from a template workbook: Head once
' at the top, then for each sorted row the group Head sheets, the Detail sheet and the group Foot
' sheets, and finally Foot. Other overloads convert a CSV or delimited text file straight to a
' workbook. PrepareSection must run on a sheet before RenderSection. It records the "@_field" and
' "@#formula" placeholder cells and blanks them in the template. RenderSection then pastes the
' sheet at DestRowPos and fills the placeholders. Group levels come from a Desc sheet, and changes
' in group values decide which group sections are emitted.
Imports VB = Microsoft.VisualBasic
Imports System.Collections

Public Class DataToExcel

    Private ExcelApp As excel.ApplicationClass
    Private srcWbk As excel.WorkbookClass
    Private destWbk As excel.WorkbookClass
    Private RHead As excel.Worksheet
    Private RFoot As excel.Worksheet
    Private RDet As excel.Worksheet
    ''' <summary>
    ''' Indexed by group level, matching the position of the field in GroupFields; an entry is
    ''' Nothing when the template has no such sheet.
    ''' </summary>
    Private HeadGroupDataSheet() As excel.Worksheet
    Private FootGroupDataSheet() As excel.Worksheet

    Private prvOutFileName As String
    Private prvTemplateFile As String
    Public Property OutFileName() As String
        Get
            OutFileName = prvOutFileName
        End Get
        Set(ByVal Value As String)
            prvOutFileName = Value
        End Set
    End Property

    Private CurrData As DataTable
    ''' <summary>
    ''' Maps a sheet name to a Hashtable whose keys are {row, column} Int32 arrays and whose values
    ''' are data column names.
    ''' </summary>
    Private SectionsFields As New Hashtable ' contiene i riferimenti dove inserire gli elementi
    Private SectionsFormulas As New Hashtable ' contiene i formule ed il tipo di formula
    Private GroupFields As New ArrayList ' contiene gli elementi di gruppo
    Private PreparedSections As New ArrayList ' contiene le sezioni preparate
    Private GroupData As New Hashtable ' contiene i dati del gruppo corrente
    ''' <summary>
    ''' Per group level, the first and last destination rows of the detail rows inside that group,
    ''' used by SOMMACOL formulas.
    ''' </summary>
    Private SectionRowStart() As Integer
    Private SectionRowEnd() As Integer

    ''' <summary>
    ''' Number of destination rows already written; each rendered section is placed below it and
    ''' then advances it by its own height.
    ''' </summary>
    Private DestRowPos As Integer


    Event ExportStatus(ByVal RecordNum As Integer)

    Public Function Export(ByVal FileCSV As String) As Integer
        ' Opens the CSV file and saves it unchanged in the normal workbook format under
        ' OutFileName; the template and DataTable are not used.
        ExcelApp.Workbooks.Open(FileCSV, , , 4)
        ExcelApp.ActiveWorkbook.SaveAs(prvOutFileName, excel.XlFileFormat.xlWorkbookNormal, , , , , excel.XlSaveAsAccessMode.xlNoChange)
        ExcelApp.ActiveWorkbook.Close()
    End Function

    Public Function Export(ByVal FileName As String, ByVal FieldInfo As Object) As Object
        ' The eighth argument is the Semicolon flag, so fields are split on semicolons with
        ' double-quote text qualifiers; FieldInfo is passed through as the per-column parsing
        ' specification.
        ExcelApp.Workbooks.OpenText(FileName, , , excel.XlTextParsingType.xlDelimited, excel.XlTextQualifier.xlTextQualifierDoubleQuote, , , True, , , , , FieldInfo)
        ExcelApp.ActiveWorkbook.SaveAs(prvOutFileName, excel.XlFileFormat.xlWorkbookNormal, , , , , excel.XlSaveAsAccessMode.xlNoChange)
        ExcelApp.ActiveWorkbook.Close()
    End Function

    Public Function Export() As Integer
        Dim rowIdx As Integer
        srcWbk = ExcelApp.Workbooks.Open(prvTemplateFile)
        destWbk = ExcelApp.Workbooks.Add()
        Dim destWSh As excel.Worksheet = destWbk.Worksheets(1)
        ' Missing sheets come back as Nothing, and both PrepareSection and RenderSection silently
        ' skip them.
        RHead = GetWorkSheet(srcWbk, "Head")
        RFoot = GetWorkSheet(srcWbk, "Foot")
        RDet = GetWorkSheet(srcWbk, "Detail")

        LoadDesc()
        Dim CurrDataView As DataView
        CurrDataView = New DataView(CurrData)
        Dim GrIndex As Integer
        If GroupFields.Count > 0 Then
            ' Sorting by all group fields, outermost first, keeps rows of one group contiguous so
            ' that a change in any group value marks a group boundary.
            CurrDataView.Sort = Join(GroupFields.ToArray, ",")
        End If
        PrepareSection(RHead, destWbk.Worksheets(1), Nothing)
        PrepareSection(RFoot, destWbk.Worksheets(1), Nothing)
        RenderSection(RHead, destWbk.Worksheets(1), CurrDataView(0), -1)
        PrepareSection(RDet, destWbk.Worksheets(1), CurrDataView(rowIdx))
        ' Resets every stored group value to an empty string so the first row normally differs at
        ' level 0 and opens every group header.
        LoadGroupData()
        For rowIdx = 0 To CurrData.Rows.Count - 1
            ' GrIndex is the outermost level whose value changed, or -1 when the row continues all
            ' current groups.
            GrIndex = CheckGroupData(CurrDataView(rowIdx))
            If GrIndex >= 0 Then
                LoadGroupData(CurrDataView(rowIdx))
                For hr As Integer = GrIndex To GroupFields.Count - 1
                    RenderSection(HeadGroupDataSheet(hr), destWSh, CurrDataView(rowIdx), hr)
                    ' After a header is rendered, DestRowPos is its last row, so the next detail
                    ' lands at DestRowPos + 1; e.g. a header ending at row 5 gives start row 6.
                    SectionRowStart(hr) = DestRowPos + 1
                Next
            End If
            RenderSection(RDet, destWSh, CurrDataView(rowIdx), -1)
            If rowIdx < CurrData.Rows.Count - 1 Then
                ' Looks ahead to the next row to decide which groups close after this one; on the
                ' last row GrIndex is forced to 0 so every open group gets its footer.
                GrIndex = CheckGroupData(CurrDataView(rowIdx + 1))
            Else
                GrIndex = 0
            End If
            If GrIndex >= 0 Then
                ' Footers close innermost first. With groups {A, B}, a change only in B gives
                ' GrIndex 1 and emits just B's footer; a change in A emits B's and then A's.
                For hr As Integer = GroupFields.Count - 1 To GrIndex Step -1
                    ' Set before rendering so the footer's SOMMACOL formula sums up to the last
                    ' detail row written.
                    SectionRowEnd(hr) = DestRowPos
                    RenderSection(FootGroupDataSheet(hr), destWSh, CurrDataView(rowIdx), hr)
                Next
            End If
            RaiseEvent ExportStatus(rowIdx)
        Next
        RenderSection(RFoot, destWbk.Worksheets(1), CurrDataView(0), -1)
        srcWbk.Close(False)
        destWbk.SaveAs(prvOutFileName, , , , , , excel.XlSaveAsAccessMode.xlNoChange, True)
        destWbk.Close()

    End Function

    ''' <summary>
    ''' Stores the row's values for every group field as the current group state that CheckGroupData
    ''' compares against.
    ''' </summary>
    Private Sub LoadGroupData(ByRef row As DataRowView)
        Dim fieldIdx As Int32
        For fieldIdx = 0 To GroupFields.Count - 1
            If GroupData.Contains(GroupFields(fieldIdx)) Then
                GroupData(GroupFields(fieldIdx)) = row.Item(GroupFields(fieldIdx))
            Else
                GroupData.Add(GroupFields(fieldIdx), row.Item(GroupFields(fieldIdx)))
            End If
        Next
    End Sub
    Private Sub LoadGroupData()
        Dim fieldIdx As Int32
        For fieldIdx = 0 To GroupFields.Count - 1
            If GroupData.Contains(GroupFields(fieldIdx)) Then
                GroupData(GroupFields(fieldIdx)) = ""
            Else
                GroupData.Add(GroupFields(fieldIdx), "")
            End If
        Next
    End Sub

    Private Function CheckGroupData(ByRef row As DataRowView) As Integer
        CheckGroupData = -1
        Dim fieldName As String
        For fieldIdx As Int32 = 0 To GroupFields.Count - 1
            fieldName = GroupFields(fieldIdx)
            If GroupData.Contains(fieldName) Then
                ' Concatenating with "" lets DBNull and Nothing compare as empty strings instead
                ' of failing.
                If (GroupData(fieldName) & "") <> (row(fieldName) & "") Then

                    CheckGroupData = fieldIdx
                    Exit For
                End If
            Else
                CheckGroupData = fieldIdx
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Reads row 1 of the Desc sheet: if A1 is "Group:", the group field names are read from B1
    ''' rightwards up to the first empty cell. The order gives the nesting level, and sheets named
    ''' "&lt;field&gt;Head" and "&lt;field&gt;Foot" become that level's sections.
    ''' </summary>
    Private Sub LoadDesc()
        Dim SrcSection As excel.Worksheet = GetWorkSheet(srcWbk, "Desc")
        If SrcSection Is Nothing Then
        Else
            If SrcSection.Cells(1, 1).value = "Group:" Then
                Dim Grcol As Int32 = 2
                Do While SrcSection.Cells(1, Grcol).value <> ""
                    If Not GroupFields.Contains(SrcSection.Cells(1, Grcol)) Then
                        GroupFields.Add(SrcSection.Cells(1, Grcol).value)
                    End If
                    Grcol = Grcol + 1
                Loop
                ReDim HeadGroupDataSheet(GroupFields.Count - 1)
                ReDim FootGroupDataSheet(GroupFields.Count - 1)
                ReDim SectionRowStart(GroupFields.Count - 1)
                ReDim SectionRowEnd(GroupFields.Count - 1)
                For Grcol = 0 To GroupFields.Count - 1
                    HeadGroupDataSheet(Grcol) = GetWorkSheet(srcWbk, GroupFields(Grcol) & "Head")
                    PrepareSection(HeadGroupDataSheet(Grcol), destWbk.Worksheets(1), Nothing)
                Next
                For Grcol = 0 To GroupFields.Count - 1
                    FootGroupDataSheet(Grcol) = GetWorkSheet(srcWbk, GroupFields(Grcol) & "Foot")
                    PrepareSection(FootGroupDataSheet(Grcol), destWbk.Worksheets(1), Nothing)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Pastes every cell of the section's used range at an offset of DestRowPos. It then writes
    ''' data values into field cells and formulas into formula cells. SectionIdx selects the group
    ''' level for formulas and is -1 for non-group sections.
    ''' </summary>
    Private Function RenderSection(ByRef SrcSection As excel.Worksheet, ByRef destSection As excel.Worksheet, ByRef row As DataRowView, ByVal SectionIdx As Integer)
        If SrcSection Is Nothing Then
            Exit Function
        End If
        Dim SrcCellRowIdx As Int32
        Dim SrcCellColIdx As Int32
        Dim DestCellRowIdx As Int32
        Dim iRows As Int32 = SrcSection.UsedRange.Rows.Count
        Dim iCols As Int32 = SrcSection.UsedRange.Columns.Count

        DestCellRowIdx = DestRowPos

        For SrcCellRowIdx = 1 To iRows
            For SrcCellColIdx = 1 To iCols
                ' Cell-by-cell copy and paste keeps values and formatting; placeholder cells are
                ' already blank here because PrepareSection cleared them.
                SrcSection.Cells(SrcCellRowIdx, SrcCellColIdx).Copy()
                destSection.Cells(SrcCellRowIdx + DestCellRowIdx, SrcCellColIdx).PasteSpecial(excel.XlPasteType.xlPasteAll)
            Next SrcCellColIdx
        Next SrcCellRowIdx

        Dim GetField As Hashtable = SectionsFields(SrcSection.Name)

        If Not GetField Is Nothing Then
            For Each FieldLocator As Object In GetField.Keys
                SrcCellRowIdx = FieldLocator(0)
                SrcCellColIdx = FieldLocator(1)
                SrcSection.Cells(CInt(SrcCellRowIdx), CInt(SrcCellColIdx)).Copy()
                Dim DestCellRange As excel.Range = destSection.Cells(SrcCellRowIdx + DestCellRowIdx, SrcCellColIdx)
                DestCellRange.PasteSpecial(excel.XlPasteType.xlPasteAll)
                Try
                    ' Decimal values are converted to Double before being put into the cell; any
                    ' failure, such as an unknown column name, leaves the pasted cell as it is.
                    If row.Item(GetField(FieldLocator)).GetType().Name = "Decimal" Then
                        DestCellRange.Value = CDbl(row.Item(GetField(FieldLocator)))
                    Else
                        DestCellRange.Value = row.Item(GetField(FieldLocator))
                    End If
                Catch ex As Exception

                End Try
            Next FieldLocator
        End If

        Dim GetFormula As Hashtable = SectionsFormulas(SrcSection.Name)
        If Not GetFormula Is Nothing Then
            For Each FieldLocator As Object In GetFormula.Keys
                SrcCellRowIdx = FieldLocator(0)
                SrcCellColIdx = FieldLocator(1)
                SrcSection.Cells(CInt(SrcCellRowIdx), CInt(SrcCellColIdx)).Copy()
                Dim DestCellRange As excel.Range = destSection.Cells(SrcCellRowIdx + DestCellRowIdx, SrcCellColIdx)
                DestCellRange.PasteSpecial(excel.XlPasteType.xlPasteAll)
                Select Case GetFormula(FieldLocator)
                    Case "SOMMACOL"
                        ' Chr(64 + column) turns the column number into its letter, e.g. column 3
                        ' gives "C", yielding e.g. "=SOMMA(C6:C12)" from the stored start and end
                        ' rows of this level.
                        DestCellRange.Value = "=SOMMA(" & Chr(64 + SrcCellColIdx) & SectionRowStart(SectionIdx).ToString & ":" & Chr(SrcCellColIdx + 64) & SectionRowEnd(SectionIdx).ToString & ")"
                    Case Else

                End Select
            Next FieldLocator
        End If
        ' Advances by the template's used row count, so the next section starts right below this
        ' one.
        DestRowPos = DestRowPos + iRows

    End Function

    ''' <summary>
    ''' Scans the used range once per sheet name, recording placeholders and clearing them in the
    ''' template. The PreparedSections check prevents a second Add of the same key to
    ''' SectionsFields, which would throw.
    ''' </summary>
    Private Function PrepareSection(ByRef SrcSection As excel.Worksheet, ByRef destSection As excel.Worksheet, ByRef row As DataRowView)
        If SrcSection Is Nothing Then
            Exit Function
        End If
        Dim SrcCell
        Dim StartDestRow As Integer
        Dim NewFields As New Hashtable
        Dim NewFormulas As New Hashtable
        If PreparedSections.Contains(SrcSection.Name) Then
            Exit Function
        Else
            PreparedSections.Add(SrcSection.Name)
        End If
        Dim SrcCellRowIdx As Int32
        Dim SrcCellColIdx As Int32
        Dim iRows As Int32 = SrcSection.UsedRange.Rows.Count
        Dim iCols As Int32 = SrcSection.UsedRange.Columns.Count
        StartDestRow = destSection.UsedRange.Rows.Count - 1
        For SrcCellRowIdx = 1 To iRows
            For SrcCellColIdx = 1 To iCols
                SrcCell = SrcSection.Cells(SrcCellRowIdx, SrcCellColIdx)
                If SrcCell.value Is Nothing OrElse SrcCell.value.GetType.Name <> "String" Then
                Else
                    ' "@_Name" binds the cell to the data column Name; "@#SOMMACOL" is the only
                    ' formula marker recognised, and other "@#" names are left untouched.
                    If Left(SrcCell.value, 2) = "@_" Then
                        NewFields.Add(New Int32() {SrcCellRowIdx, SrcCellColIdx}, Mid(SrcCell.value, 3))
                        SrcSection.Cells(SrcCellRowIdx, SrcCellColIdx).value = ""
                    ElseIf Left(SrcCell.value, 2) = "@#" Then
                        Dim SrcCellFmlName As String = Mid(SrcCell.value, 3)
                        Select Case SrcCellFmlName
                            Case "SOMMACOL"
                                NewFormulas.Add(New Int32() {SrcCellRowIdx, SrcCellColIdx}, Mid(SrcCell.value, 3))
                                SrcSection.Cells(SrcCellRowIdx, SrcCellColIdx) = Nothing
                        End Select

                    End If
                End If
            Next SrcCellColIdx
        Next SrcCellRowIdx
        SectionsFields.Add(SrcSection.Name, NewFields)
        SectionsFormulas.Add(SrcSection.Name, NewFormulas)
    End Function

    ''' <summary>
    ''' Copies colour, colour index, line style and weight for each border of src that has a
    ''' positive line style; other borders of dest are left as they are.
    ''' </summary>
    Private Sub CopyBorders(ByRef src As excel.Range, ByRef dest As excel.Range)
        Dim borderidx As Integer
        For borderidx = 1 To src.Borders.Count
            Dim srcBorder As excel.Border = src.Borders(borderidx)
            If srcBorder.LineStyle > 0 Then
                Dim DestBorder As excel.Border = dest.Borders(borderidx)
                DestBorder.Color = srcBorder.Color
                DestBorder.ColorIndex = srcBorder.ColorIndex
                DestBorder.LineStyle = srcBorder.LineStyle
                DestBorder.Weight = srcBorder.Weight
            End If
        Next
    End Sub

    ''' <summary>
    ''' Linear search by exact sheet name; returns Nothing when no sheet matches.
    ''' </summary>
    Private Function GetWorkSheet(ByRef WorkBook As excel.WorkbookClass, ByRef WorkSheetName As String) As excel.Worksheet
        Dim WSheet As excel.Worksheet = Nothing
        Dim WSSource As excel.Worksheet
        For Each WSSource In WorkBook.Worksheets()
            If WSSource.Name = WorkSheetName Then
                WSheet = WorkBook.Worksheets(WSSource.Index)
                Exit For
            End If
        Next
        Return WSheet

    End Function

    Public Sub Dispose()
        ' Quits the Excel instance started by the constructor; until it is called, that instance
        ' keeps running.
        ExcelApp.Quit()
    End Sub

    Sub New(ByRef Data As DataTable, ByRef TemplateFile As String)
        ExcelApp = New excel.ApplicationClass()
        prvTemplateFile = TemplateFile
        CurrData = Data
    End Sub

    ''' <summary>
    ''' Without a template file only the CSV and text Export overloads can be used.
    ''' </summary>
    Sub New(ByRef Data As DataTable)
        ExcelApp = New excel.ApplicationClass()
        CurrData = Data
    End Sub

End Class
