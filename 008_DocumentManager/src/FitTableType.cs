using DevExpress.XtraRichEdit.API.Native;

namespace DocumentManager
{
    /// <summary>
    /// How AddTable sizes the columns: equal fixed widths, the widths given in CellWidth, or the
    /// page width shared out equally.
    /// </summary>
    public enum FitTableType
    {
        FixedTable = AutoFitBehaviorType.FixedColumnWidth,
        AutoFitContent = AutoFitBehaviorType.AutoFitToContents,
        WindowDivideEqualy = AutoFitBehaviorType.AutoFitToWindow
    }
}
