/*
 * Represents a quick-customization list entry as a button link that points to another bar item
 * link and toggles that link's visibility while keeping the customization menu open.
 */
namespace DorleMex.XtraBars {
	internal class BarQuickCustListItemLink : BarButtonItemLink {
		private BarItemLink customizingLink;
		protected override BarItemLink CreateLink() {
			// The copy is built with the same Links, Item and linked object, but its customizing
			// link starts out null.
			return new BarQuickCustListItemLink(Links, Item, linkedObject);
		}
		internal BarQuickCustListItemLink(BarItemLinks ALinks, BarItem AItem, object ALinkedObject)
			: base(ALinks, AItem, ALinkedObject) {
			this.customizingLink = null;
		}
		internal override void InitVars() {
			base.InitVars();
		}
		public virtual bool CustomizingLinkVisible {
			get {
				return CustomizingLink.Visible;
			}
			set {
				BarQuickCustListItem item = Item as BarQuickCustListItem;
				try {
					// Closing is blocked while Visible changes and re-enabled in finally, even if
					// the change throws.
					item.QuickCustomizationBar.CustomizingBarControl.Bar.canCloseMenu = false;
					CustomizingLink.Visible = value;
				}
				finally {
					// When a quick customization link exists, the customization bar is re-attached
					// as its submenu, with that link as activator, and then relaid out.
					if(item.QuickCustomizationBar.CustomizingBarControl.QuickCustomizationLink != null) {
						item.QuickCustomizationBar.CustomizingBarControl.QuickCustomizationLink.subMenuBarControl = item.QuickCustomizationBar;
						item.QuickCustomizationBar.CustomizingBarControl.QuickCustomizationLink.subMenuBarControl.activator = item.QuickCustomizationBar.CustomizingBarControl.QuickCustomizationLink;
						item.QuickCustomizationBar.CustomizingBarControl.QuickCustomizationLink.OnLinkBarLayoutChanged();
					}
					item.QuickCustomizationBar.CustomizingBarControl.Bar.canCloseMenu = true;
				}
			}
		}
		public virtual BarItemLink CustomizingLink {
			get {
				return customizingLink;
			}
			set {
				customizingLink = value;
			}
		}
	}
}
