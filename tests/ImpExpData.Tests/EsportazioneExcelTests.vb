' Checks the two Excel exports by writing a workbook to a temp folder and reading it back with
' NPOI, then comparing cell texts, styles and row counts. Every test takes its records from Saldi,
' and the Testo helpers turn each cell into the text the assertions compare. The first three tests
' use fixed captions or the shipped template ExcExp02.xls. The last builds its template sheets in
' memory, writes them to a file, and checks the group heads, the group totals and the closing
' section.
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel

''' <summary>
''' Workbooks written by the two Excel exports, read back from the file: ToExcelFile (a table on a
''' named sheet, captions first) and DataToExcel (the template's Head section, then its Detail
''' section once per record, the fields taking the record's values).
''' </summary>
Public Class EsportazioneExcelTests
    ''' <summary>
    ''' CreateDirectory does nothing when the folder already exists, so files from earlier runs are
    ''' not removed here.
    ''' </summary>
    Private ReadOnly Cartella As String = Path.Combine(Path.GetTempPath, "ImpExpData.Tests.Excel")

    Public Sub New()
        Directory.CreateDirectory(Cartella)
    End Sub

    ''' <summary>
    ''' The second record's ImportoSDRett is DBNull, which lets the template test check that a null
    ''' value leaves its cell empty.
    ''' </summary>
    Private Shared Function Saldi() As DataTable
        Dim Dati As New DataTable
        Dati.Columns.Add("ContoEsterno", GetType(String))
        Dati.Columns.Add("Conto", GetType(String))
        Dati.Columns.Add("Sottoconto", GetType(String))
        Dati.Columns.Add("Descrizione", GetType(String))
        Dati.Columns.Add("ImportoRett", GetType(Decimal))
        Dati.Columns.Add("ImportoSDRett", GetType(Decimal))
        Dati.Rows.Add("E01", "100", "001", "Cassa", 1500.5D, 750.25D)
        Dati.Rows.Add("E02", "200", "010", "Banca", -20D, DBNull.Value)
        Return Dati
    End Function

    ''' <summary>
    ''' The Using block closes the stream on return, so the file is not held open while the
    ''' assertions run or later tests write.
    ''' </summary>
    Private Shared Function Leggi(ByVal File As String) As IWorkbook
        Using Flusso As New FileStream(File, FileMode.Open, FileAccess.Read)
            Return WorkbookFactory.Create(Flusso)
        End Using
    End Function

    Private Shared Function Testo(ByVal Foglio As ISheet, ByVal Riga As Integer, ByVal Colonna As Integer) As String
        Return Testo(Foglio.GetRow(Riga).GetCell(Colonna))
    End Function

    ''' <summary>
    ''' Numbers are formatted with the invariant culture, so 1500.5 reads the same on any machine.
    ''' Formula cells yield their formula text, not a computed value, which is why the group totals
    ''' are compared as text. A missing cell counts as "".
    ''' </summary>
    Private Shared Function Testo(ByVal Cella As ICell) As String
        If Cella Is Nothing Then Return ""
        If Cella.CellType = CellType.Numeric Then Return Cella.NumericCellValue.ToString(Globalization.CultureInfo.InvariantCulture)
        If Cella.CellType = CellType.Formula Then Return Cella.CellFormula
        Return Cella.StringCellValue
    End Function

    <Fact>
    Public Sub ToExcelFileScriveIlFoglio()
        Dim File As String = Path.Combine(Cartella, "Saldi.xls")
        Dim Esportazione As New ToExcelFile
        Esportazione.ExportDataTable(Saldi(), "Conto,Descrizione,ImportoRett", "Saldi 2024", File, "Conto,Descrizione,Importo")

        Dim Foglio As ISheet = Leggi(File).GetSheet("Saldi 2024")
        Assert.Equal("Conto Descrizione Importo", Testo(Foglio, 0, 0) & " " & Testo(Foglio, 0, 1) & " " & Testo(Foglio, 0, 2))
        ' With captions, the sheet keeps row 1 empty and the records start at row 2.
        Assert.Null(Foglio.GetRow(1))
        Assert.Equal("100 Cassa 1500.5", Testo(Foglio, 2, 0) & " " & Testo(Foglio, 2, 1) & " " & Testo(Foglio, 2, 2))
        Assert.Equal("200 Banca -20", Testo(Foglio, 3, 0) & " " & Testo(Foglio, 3, 1) & " " & Testo(Foglio, 3, 2))
    End Sub

    <Fact>
    Public Sub ToExcelFileRifiutaEtichetteInNumeroDiverso()
        Dim Esportazione As New ToExcelFile
        ' Two columns against one caption must fail before any file is written, which the next
        ' line checks.
        Assert.Throws(Of ApplicationException)(Sub() Esportazione.ExportDataTable(Saldi(), "Conto,Descrizione", "Saldi", Path.Combine(Cartella, "No.xls"), "Conto"))
        Assert.False(IO.File.Exists(Path.Combine(Cartella, "No.xls")))
    End Sub

    <Fact>
    Public Sub DataToExcelDalModello()
        Dim Modello As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Strutture Base", "ExcExp02.xls")
        Dim File As String = Path.Combine(Cartella, "Bilancio.xls")
        Dim Esportazione As New DataToExcel(Saldi(), Modello)
        Esportazione.OutFileName = File
        Esportazione.Export()
        Esportazione.Dispose()

        Dim Foglio As ISheet = Leggi(File).GetSheetAt(0)
        Assert.Equal("Conto esterno", Testo(Foglio, 0, 0))
        Assert.True(Foglio.GetRow(0).GetCell(0).CellStyle.GetFont(Foglio.Workbook).IsBold)
        ' Row 1 is the first Detail copy. Column 4 uses invariant formatting, giving 1500.5 rather
        ' than the style's grouped text.
        Assert.Equal("E01 100 001 Cassa 1500.5 750.25", Join(Enumerable.Range(0, 6).Select(Function(c) Testo(Foglio, 1, c)).ToArray, " "))
        ' The trailing space comes from the DBNull in ImportoSDRett, which leaves column 5 as "".
        Assert.Equal("E02 200 010 Banca -20 ", Join(Enumerable.Range(0, 6).Select(Function(c) Testo(Foglio, 2, c)).ToArray, " "))
        Assert.Equal("#,##0.00", Foglio.GetRow(1).GetCell(4).CellStyle.GetDataFormatString)
        ' Rows 0 to 2 are the Head row and the two records, so nothing follows the Detail copies.
        Assert.Equal(2, Foglio.LastRowNum)
        ' The template keeps its field markers: it is closed without saving.
        Assert.Equal("@_ContoEsterno", Testo(Leggi(Modello).GetSheet("Detail"), 0, 0))
    End Sub
    ''' <summary>
    ''' A template whose Desc sheet names a group field: each group opens with its Head section and
    ''' closes with its Foot section, whose SOMMACOL cell sums that group's detail rows; the whole
    ''' export opens with the Head section and closes with the Foot section, their fields taking the
    ''' first record's values.
    ''' </summary>
    <Fact>
    Public Sub DataToExcelPerGruppi()
        ' The sheet names Head, Foot, Detail, ContoHead and ContoFoot are the sections the export
        ' looks up, with the group ones named after the field given on the Desc sheet.
        Dim Modello As New HSSFWorkbook
        Dim Riga As IRow = Modello.CreateSheet("Desc").CreateRow(0)
        Riga.CreateCell(0).SetCellValue("Group:")
        Riga.CreateCell(1).SetCellValue("Conto")
        Modello.CreateSheet("Head").CreateRow(0).CreateCell(0).SetCellValue("@_ContoEsterno")
        Modello.CreateSheet("Foot").CreateRow(0).CreateCell(0).SetCellValue("@_Descrizione")
        Modello.CreateSheet("ContoHead").CreateRow(0).CreateCell(0).SetCellValue("@_Conto")
        Riga = Modello.CreateSheet("Detail").CreateRow(0)
        Riga.CreateCell(0).SetCellValue("@_Descrizione")
        Riga.CreateCell(1).SetCellValue("@_ImportoRett")
        Riga = Modello.CreateSheet("ContoFoot").CreateRow(0)
        Riga.CreateCell(0).SetCellValue("Totale")
        Riga.CreateCell(1).SetCellValue("@#SOMMACOL")
        Dim FileModello As String = Path.Combine(Cartella, "Gruppi.xls")
        Using Flusso As New FileStream(FileModello, FileMode.Create)
            Modello.Write(Flusso)
        End Using
        Dim Dati As DataTable = Saldi()
        ' This is a second record with Conto 100, placed after the 200 record, to show it joins
        ' the first 100 group.
        Dati.Rows.Add("E03", "100", "002", "Cassa valuta", 3D, 0D)

        Dim Esportazione As New DataToExcel(Dati, FileModello)
        Esportazione.OutFileName = Path.Combine(Cartella, "PerGruppi.xls")
        Esportazione.Export()
        Esportazione.Dispose()

        Dim Foglio As ISheet = Leggi(Esportazione.OutFileName).GetSheetAt(0)
        Dim Righe As New ArrayList
        For r As Integer = 0 To Foglio.LastRowNum
            Righe.Add(String.Join(" ", Foglio.GetRow(r).Cells.Select(Function(c) Testo(c)).ToArray))
        Next
        ' Traced row by row: 0 is Head with E01, 1 is ContoHead with 100, and 2 and 3 are the two
        ' 100 details. Row 4 sums Excel rows 3 to 4, which are those two details. Rows 5 and 6 are
        ' the 200 group, whose total covers only row 7. Row 8 is Foot, showing the first record's
        ' Descrizione.
        Assert.Equal(New Object() {"E01", "100", "Cassa 1500.5", "Cassa valuta 3", "Totale SOMMA(B3:B4)", "200", "Banca -20", "Totale SOMMA(B7:B7)", "Cassa"}, Righe.ToArray)
    End Sub
End Class
