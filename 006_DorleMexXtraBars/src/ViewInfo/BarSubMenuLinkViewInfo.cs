/*
 * Makes a submenu link show a small right arrow everywhere except on a main menu bar, and a full
 * right arrow when it sits in a menu.
 */
using DorleMex.XtraBars;

namespace DorleMex.XtraBars.ViewInfo {
    /// <summary>
    /// View info for the regular subitem
    /// </summary>
    public class BarSubMenuLinkViewInfo : BarLinkContainerLinkViewInfo {
        public BarSubMenuLinkViewInfo(BarDrawParameters parameters, BarItemLink link) : base(parameters, link) {}
        
        public override bool IsShowSmallRightArrow { get { return BarControl == null || !BarControl.IsMainMenu; } }
        public override bool IsShowRightArrow { get { return IsLinkInMenu; } }
    }
}
