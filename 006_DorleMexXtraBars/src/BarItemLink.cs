using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using DorleMex.XtraBars.Controls;
using DorleMex.XtraBars.Painters;
using DorleMex.XtraBars.ViewInfo;

namespace DorleMex.XtraBars {
	/// <summary>
	/// What holds a list of links: a bar, a sub-menu item, a popup menu or a quick customization list.
	/// </summary>
	internal interface IBarLinksOwner {
		BarManager Manager { get; }
		/// <summary>
		/// True when the links are shown as the rows of a menu rather than on a bar.
		/// </summary>
		bool IsLinksInMenu { get; }
		void OnLinksChanged();
	}

	/// <summary>
	/// The links of one holder, in display order. A link joins its item's Links too, and leaves both
	/// lists when it is disposed.
	/// </summary>
	public class BarItemLinks : CollectionBase {
		IBarLinksOwner owner;
		internal BarItemLinks(object owner) { this.owner = (IBarLinksOwner)owner; }
		public object Owner { get { return owner; } }
		public BarManager Manager { get { return owner.Manager; } }
		internal bool IsLinksInMenu { get { return owner.IsLinksInMenu; } }
		public BarItemLink this[int index] { get { return (BarItemLink)InnerList[index]; } }
		public virtual BarItemLink Add(BarItem item) { return Insert(Count, item); }
		public virtual BarItemLink Insert(int index, BarItem item) {
			BarItemLink link = item.CreateLink(this, owner);
			if(index < 0 || index > Count) index = Count;
			InnerList.Insert(index, link);
			item.Links.AddLink(link);
			Changed();
			return link;
		}
		/// <summary>
		/// Puts the new link where beforeLink stands; a link that is not in the list adds at the end.
		/// </summary>
		public virtual BarItemLink Insert(BarItemLink beforeLink, BarItem item) { return Insert(IndexOf(beforeLink), item); }
		public virtual int IndexOf(BarItemLink link) { return InnerList.IndexOf(link); }
		public virtual bool Contains(BarItemLink link) { return InnerList.Contains(link); }
		public virtual void Remove(BarItemLink link) { if(Contains(link)) link.Dispose(); }
		protected override void OnClear() {
			ArrayList list = new ArrayList(InnerList);
			for(int i = list.Count - 1; i >= 0; i--) ((BarItemLink)list[i]).Dispose();
		}
		protected override void OnClearComplete() { Changed(); }
		internal void RemoveLink(BarItemLink link) {
			if(!InnerList.Contains(link)) return;
			InnerList.Remove(link);
			Changed();
		}
		internal void Changed() { owner.OnLinksChanged(); }
	}

	/// <summary>
	/// The links an item has in all holders, in the order they were made.
	/// </summary>
	public class BarItemLinkCollection : ReadOnlyCollectionBase {
		public BarItemLink this[int index] { get { return (BarItemLink)InnerList[index]; } }
		internal void AddLink(BarItemLink link) { InnerList.Add(link); }
		internal void RemoveLink(BarItemLink link) { InnerList.Remove(link); }
		internal BarItemLink[] ToArray() { return (BarItemLink[])InnerList.ToArray(typeof(BarItemLink)); }
	}

	/// <summary>
	/// One appearance of an item on a bar or in a menu. The caption, image and width can differ from
	/// the item's; Enabled and the click always belong to the item.
	/// </summary>
	public class BarItemLink : IDisposable {
		BarItemLinks links;
		BarItem item;
		internal object linkedObject;
		bool beginGroup, visible, mostRecentlyUsed, disposed;
		string caption;
		int imageIndex, width;
		internal CustomBarControl barControl;
		internal BarLinkViewInfo linkViewInfo;
		internal BarItemLink(BarItemLinks ALinks, BarItem AItem, object ALinkedObject) {
			this.links = ALinks;
			this.item = AItem;
			this.linkedObject = ALinkedObject;
			InitVars();
		}
		internal virtual void InitVars() {
			this.beginGroup = false;
			this.visible = true;
			this.mostRecentlyUsed = true;
			this.caption = null;
			this.imageIndex = -1;
			this.width = 0;
			this.barControl = null;
			this.linkViewInfo = null;
		}
		/// <summary>
		/// Makes a link of the same kind for the same item and holder.
		/// </summary>
		protected virtual BarItemLink CreateLink() { return Item.CreateLink(Links, linkedObject); }
		internal BarItemLink Clone() {
			BarItemLink link = CreateLink();
			link.beginGroup = beginGroup; link.visible = visible; link.caption = caption;
			link.imageIndex = imageIndex; link.width = width; link.mostRecentlyUsed = mostRecentlyUsed;
			return link;
		}
		public virtual BarItem Item { get { return item; } }
		public BarItemLinks Links { get { return links; } }
		public BarManager Manager { get { return Item.Manager != null ? Item.Manager : Links.Manager; } }
		/// <summary>
		/// The bar the link is on, or null for a link in a menu.
		/// </summary>
		public Bar Bar { get { return Links.Owner as Bar; } }
		public bool BeginGroup {
			get { return beginGroup; }
			set { if(beginGroup == value) return; beginGroup = value; Changed(); }
		}
		/// <summary>
		/// The link's own flag; the link shows only while the item's Visibility allows it too.
		/// </summary>
		public bool Visible {
			get { return visible; }
			set { if(visible == value) return; visible = value; Changed(); }
		}
		internal bool CanVisible {
			get {
				if(!Visible) return false;
				switch(Item.Visibility) {
					case BarItemVisibility.Never: return false;
					case BarItemVisibility.OnlyInCustomizing: return Manager != null && Manager.IsCustomizing;
					case BarItemVisibility.OnlyInRuntime: return Manager == null || !Manager.IsCustomizing;
				}
				return true;
			}
		}
		public bool MostRecentlyUsed { get { return mostRecentlyUsed; } set { mostRecentlyUsed = value; } }
		public string Caption {
			get { return caption != null ? caption : Item.Caption; }
			set { caption = value; Changed(); }
		}
		public virtual string DisplayCaption { get { return Caption; } }
		public int ImageIndex {
			get { return imageIndex >= 0 ? imageIndex : Item.ImageIndex; }
			set { imageIndex = value; Changed(); }
		}
		/// <summary>
		/// The width the link asks for (an edit link's editor); 0 uses the item's.
		/// </summary>
		public int Width {
			get { return width; }
			set { if(width == value) return; width = value; Changed(); }
		}
		public virtual bool Enabled { get { return Item.Enabled; } }
		public virtual bool CanShowHighlighted { get { return Enabled && Item.CanShowHighlighted; } }
		public Keys ShortCut { get { return (Keys)Item.ShortCut; } }
		public string ShortCutDisplayText { get { return BarUtils.GetShortCutText(ShortCut); } }
		public virtual Font Font { get { return Manager != null ? Manager.ItemsFontCore : Control.DefaultFont; } }
		public bool IsLinkInMenu { get { return Links.IsLinksInMenu; } }
		public virtual bool FixedCaptionWidth { get { return false; } }
		public Image Image {
			get {
				if(Item.Glyph != null) return Item.Glyph;
				ImageList images = Manager != null ? Manager.Images : null;
				if(images == null || ImageIndex < 0 || ImageIndex >= images.Images.Count) return null;
				return images.Images[ImageIndex];
			}
		}
		public bool IsImageExist { get { return Image != null; } }
		public virtual BarItemPaintStyle RealPaintStyle {
			get {
				if(Item.PaintStyle != BarItemPaintStyle.Standard) return Item.PaintStyle;
				return IsImageExist ? BarItemPaintStyle.CaptionInMenu : BarItemPaintStyle.Caption;
			}
		}
		public virtual int RealBarItemHorzIndent { get { return IsLinkInMenu ? Manager.DrawParameters.SubMenuItemHorzIndent : Manager.DrawParameters.BarItemHorzIndent; } }
		public virtual int RealBarItemVertIndent { get { return IsLinkInMenu ? Manager.DrawParameters.SubMenuItemVertIndent : Manager.DrawParameters.BarItemVertIndent; } }
		/// <summary>
		/// The control the link was last laid out on.
		/// </summary>
		public CustomBarControl BarControl { get { return barControl; } }
		public BarLinkViewInfo LinkViewInfo { get { return linkViewInfo; } }
		public Point LinkPointToScreen(Point p) {
			if(BarControl == null) return p;
			return BarControl.PointToScreen(p);
		}
		/// <summary>
		/// Each kind of item makes the view info that lays its links out.
		/// </summary>
		internal BarLinkViewInfo CreateViewInfoCore() { return Item.CreateLinkViewInfo(Manager.DrawParameters, this); }
		public void Invalidate() {
			if(BarControl == null || LinkViewInfo == null || BarControl.IsDisposed) return;
			BarControl.Invalidate(LinkViewInfo.LinkRect);
		}
		/// <summary>
		/// Called after the bar the link is on has laid itself out again.
		/// </summary>
		internal virtual void OnLinkBarLayoutChanged() { }
		/// <summary>
		/// A mouse press on the link. Returns true when the press has done the link's work already
		/// (a sub-menu opened, an editor shown) so that no click follows the release.
		/// </summary>
		internal virtual bool OnLinkPress(Point p) { return false; }
		/// <summary>
		/// The user clicked the link: open menus close first, then the item raises ItemClick.
		/// </summary>
		internal virtual void OnLinkClick() {
			if(!Enabled) return;
			BarManager manager = Manager;
			if(manager != null && Item.CloseMenusOnClick) manager.CloseMenus();
			Item.OnClick(this);
		}
		internal void Changed() {
			if(Links != null) Links.Changed();
		}
		public bool IsDisposed { get { return disposed; } }
		public virtual void Dispose() {
			if(disposed) return;
			disposed = true;
			OnDispose();
			Item.Links.RemoveLink(this);
			Links.RemoveLink(this);
		}
		internal virtual void OnDispose() { }
	}

	public class BarButtonItemLink : BarItemLink {
		bool opened;
		internal BarButtonItemLink(BarItemLinks ALinks, BarItem AItem, object ALinkedObject) : base(ALinks, AItem, ALinkedObject) { }
		internal override void InitVars() { base.InitVars(); this.opened = false; }
		public new BarButtonItem Item { get { return (BarButtonItem)base.Item; } }
		/// <summary>
		/// True while the item's drop-down control is shown from this link.
		/// </summary>
		public bool Opened { get { return opened; } }
		internal override bool OnLinkPress(Point p) {
			if(!Enabled || Item.ButtonStyle != BarButtonStyle.DropDown || Item.DropDownControl == null) return false;
			// A drop-down button opens its control from the arrow part, or from anywhere when it acts
			// as a drop-down.
			bool inArrow = LinkViewInfo != null && !LinkViewInfo.ArrowRect.IsEmpty && LinkViewInfo.ArrowRect.Contains(p);
			if(!inArrow && !Item.ActAsDropDown && !IsLinkInMenu) return false;
			if(Opened) { CloseDropDown(); return true; }
			ShowDropDown();
			return true;
		}
		internal void ShowDropDown() {
			if(LinkViewInfo == null || BarControl == null) return;
			Rectangle r = LinkViewInfo.LinkRect;
			Point bottom = LinkPointToScreen(IsLinkInMenu ? new Point(r.Right, r.Top) : new Point(r.Left, r.Bottom));
			Point top = LinkPointToScreen(IsLinkInMenu ? new Point(r.Right, r.Bottom) : new Point(r.Left, r.Top));
			this.opened = true;
			Item.DropDownControl.ShowPopup(Manager, BarManager.CalcLocation(bottom, top, Item.DropDownControl.Size, 0), this);
			Invalidate();
		}
		internal void CloseDropDown() {
			if(Item.DropDownControl != null) Item.DropDownControl.HidePopup();
		}
		internal void OnDropDownClosed() {
			this.opened = false;
			Invalidate();
		}
		internal override void OnDispose() { if(Opened) CloseDropDown(); }
	}

	public class BarStaticItemLink : BarItemLink {
		internal BarStaticItemLink(BarItemLinks ALinks, BarItem AItem, object ALinkedObject) : base(ALinks, AItem, ALinkedObject) { }
		public new BarStaticItem Item { get { return (BarStaticItem)base.Item; } }
		public override bool FixedCaptionWidth { get { return Item.AutoSize != BarStaticItemSize.Content; } }
	}

	/// <summary>
	/// Link of a sub-menu: pressing it opens or closes the menu of the item's links below or beside it.
	/// </summary>
	public class BarCustomContainerItemLink : BarItemLink {
		internal SubMenuFormBarControl subMenuBarControl;
		internal BarCustomContainerItemLink(BarItemLinks ALinks, BarItem AItem, object ALinkedObject) : base(ALinks, AItem, ALinkedObject) { }
		internal override void InitVars() { base.InitVars(); this.subMenuBarControl = null; }
		public new BarCustomContainerItem Item { get { return (BarCustomContainerItem)base.Item; } }
		public SubMenuFormBarControl SubMenuBarControl { get { return subMenuBarControl; } }
		public bool Opened { get { return subMenuBarControl != null && !subMenuBarControl.IsDisposed && subMenuBarControl.Form != null && subMenuBarControl.Form.Visible; } }
		public virtual BarItemLinks ItemLinks { get { return Item.ItemLinks; } }
		/// <summary>
		/// A link the user has not used lately; the menu shades its glyph column.
		/// </summary>
		public bool IsNotRecentLink(BarItemLink link) { return !link.MostRecentlyUsed; }
		internal override bool OnLinkPress(Point p) {
			if(!Enabled) return true;
			if(Opened) {
				// A press on the open link of a bar closes its menu; inside a menu it stays open.
				if(!IsLinkInMenu) Manager.CloseMenus();
				return true;
			}
			OpenMenu();
			return true;
		}
		protected virtual SubMenuFormBarControl CreateSubMenuControl() { return new SubMenuFormBarControl(Manager, this); }
		/// <summary>
		/// Opens the menu under the link when it is on a bar, beside it when it is in a menu; a menu of
		/// the same control that is open already closes first.
		/// </summary>
		internal virtual void OpenMenu() {
			if(Opened || BarControl == null || LinkViewInfo == null) return;
			BarControl.CloseMenu();
			this.subMenuBarControl = CreateSubMenuControl();
			this.subMenuBarControl.activator = this;
			Manager.AddOpenedMenu(this.subMenuBarControl);
			PlaceMenu();
			this.subMenuBarControl.ShowMenu();
			Invalidate();
		}
		void PlaceMenu() {
			Rectangle r = LinkViewInfo.LinkRect;
			Rectangle owner = new Rectangle(LinkPointToScreen(r.Location), r.Size);
			Point bottom, top;
			if(IsLinkInMenu) {
				bottom = new Point(owner.Right, owner.Top);
				top = new Point(owner.Right, owner.Bottom);
			}
			else {
				bottom = new Point(owner.Left, owner.Bottom);
				top = new Point(owner.Left, owner.Top);
			}
			this.subMenuBarControl.SetOwnerPlace(owner, bottom, top);
		}
		internal virtual void CloseMenu() {
			SubMenuFormBarControl menu = this.subMenuBarControl;
			if(menu == null) return;
			this.subMenuBarControl = null;
			menu.DestroyMenu();
			Invalidate();
		}
		internal override void OnLinkBarLayoutChanged() {
			if(Opened && LinkViewInfo != null) PlaceMenu();
		}
		internal override void OnLinkClick() { }
		internal override void OnDispose() { CloseMenu(); }
	}

	public class BarSubItemLink : BarCustomContainerItemLink {
		internal BarSubItemLink(BarItemLinks ALinks, BarItem AItem, object ALinkedObject) : base(ALinks, AItem, ALinkedObject) { }
		public new BarSubItem Item { get { return (BarSubItem)base.Item; } }
	}

	/// <summary>
	/// The arrow at the end of a toolbar; its menu lists the bar's links with a check for each one shown.
	/// </summary>
	public class BarQuickCustomizationItemLink : BarCustomContainerItemLink {
		internal BarQuickCustomizationItemLink(BarItemLinks ALinks, BarItem AItem, object ALinkedObject) : base(ALinks, AItem, ALinkedObject) { }
		protected override SubMenuFormBarControl CreateSubMenuControl() { return new QuickCustomizationBarControl(Manager, BarControl, this); }
	}

	/// <summary>
	/// Link of an edit item: the value is painted with the item's editor and a press puts a real
	/// editor over the link until it loses the focus.
	/// </summary>
	public class BarEditItemLink : BarItemLink {
		internal BarEditItemLink(BarItemLinks ALinks, BarItem AItem, object ALinkedObject) : base(ALinks, AItem, ALinkedObject) { }
		public new BarEditItem Item { get { return (BarEditItem)base.Item; } }
		/// <summary>
		/// The width of the editor: the link's own, else the item's.
		/// </summary>
		public int EditWidth { get { return Width > 0 ? Width : Item.Width; } }
		internal override bool OnLinkPress(Point p) {
			if(!Enabled || Item.Edit == null || BarControl == null) return true;
			BarEditLinkViewInfo vi = LinkViewInfo as BarEditLinkViewInfo;
			if(vi == null || !vi.EditRectangle.Contains(p)) return true;
			Manager.CloseMenus();
			BarControl.ShowEditor(this);
			return true;
		}
		internal override void OnLinkClick() { }
		internal override void OnDispose() {
			if(BarControl != null && BarControl.EditingLink == this) BarControl.HideEditor();
		}
	}
}
