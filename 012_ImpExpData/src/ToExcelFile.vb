' Writes a DataTable into a new single-sheet Excel workbook file using the GemBox ExcelLite
' library. The shorter overloads pass empty field and caption lists to the full overload, which
' chooses the columns, optionally writes a caption row, copies every data row cell by cell and
' saves the file.
Imports GemBox.ExcelLite

Public Class ToExcelFile
  ''' <summary>
  ''' Sets the library licence in the constructor, so it is in place before any export method
  ''' creates an ExcelFile.
  ''' </summary>
  Public Sub New()
    'Imposto il Codice Licenza di GemBox.....
    GemBox.ExcelLite.ExcelLite.SetLicense("YOUR-GEMBOX-LICENSE-KEY")
  End Sub
	Public Sub ExportDataTable(ByRef DT As DataTable, ByVal SheetName As String, ByVal FileName As String)
    'Esportazione automatica delle colonne...
    ExportDataTable(DT, "", SheetName, FileName, "")
  End Sub
	Public Sub ExportDataTable(ByRef DT As DataTable, ByVal FieldsList As String, ByVal SheetName As String, ByVal FileName As String)
    ExportDataTable(DT, FieldsList, SheetName, FileName, "")
  End Sub
	Public Sub ExportDataTable(ByRef DT As DataTable, ByVal FieldsList As String, ByVal SheetName As String, ByVal FileName As String, ByVal CaptionsList As String)
    Dim xls As GemBox.ExcelLite.ExcelFile = New ExcelFile()
    Dim DataSheet As ExcelWorksheet
    Dim i, k, j, Offset As Integer
    Dim ColumnsList() As String
    Dim DBColumns() As String
    Dim CurrRow As DataRow

    ' An empty field list exports every column of DT in table order.
    If FieldsList = "" Then
      ReDim DBColumns(DT.Columns.Count - 1)
      For k = 0 To DT.Columns.Count - 1
        DBColumns(k) = DT.Columns(k).ColumnName
      Next
    Else
      ' Each comma-separated name must match a column name exactly, because the split does not
      ' trim spaces.
      DBColumns = FieldsList.Split(CType(",", Char))
    End If

    xls.Worksheets.Add(SheetName)
    DataSheet = xls.Worksheets.Item(SheetName)

    If CaptionsList <> "" Then
      ColumnsList = CaptionsList.Split(CType(",", Char))
      ' Throws before anything is saved when the caption and column counts differ.
      If DBColumns.Length <> ColumnsList.Length Then
        DataSheet = Nothing
        Throw New ApplicationException("Numero Etichette Non Valido.")
      End If
      For i = 0 To ColumnsList.Length - 1
        DataSheet.Cells.Item(0, i).Value = ColumnsList(i)
      Next
      ' Captions occupy row 0, so data starts at row 2 and row 1 stays blank; without captions
      ' Offset stays 0 and data starts at row 0.
      Offset = 2
    End If

    For k = 0 To DT.Rows.Count - 1
      For i = 0 To DBColumns.Length - 1
        DataSheet.Cells.Item(k + Offset, i).Value = DT.Rows(k).Item(DBColumns(i))
      Next
    Next
    'e forzo l'aggiornamento del foglio elettronico.... 
    xls.SaveXls(FileName)

  End Sub
	Public Sub ExportDataTableToTemplate(ByVal TemplateFile As String, ByRef DT As DataTable, ByVal SheetName As String, ByVal FileName As String)
  End Sub
End Class
