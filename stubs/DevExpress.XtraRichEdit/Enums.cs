// Stand-in for DevExpress.XtraRichEdit: the enumerations that DocumentManager.DocumentMgr names
// (file formats, alignments, line spacing, borders, widths, table fitting, search options).
namespace DevExpress.XtraRichEdit
{
    /// <summary>File formats that the document server loads and saves.</summary>
    public enum DocumentFormat
    {
        Undefined,
        PlainText,
        Rtf,
        Html,
        OpenXml,
        Mht,
        WordML,
        OpenDocument,
        Doc
    }
}

namespace DevExpress.XtraRichEdit.API.Native
{
    public enum ParagraphAlignment
    {
        Left,
        Right,
        Center,
        Justify
    }

    public enum ParagraphLineSpacing
    {
        Single,
        Sesquialteral,
        Double,
        Multiple,
        Exactly,
        AtLeast
    }

    public enum UnderlineType
    {
        None,
        Single,
        Double
    }

    public enum TableBorderLineStyle
    {
        None,
        Single,
        Double
    }

    public enum TableCellVerticalAlignment
    {
        Top,
        Center,
        Bottom
    }

    /// <summary>How a preferred width is measured: not set, automatic, document units or fiftieths of a percent.</summary>
    public enum WidthType
    {
        None,
        Auto,
        Fixed,
        FiftiethsOfPercent
    }

    /// <summary>How a new table sizes its columns.</summary>
    public enum AutoFitBehaviorType
    {
        AutoFitToContents,
        AutoFitToWindow,
        FixedColumnWidth
    }

    public enum TableRowAlignment
    {
        Left,
        Center,
        Right
    }

    [System.Flags]
    public enum SearchOptions
    {
        None = 0,
        CaseSensitive = 1
    }
}
