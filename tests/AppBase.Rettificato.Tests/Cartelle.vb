Imports NPOI.SS.UserModel

''' <summary>
''' The files the exports write, read back: a workbook's row by a cell's text, a text file's line.
''' </summary>
Friend Module Cartelle

    ''' <summary>The cells of the first row of the workbook's first sheet that has a cell holding Testo, joined by spaces.</summary>
    Public Function RigaExcel(ByVal File As String, ByVal Testo As String) As String
        Dim Foglio As ISheet
        Using Flusso As New FileStream(File, FileMode.Open, FileAccess.Read)
            Foglio = WorkbookFactory.Create(Flusso).GetSheetAt(0)
        End Using
        For r As Integer = 0 To Foglio.LastRowNum
            Dim Riga As IRow = Foglio.GetRow(r)
            If Riga Is Nothing Then Continue For
            Dim Valori As New List(Of String)
            For Each Cella As ICell In Riga.Cells
                If Cella.CellType = CellType.Numeric Then
                    Valori.Add(Cella.NumericCellValue.ToString(Globalization.CultureInfo.InvariantCulture))
                Else
                    Valori.Add(Cella.ToString)
                End If
            Next
            If Valori.Contains(Testo) Then Return Join(Valori.ToArray, " ")
        Next
        Return Nothing
    End Function

    ''' <summary>A new file name in the program's folder (an old file of that name is removed).</summary>
    Public Function Nuovo(ByVal Prg As Programma, ByVal Nome As String) As String
        Dim File As String = Path.Combine(Prg.Cartella, Nome)
        If IO.File.Exists(File) Then IO.File.Delete(File)
        Return File
    End Function
End Module
