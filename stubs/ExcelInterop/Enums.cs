// Stand-in for Excel automation (Microsoft.Office.Interop.Excel): the enums the code names
// (012 DataToExcel), with the values Excel gives them.
namespace Microsoft.Office.Interop.Excel
{
    public enum XlFileFormat
    {
        xlWorkbookNormal = -4143
    }

    public enum XlSaveAsAccessMode
    {
        xlNoChange = 1
    }

    public enum XlTextParsingType
    {
        xlDelimited = 1,
        xlFixedWidth = 2
    }

    public enum XlTextQualifier
    {
        xlTextQualifierNone = -4142,
        xlTextQualifierDoubleQuote = 1,
        xlTextQualifierSingleQuote = 2
    }

    public enum XlPasteType
    {
        xlPasteAll = -4104
    }

    public enum XlColumnDataType
    {
        xlGeneralFormat = 1,
        xlTextFormat = 2,
        xlSkipColumn = 9
    }
}
