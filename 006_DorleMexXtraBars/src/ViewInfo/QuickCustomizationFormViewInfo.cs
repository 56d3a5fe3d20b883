/*
 * Floating-bar form view info variant that hides the caption and paints the form background with
 * the submenu brush.
 */
using System.Drawing;
namespace DorleMex.XtraBars.ViewInfo {
    public class QuickCustomizationFormViewInfo : FloatingBarControlFormViewInfo {
        public QuickCustomizationFormViewInfo(BarDrawParameters parameters) : base(parameters) { }
        public override bool IsShowCaption { get { return false; } }
        public override Brush FormBackBrush { get { return DrawParameters.SubMenuBackGroundBrush; } }
    }
}
