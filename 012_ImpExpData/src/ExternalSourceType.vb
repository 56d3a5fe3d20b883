''' <summary>
''' Kind of external data source: plain text, Excel workbook or XML.
''' </summary>
Public Enum ExternalSourceType As Integer
    [TEXT] = 0
    [EXCEL] = 1
    [XML] = 2
End Enum
