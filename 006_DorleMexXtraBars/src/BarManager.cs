using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DorleMex.XtraBars.Controls;
using DorleMex.XtraBars.Internal;
using DorleMex.XtraBars.Utils;
using DorleMex.XtraBars.Docking;
using DorleMex.XtraBars.Painters;
using DorleMex.XtraBars.ViewInfo;
using DorleMex.XtraEditors.Persistent;
using DorleMex.XtraEditors.Painters;
using DorleMex.XtraEditors.Repository;

namespace DorleMex.XtraBars {
	/// <summary>
	/// Owns the items and bars of one form. At EndInit it makes the links the designer described and
	/// puts each bar into the dock control of its side; it raises ItemClick for every item clicked.
	/// </summary>
	[ToolboxItem(true), DesignTimeVisible(true)]
	public class BarManager : Component, ISupportInitialize {
		/// <summary>
		/// Off-screen point where hidden popup windows are parked.
		/// </summary>
		internal static Point zeroPoint = new Point(-10000, -10000);
		Bars bars;
		BarItems items;
		BarManagerCategories categories;
		BarDockControls dockControls;
		bool allowCustomization = true, dockingEnabled = true;
		PersistentRepository editorsRepository;
		Form form;
		ImageList images;
		Font itemsFont;
		int maxItemId, initCount;
		BarDrawParameters drawParameters;
		BarLinkPainters linkPainters;
		Hashtable editPainters;
		ArrayList openedMenus;
		BarQuickCustomizationItem quickCustomizationItem;
		ItemClickEventHandler itemClick;
		public event ItemClickEventHandler ItemClick { add { itemClick += value; } remove { itemClick -= value; } }

		public BarManager() {
			this.bars = new Bars(this);
			this.items = new BarItems(this);
			this.categories = new BarManagerCategories();
			this.dockControls = new BarDockControls();
			this.drawParameters = new BarDrawParameters(this);
			this.editPainters = new Hashtable();
			this.openedMenus = new ArrayList();
			this.linkPainters = new BarLinkPainters();
			linkPainters[typeof(BarItem)] = new BarLinkPainter();
			linkPainters[typeof(BarButtonItem)] = new BarButtonLinkPainter();
			linkPainters[typeof(BarCustomContainerItem)] = new BarCustomContainerLinkPainter();
			linkPainters[typeof(BarStaticItem)] = new BarStaticLinkPainter();
			linkPainters[typeof(BarEditItem)] = new BarEditLinkPainter();
			linkPainters[typeof(BarQuickCustListItem)] = new BarQuickCustListLinkPainter();
			linkPainters[typeof(BarQuickCustomizationItem)] = new BarQuickCustomizationLinkPainter();
		}

		public Bars Bars { get { return bars; } }
		public BarItems Items { get { return items; } }
		public BarManagerCategories Categories { get { return categories; } }
		public BarDockControls DockControls { get { return dockControls; } }
		public bool AllowCustomization { get { return allowCustomization; } set { allowCustomization = value; LayoutChanged(); } }
		/// <summary>
		/// Lets a floating bar dropped on a dock control dock there.
		/// </summary>
		public bool DockingEnabled { get { return dockingEnabled; } set { dockingEnabled = value; } }
		public PersistentRepository EditorsRepository { get { return editorsRepository; } set { editorsRepository = value; } }
		public Form Form {
			get { return form; }
			set {
				if(form == value) return;
				if(form != null) { form.Deactivate -= new EventHandler(OnFormDeactivate); BarMenuFilter.UnregisterShortCuts(this); }
				form = value;
				if(form != null) { form.Deactivate += new EventHandler(OnFormDeactivate); BarMenuFilter.RegisterShortCuts(this); }
				if(!IsInitializing) UpdateDocking();
			}
		}
		public ImageList Images { get { return images; } set { images = value; LayoutChanged(); } }
		public Font ItemsFont { get { return itemsFont; } set { itemsFont = value; LayoutChanged(); } }
		internal Font ItemsFontCore { get { return itemsFont != null ? itemsFont : Control.DefaultFont; } }
		public int MaxItemId { get { return maxItemId; } set { maxItemId = value; } }
		internal int GetNewItemId() { return ++maxItemId; }
		internal BarDrawParameters DrawParameters { get { return drawParameters; } }
		internal Hashtable LinkPainters { get { return linkPainters; } }
		internal bool IsInitializing { get { return initCount > 0; } }
		internal bool IsDesignMode { get { return DesignMode; } }
		/// <summary>
		/// True while the user rearranges the bars; links then show without highlight.
		/// </summary>
		internal bool IsCustomizing { get { return customizing; } set { customizing = value; LayoutChanged(); } }
		bool customizing, floatingBarHasShadow = true, submenuHasShadow = true;
		Image subMenuBackgroundImage;
		public bool FloatingBarHasShadow { get { return floatingBarHasShadow; } set { floatingBarHasShadow = value; } }
		public bool SubmenuHasShadow { get { return submenuHasShadow; } set { submenuHasShadow = value; } }
		/// <summary>
		/// A picture drawn behind the menus instead of their plain background.
		/// </summary>
		public Image SubMenuBackgroundImage { get { return subMenuBackgroundImage; } set { subMenuBackgroundImage = value; } }
		internal BarQuickCustomizationItem QuickCustomizationItem {
			get {
				if(quickCustomizationItem == null) {
					quickCustomizationItem = new BarQuickCustomizationItem();
					quickCustomizationItem.manager = this;
				}
				return quickCustomizationItem;
			}
		}

		public void BeginInit() { initCount++; }
		/// <summary>
		/// Makes the links of the bars, sub-menus and popup menus, then docks the bars.
		/// </summary>
		public void EndInit() {
			if(initCount == 0) return;
			if(--initCount > 0) return;
			foreach(BarItem item in Items) {
				BarCustomContainerItem container = item as BarCustomContainerItem;
				if(container != null) container.CreateLinks();
			}
			foreach(Bar bar in Bars) bar.CreateLinks();
			foreach(PopupMenu menu in PopupMenus) menu.CreateLinks();
			UpdateDocking();
		}
		ArrayList popupMenus = new ArrayList();
		internal ArrayList PopupMenus { get { return popupMenus; } }
		/// <summary>
		/// Dock controls the designer left without a side get Top, Bottom, Left and Right in the order
		/// they were added.
		/// </summary>
		internal void UpdateDocking() {
			if(Form == null) return;
			BarDockStyle[] styles = new BarDockStyle[] { BarDockStyle.Top, BarDockStyle.Bottom, BarDockStyle.Left, BarDockStyle.Right };
			for(int i = 0; i < DockControls.Count; i++) {
				BarDockControl dc = DockControls[i];
				dc.Manager = this;
				if(dc.DockStyle == BarDockStyle.None && i < styles.Length && DockControls[styles[i]] == null) dc.DockStyle = styles[i];
			}
			foreach(Bar bar in Bars) bar.UpdateDocking();
		}
		internal void LayoutChanged() {
			drawParameters.UpdateFonts();
			foreach(Bar bar in Bars) if(bar.BarControl != null) bar.BarControl.LayoutChanged();
		}
		internal void RaiseItemClick(ItemClickEventArgs e) {
			if(itemClick != null) itemClick(this, e);
		}
		/// <summary>
		/// The painter of an editor kind, made once for each settings class.
		/// </summary>
		internal PainterBaseEdit GetPainter(PersistentBaseEdit properties) {
			Type type = properties.GetType();
			PainterBaseEdit painter = (PainterBaseEdit)editPainters[type];
			if(painter == null) {
				painter = properties.CreatePainter();
				editPainters[type] = painter;
			}
			return painter;
		}

		#region Menus
		internal ArrayList OpenedMenus { get { return openedMenus; } }
		internal void AddOpenedMenu(object menu) {
			if(openedMenus.Count == 0) BarMenuFilter.Register(this);
			openedMenus.Add(menu);
		}
		internal void RemoveOpenedMenu(object menu) {
			openedMenus.Remove(menu);
			if(openedMenus.Count == 0) BarMenuFilter.Unregister(this);
		}
		/// <summary>
		/// Closes every open menu and drop-down of the manager.
		/// </summary>
		public void CloseMenus() {
			for(int i = openedMenus.Count - 1; i >= 0; i--) {
				if(i >= openedMenus.Count) continue;
				object opened = openedMenus[i];
				SubMenuFormBarControl menu = opened as SubMenuFormBarControl;
				if(menu != null) menu.CloseSelf();
				PopupControlContainer container = opened as PopupControlContainer;
				if(container != null) container.HidePopup();
			}
			foreach(Bar bar in Bars) if(bar.BarControl != null) bar.BarControl.ClearSelection();
		}
		void OnFormDeactivate(object sender, EventArgs e) {
			if(openedMenus.Count == 0) return;
			// The menu windows take no focus; losing it to another window of the program closes them.
			Form active = Form.ActiveForm;
			if(active is IBarObject) return;
			CloseMenus();
		}
		/// <summary>
		/// Runs the item whose shortcut matches the keys, when the manager's form has the focus.
		/// </summary>
		internal bool ProcessShortCut(Keys keys) {
			if(Form == null || !Form.ContainsFocus && Form.ActiveMdiChild == null) return false;
			if(keys == Keys.Escape && openedMenus.Count > 0) { CloseMenus(); return true; }
			foreach(BarItem item in Items) {
				if(item.ShortCut == Shortcut.None || (Keys)item.ShortCut != keys || !item.Enabled) continue;
				BarItemLink link = null;
				foreach(BarItemLink l in item.Links.ToArray()) if(l.CanVisible) { link = l; break; }
				if(link == null) continue;
				link.OnLinkClick();
				return true;
			}
			return false;
		}
		#endregion

		/// <summary>
		/// Where a popup of the given size goes: below the owner (bottom) unless it would leave the
		/// screen, then above it (top less the height); it is kept inside the screen horizontally.
		/// </summary>
		internal static Point CalcLocation(Point bottom, Point top, Size size, int shadowSize) {
			Rectangle screen = Screen.GetWorkingArea(bottom);
			Point p = bottom;
			if(p.Y + size.Height + shadowSize > screen.Bottom && top.Y - size.Height >= screen.Top) p = new Point(top.X, top.Y - size.Height);
			if(p.X + size.Width + shadowSize > screen.Right) p.X = Math.Max(screen.Left, screen.Right - size.Width - shadowSize);
			if(p.X < screen.Left) p.X = screen.Left;
			return p;
		}
		/// <summary>
		/// The cursor is hidden while a window is repainted under it during a bar drag, so it leaves no
		/// trail.
		/// </summary>
		internal static bool NeedHideCursor(Control control) {
			DorleMex.XtraBars.Forms.BarControlForm form = control as DorleMex.XtraBars.Forms.BarControlForm;
			if(form == null || form.BarControl == null || form.BarControl.Bar == null) return false;
			return form.BarControl.Bar.IsDragging && form.Bounds.Contains(Control.MousePosition);
		}
		protected override void Dispose(bool disposing) {
			if(disposing) {
				CloseMenus();
				BarMenuFilter.Unregister(this);
				Form = null;
				foreach(Bar bar in new ArrayList(Bars)) bar.Dispose();
				Items.Clear();
				drawParameters.Dispose();
			}
			base.Dispose(disposing);
		}
	}

	/// <summary>
	/// Category names of the items; an item keeps the index of its category.
	/// </summary>
	public class BarManagerCategories : CollectionBase {
		public string this[int index] { get { return (string)List[index]; } }
		public int Add(string name) { return List.Add(name); }
		public int IndexOf(string name) { return List.IndexOf(name); }
		public bool Contains(string name) { return List.Contains(name); }
	}
}

namespace DorleMex.XtraBars.Internal {
	using System;
	using System.Collections;
	/// <summary>
	/// Link painters by item type; a type without its own painter uses the one of its nearest base.
	/// </summary>
	internal class BarLinkPainters : Hashtable {
		public override object this[object key] {
			get {
				Type type = key as Type;
				while(type != null) {
					object res = base[type];
					if(res != null) return res;
					type = type.BaseType;
				}
				return base[key];
			}
			set { base[key] = value; }
		}
	}

}

namespace DorleMex.XtraBars.Utils {
	using System;
	using System.Collections;
	using System.Drawing;
	using System.Windows.Forms;
	/// <summary>
	/// Watches the program's mouse and keys while the forms of a manager are shown: a press outside the
	/// bar windows closes the open menus, and a shortcut runs its item.
	/// </summary>
	internal class BarMenuFilter : IMessageFilter {
		const int WM_KEYDOWN = 0x100, WM_SYSKEYDOWN = 0x104, WM_LBUTTONDOWN = 0x201, WM_RBUTTONDOWN = 0x204, WM_MBUTTONDOWN = 0x207,
			WM_NCLBUTTONDOWN = 0xA1, WM_NCRBUTTONDOWN = 0xA4;
		static BarMenuFilter instance;
		static ArrayList menuManagers = new ArrayList();
		static ArrayList shortCutManagers = new ArrayList();
		static void EnsureInstalled() {
			if(instance != null) return;
			instance = new BarMenuFilter();
			Application.AddMessageFilter(instance);
		}
		internal static void Register(BarManager manager) {
			EnsureInstalled();
			if(!menuManagers.Contains(manager)) menuManagers.Add(manager);
		}
		internal static void Unregister(BarManager manager) { menuManagers.Remove(manager); }
		internal static void RegisterShortCuts(BarManager manager) {
			EnsureInstalled();
			if(!shortCutManagers.Contains(manager)) shortCutManagers.Add(manager);
		}
		internal static void UnregisterShortCuts(BarManager manager) { shortCutManagers.Remove(manager); }
		public bool PreFilterMessage(ref Message m) {
			switch(m.Msg) {
				case WM_LBUTTONDOWN: case WM_RBUTTONDOWN: case WM_MBUTTONDOWN: case WM_NCLBUTTONDOWN: case WM_NCRBUTTONDOWN:
					if(menuManagers.Count > 0) OnMouseDown(Control.FromChildHandle(m.HWnd));
					break;
				case WM_KEYDOWN: case WM_SYSKEYDOWN:
					Keys keys = (Keys)(int)(long)m.WParam | Control.ModifierKeys;
					foreach(BarManager manager in new ArrayList(shortCutManagers)) if(manager.ProcessShortCut(keys)) return true;
					break;
			}
			return false;
		}
		static void OnMouseDown(Control target) {
			Point p = Control.MousePosition;
			for(Control c = target; c != null; c = c.Parent) {
				IBarObject barObject = c as IBarObject;
				if(barObject != null && barObject.IsBarObject && !barObject.CloseMenuOnClick(p)) return;
			}
			foreach(BarManager manager in new ArrayList(menuManagers)) manager.CloseMenus();
		}
	}
}
