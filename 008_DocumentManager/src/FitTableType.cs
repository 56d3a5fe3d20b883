using DevExpress.XtraRichEdit.API.Native;

namespace DocumentManager
{
    /// <summary>
    /// How AddTable sizes the columns: fixed widths or widths fitted to the contents (both taking
    /// the widths given in CellWidth), or the page width shared out equally.
    /// </summary>
    public enum FitTableType
    {
        FixedTable = AutoFitBehaviorType.FixedColumnWidth,
        AutoFitContent = AutoFitBehaviorType.AutoFitToContents,
        WindowDivideEqualy = AutoFitBehaviorType.AutoFitToWindow
    }
}
