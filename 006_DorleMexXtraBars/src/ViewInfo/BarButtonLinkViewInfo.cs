/*
 * Chooses which arrows a button item's link shows and when it is highlighted: a small right arrow
 * for drop-down buttons outside menus, a full right arrow for them inside menus, and a highlight
 * kept while the link is opened.
 */
using DorleMex.XtraBars;
namespace DorleMex.XtraBars.ViewInfo {
	using System.Windows.Forms;

	/// <summary>
	/// View info for the button item.
	/// </summary>
	public class BarButtonLinkViewInfo : CustomBarLinkWithRightArrowInfo {
		public BarButtonLinkViewInfo(BarDrawParameters parameters, BarItemLink link)
			: base(parameters, link) {
		}
		
		public override bool IsShowSmallRightArrow { 
			get {
				BarButtonItem item = (BarButtonItem)ItemLink.Item;
				return !IsLinkInMenu && item.ButtonStyle == BarButtonStyle.DropDown && !item.ActAsDropDown; 
			} 
		}
		public override bool IsShowRightArrow { get { return IsLinkInMenu && ((BarButtonItem)ItemLink.Item).ButtonStyle == BarButtonStyle.DropDown; } }
		public override bool IsShowArrowRect { get { return true; } }
		
		public override bool IsShowLinkHighlighted {
			get {
				bool res = base.IsShowLinkHighlighted;
				if(!res) {
					// While the manager is customizing, only the base rule can highlight the link;
					// an opened link does not.
					if(ItemLink.Manager.IsCustomizing) return false;
					BarButtonItemLink link = ItemLink as BarButtonItemLink;
					if(link.Opened) return true;
				}
				return res;
			}
		}
	}
}
