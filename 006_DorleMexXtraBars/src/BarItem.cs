using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DorleMex.XtraBars.Controls;
using DorleMex.XtraBars.ViewInfo;
using DorleMex.XtraEditors.Repository;

namespace DorleMex.XtraBars {
	/// <summary>
	/// A command of the manager. It shows through its links, on bars and in menus; every link shares
	/// the item's caption, state and ItemClick.
	/// </summary>
	[ToolboxItem(false), DesignTimeVisible(false)]
	public class BarItem : Component {
		internal BarManager manager;
		string caption = "", hint = "", name = "";
		int categoryIndex, id, imageIndex = -1;
		bool enabled = true;
		BarItemVisibility visibility = BarItemVisibility.Always;
		Shortcut shortCut = Shortcut.None;
		BarItemPaintStyle paintStyle = BarItemPaintStyle.Standard;
		BarItemBorderStyle borderStyle = BarItemBorderStyle.None;
		Image glyph;
		BarItemLinkCollection links = new BarItemLinkCollection();
		ItemClickEventHandler itemClick;
		public event ItemClickEventHandler ItemClick { add { itemClick += value; } remove { itemClick -= value; } }

		/// <summary>
		/// Setting the manager moves the item into that manager's Items.
		/// </summary>
		[Browsable(false)]
		public BarManager Manager {
			get { return manager; }
			set {
				if(manager == value) return;
				if(manager != null) manager.Items.InternalRemove(this);
				manager = value;
				if(manager != null) {
					manager.Items.InternalAdd(this);
					if(Id == 0) Id = manager.GetNewItemId();
				}
			}
		}
		public string Name { get { return name; } set { name = value == null ? "" : value; } }
		public int Id { get { return id; } set { id = value; } }
		public string Caption {
			get { return caption; }
			set {
				if(value == null) value = "";
				if(caption == value) return;
				caption = value;
				OnLinksLayoutChanged();
			}
		}
		public string Hint { get { return hint; } set { hint = value == null ? "" : value; } }
		public int CategoryIndex { get { return categoryIndex; } set { categoryIndex = value; } }
		public bool Enabled {
			get { return enabled; }
			set {
				if(enabled == value) return;
				enabled = value;
				OnEnabledChanged();
			}
		}
		public BarItemVisibility Visibility {
			get { return visibility; }
			set {
				if(visibility == value) return;
				visibility = value;
				OnLinksLayoutChanged();
			}
		}
		public int ImageIndex {
			get { return imageIndex; }
			set { if(imageIndex == value) return; imageIndex = value; OnLinksLayoutChanged(); }
		}
		public Image Glyph {
			get { return glyph; }
			set { if(glyph == value) return; glyph = value; OnLinksLayoutChanged(); }
		}
		[Browsable(false)]
		public ImageList Images { get { return Manager != null ? Manager.Images : null; } }
		public Shortcut ShortCut {
			get { return shortCut; }
			set { if(shortCut == value) return; shortCut = value; OnLinksLayoutChanged(); }
		}
		public BarItemPaintStyle PaintStyle {
			get { return paintStyle; }
			set { if(paintStyle == value) return; paintStyle = value; OnLinksLayoutChanged(); }
		}
		public virtual BarItemBorderStyle BorderStyle {
			get { return borderStyle; }
			set { if(borderStyle == value) return; borderStyle = value; OnLinksLayoutChanged(); }
		}
		[Browsable(false)]
		public BarItemLinkCollection Links { get { return links; } }
		public virtual bool CanShowHighlighted { get { return true; } }
		public virtual bool CanShowPressed { get { return true; } }
		/// <summary>
		/// Whether a click on one of the links closes the open menus before ItemClick is raised.
		/// </summary>
		internal virtual bool CloseMenusOnClick { get { return true; } }
		internal virtual BarItemLink CreateLink(BarItemLinks links, object linkedObject) { return new BarItemLink(links, this, linkedObject); }
		internal virtual BarLinkViewInfo CreateLinkViewInfo(BarDrawParameters parameters, BarItemLink link) { return new BarLinkViewInfo(parameters, link); }
		/// <summary>
		/// Raises ItemClick on the item, then on the manager.
		/// </summary>
		internal virtual void OnClick(BarItemLink link) {
			ItemClickEventArgs e = new ItemClickEventArgs(this, link);
			if(itemClick != null) itemClick(this, e);
			if(Manager != null) Manager.RaiseItemClick(e);
		}
		protected void OnLinksLayoutChanged() {
			foreach(BarItemLink link in Links.ToArray()) link.Changed();
		}
		protected virtual void OnEnabledChanged() {
			foreach(BarItemLink link in Links.ToArray()) link.Invalidate();
		}
		protected override void Dispose(bool disposing) {
			if(disposing) {
				foreach(BarItemLink link in Links.ToArray()) link.Dispose();
				Manager = null;
			}
			base.Dispose(disposing);
		}
		public override string ToString() { return Name.Length > 0 ? Name : Caption; }
	}

	/// <summary>
	/// A button: a plain command, a check button that keeps a Down state, or a button with a drop-down
	/// control opened from its arrow.
	/// </summary>
	public class BarButtonItem : BarItem {
		BarButtonStyle buttonStyle = BarButtonStyle.Default;
		bool down, allowAllUp, actAsDropDown;
		int groupIndex;
		PopupControlContainer dropDownControl;
		public BarButtonItem() { }
		public BarButtonStyle ButtonStyle {
			get { return buttonStyle; }
			set { if(buttonStyle == value) return; buttonStyle = value; OnLinksLayoutChanged(); }
		}
		/// <summary>
		/// Pressed state of a check button. Pressing one button of a group releases the others.
		/// </summary>
		public bool Down {
			get { return down; }
			set {
				if(down == value) return;
				down = value;
				if(down && GroupIndex != 0 && Manager != null) {
					foreach(BarItem item in Manager.Items) {
						BarButtonItem button = item as BarButtonItem;
						if(button != null && button != this && button.GroupIndex == GroupIndex) button.Down = false;
					}
				}
				OnEnabledChanged();
			}
		}
		public int GroupIndex { get { return groupIndex; } set { groupIndex = value; } }
		/// <summary>
		/// Lets the last pressed button of a group be released by a click.
		/// </summary>
		public bool AllowAllUp { get { return allowAllUp; } set { allowAllUp = value; } }
		public PopupControlContainer DropDownControl { get { return dropDownControl; } set { dropDownControl = value; } }
		/// <summary>
		/// A drop-down button that opens its control from the whole button and shows no separate arrow.
		/// </summary>
		public bool ActAsDropDown { get { return actAsDropDown; } set { if(actAsDropDown == value) return; actAsDropDown = value; OnLinksLayoutChanged(); } }
		internal override BarItemLink CreateLink(BarItemLinks links, object linkedObject) { return new BarButtonItemLink(links, this, linkedObject); }
		internal override BarLinkViewInfo CreateLinkViewInfo(BarDrawParameters parameters, BarItemLink link) { return new BarButtonLinkViewInfo(parameters, link); }
		internal override void OnClick(BarItemLink link) {
			if(ButtonStyle == BarButtonStyle.Check) {
				if(!(Down && GroupIndex != 0 && !AllowAllUp)) Down = !Down;
			}
			base.OnClick(link);
		}
	}

	/// <summary>
	/// An item whose links hold their own links, shown as a menu.
	/// </summary>
	public class BarCustomContainerItem : BarItem, IBarLinksOwner {
		BarItemLinks itemLinks;
		LinksInfo linksPersistInfo;
		public BarCustomContainerItem() { this.itemLinks = new BarItemLinks(this); }
		[Browsable(false)]
		public BarItemLinks ItemLinks { get { return itemLinks; } }
		/// <summary>
		/// The designer's list of links. While the manager is initializing the links are made at its
		/// EndInit, so the items they name may be added later.
		/// </summary>
		public LinksInfo LinksPersistInfo {
			get { return linksPersistInfo; }
			set {
				linksPersistInfo = value;
				if(Manager != null && !Manager.IsInitializing) CreateLinks();
			}
		}
		internal void CreateLinks() {
			if(linksPersistInfo != null) linksPersistInfo.CreateLinks(ItemLinks);
		}
		public int LinkCount { get { return ItemLinks.Count; } }
		public BarItemLink GetLink(int index) { return ItemLinks[index]; }
		public BarItemLink AddItem(BarItem item) { return ItemLinks.Add(item); }
		/// <summary>
		/// Puts the item before the given link.
		/// </summary>
		public BarItemLink InsertItem(BarItemLink beforeLink, BarItem item) { return ItemLinks.Insert(beforeLink, item); }
		public void ClearLinks() { ItemLinks.Clear(); }
		public override bool CanShowPressed { get { return false; } }
		internal override bool CloseMenusOnClick { get { return false; } }
		BarManager IBarLinksOwner.Manager { get { return Manager; } }
		bool IBarLinksOwner.IsLinksInMenu { get { return true; } }
		void IBarLinksOwner.OnLinksChanged() {
			foreach(BarItemLink link in Links.ToArray()) {
				BarCustomContainerItemLink containerLink = link as BarCustomContainerItemLink;
				if(containerLink != null && containerLink.SubMenuBarControl != null) containerLink.SubMenuBarControl.LayoutChanged();
			}
		}
		protected override void Dispose(bool disposing) {
			if(disposing) ItemLinks.Clear();
			base.Dispose(disposing);
		}
	}

	public class BarSubItem : BarCustomContainerItem {
		public BarSubItem() { }
		internal override BarItemLink CreateLink(BarItemLinks links, object linkedObject) { return new BarSubItemLink(links, this, linkedObject); }
		internal override BarLinkViewInfo CreateLinkViewInfo(BarDrawParameters parameters, BarItemLink link) { return new BarSubMenuLinkViewInfo(parameters, link); }
	}

	/// <summary>
	/// The quick customization arrow a manager puts at the end of a toolbar.
	/// </summary>
	internal class BarQuickCustomizationItem : BarCustomContainerItem {
		internal override BarItemLink CreateLink(BarItemLinks links, object linkedObject) { return new BarQuickCustomizationItemLink(links, this, linkedObject); }
		internal override BarLinkViewInfo CreateLinkViewInfo(BarDrawParameters parameters, BarItemLink link) { return new BarQuickCustomizationLinkViewInfo(parameters, link); }
	}

	/// <summary>
	/// One row of the quick customization menu; a click shows or hides the bar link it stands for.
	/// </summary>
	internal class BarQuickCustListItem : BarButtonItem {
		QuickCustomizationBarControl quickCustomizationBar;
		internal BarQuickCustListItem(QuickCustomizationBarControl bar, BarItemLink customizingLink) {
			this.quickCustomizationBar = bar;
			this.manager = bar.Manager;
			Caption = customizingLink.Caption;
		}
		internal QuickCustomizationBarControl QuickCustomizationBar { get { return quickCustomizationBar; } }
		internal override bool CloseMenusOnClick { get { return false; } }
		internal override BarItemLink CreateLink(BarItemLinks links, object linkedObject) { return new BarQuickCustListItemLink(links, this, linkedObject); }
		internal override BarLinkViewInfo CreateLinkViewInfo(BarDrawParameters parameters, BarItemLink link) { return new BarQuickCustListLinkViewInfo(parameters, link); }
		internal override void OnClick(BarItemLink link) {
			BarQuickCustListItemLink listLink = (BarQuickCustListItemLink)link;
			listLink.CustomizingLinkVisible = !listLink.CustomizingLinkVisible;
			listLink.Invalidate();
		}
	}

	/// <summary>
	/// A text on a bar, typically a status bar pane.
	/// </summary>
	public class BarStaticItem : BarItem {
		BarStaticItemSize autoSize = BarStaticItemSize.Content;
		int width = 32, leftIndent = 1, rightIndent = 1;
		StringAlignment textAlignment = StringAlignment.Near;
		public BarStaticItem() { base.BorderStyle = BarItemBorderStyle.Lowered; }
		public BarStaticItemSize AutoSize {
			get { return autoSize; }
			set { if(autoSize == value) return; autoSize = value; OnLinksLayoutChanged(); }
		}
		/// <summary>
		/// The width when AutoSize is None, and the least width of a Spring item.
		/// </summary>
		public int Width {
			get { return width; }
			set { if(width == value) return; width = value; OnLinksLayoutChanged(); }
		}
		public int LeftIndent {
			get { return leftIndent; }
			set { if(leftIndent == value) return; leftIndent = value; OnLinksLayoutChanged(); }
		}
		public int RightIndent {
			get { return rightIndent; }
			set { if(rightIndent == value) return; rightIndent = value; OnLinksLayoutChanged(); }
		}
		public StringAlignment TextAlignment {
			get { return textAlignment; }
			set { if(textAlignment == value) return; textAlignment = value; OnEnabledChanged(); }
		}
		public override bool CanShowHighlighted { get { return false; } }
		public override bool CanShowPressed { get { return false; } }
		internal override BarItemLink CreateLink(BarItemLinks links, object linkedObject) { return new BarStaticItemLink(links, this, linkedObject); }
		internal override BarLinkViewInfo CreateLinkViewInfo(BarDrawParameters parameters, BarItemLink link) { return new BarStaticLinkViewInfo(parameters, link); }
		internal override void OnClick(BarItemLink link) { }
	}

	/// <summary>
	/// An item that shows and edits a value with an editor of the editors repository.
	/// </summary>
	public class BarEditItem : BarItem {
		RepositoryItem edit;
		object editValue;
		int width = 100;
		EventHandler editValueChanged;
		public BarEditItem() { }
		public event EventHandler EditValueChanged { add { editValueChanged += value; } remove { editValueChanged -= value; } }
		public RepositoryItem Edit {
			get { return edit; }
			set {
				if(edit == value) return;
				foreach(BarItemLink link in Links.ToArray()) if(link.BarControl != null && link.BarControl.EditingLink == link) link.BarControl.HideEditor();
				edit = value;
				OnLinksLayoutChanged();
			}
		}
		/// <summary>
		/// The value; while an editor is open on one of the links it is the editor's value.
		/// </summary>
		public object EditValue {
			get {
				CustomBarControl editing = EditingControl;
				if(editing != null && editing.ActiveEditor != null) return editing.ActiveEditor.EditValue;
				return editValue;
			}
			set {
				CustomBarControl editing = EditingControl;
				if(editing != null && editing.ActiveEditor != null && !Equals(editing.ActiveEditor.EditValue, value)) editing.ActiveEditor.EditValue = value;
				SetEditValue(value);
			}
		}
		internal void SetEditValue(object value) {
			if(Equals(editValue, value)) return;
			editValue = value;
			foreach(BarItemLink link in Links.ToArray()) {
				BarEditLinkViewInfo vi = link.LinkViewInfo as BarEditLinkViewInfo;
				if(vi != null) vi.UpdateEditViewInfo();
				link.Invalidate();
			}
			if(editValueChanged != null) editValueChanged(this, EventArgs.Empty);
		}
		CustomBarControl EditingControl {
			get {
				foreach(BarItemLink link in Links.ToArray()) if(link.BarControl != null && link.BarControl.EditingLink == link) return link.BarControl;
				return null;
			}
		}
		public int Width {
			get { return width; }
			set { if(width == value) return; width = value; OnLinksLayoutChanged(); }
		}
		public override bool CanShowPressed { get { return false; } }
		internal override BarItemLink CreateLink(BarItemLinks links, object linkedObject) { return new BarEditItemLink(links, this, linkedObject); }
		internal override BarLinkViewInfo CreateLinkViewInfo(BarDrawParameters parameters, BarItemLink link) { return new BarEditLinkViewInfo(parameters, link); }
		protected override void OnEnabledChanged() {
			if(!Enabled) foreach(BarItemLink link in Links.ToArray()) if(link.BarControl != null && link.BarControl.EditingLink == link) link.BarControl.HideEditor();
			base.OnEnabledChanged();
		}
	}
}
