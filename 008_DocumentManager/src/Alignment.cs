using DevExpress.XtraRichEdit.API.Native;

namespace DocumentManager
{
    /// <summary>
    /// Horizontal alignment of the text in a table cell (CellProperties.Alignment).
    /// </summary>
    public enum Alignment
    {
        Left = ParagraphAlignment.Left,
        Center = ParagraphAlignment.Center,
        Right = ParagraphAlignment.Right
    }
}
