using DevExpress.XtraRichEdit.API.Native;

namespace DocumentManager
{
    /// <summary>
    /// Position of a table between the page margins.
    /// </summary>
    public enum TableAlignment
    {
        Left = TableRowAlignment.Left,
        Center = TableRowAlignment.Center,
        Right = TableRowAlignment.Right
    }
}
