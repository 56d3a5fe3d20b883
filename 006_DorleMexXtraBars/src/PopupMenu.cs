/*
 * PopupMenu holds its links in BarItemLinks and rebuilds them from LinksPersistInfo only when
 * neither its own BeginInit/EndInit count nor its manager is initializing. Setting Manager moves
 * the menu between the managers' PopupMenus lists. ShowPopup closes the manager's open menus,
 * makes a new menu control, registers it as opened and shows it. PopupControlContainer moves
 * itself into a PopupContainerForm made on demand and registers with the manager. HidePopup
 * removes that registration and tells the button link it was opened for. The container and its
 * form both answer CloseMenuOnClick with false.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DorleMex.XtraBars.Controls;

namespace DorleMex.XtraBars {
	/// <summary>
	/// A context menu of bar items, shown where the program asks.
	/// </summary>
	[ToolboxItem(true), DesignTimeVisible(true)]
	public class PopupMenu : Component, IBarLinksOwner, ISupportInitialize {
		BarManager manager;
		BarItemLinks itemLinks;
		LinksInfo linksPersistInfo;
		/// <summary>
		/// Nesting depth of BeginInit; links are built only once it is back to zero.
		/// </summary>
		int initCount;
		SubMenuFormBarControl menuControl;
		public PopupMenu() { this.itemLinks = new BarItemLinks(this); }
		public BarManager Manager {
			get { return manager; }
			set {
				if(manager == value) return;
				if(manager != null) manager.PopupMenus.Remove(this);
				manager = value;
				if(manager != null) {
					manager.PopupMenus.Add(this);
					// While the manager is still initializing, the links are not built here.
					if(!manager.IsInitializing && initCount == 0) CreateLinks();
				}
			}
		}
		public BarItemLinks ItemLinks { get { return itemLinks; } }
		public LinksInfo LinksPersistInfo {
			get { return linksPersistInfo; }
			set {
				linksPersistInfo = value;
				if(Manager != null && !Manager.IsInitializing && initCount == 0) CreateLinks();
			}
		}
		/// <summary>
		/// Rebuilding clears the holder first, so links added with AddItem are lost.
		/// </summary>
		internal void CreateLinks() {
			if(linksPersistInfo != null) linksPersistInfo.CreateLinks(ItemLinks);
		}
		public BarItemLink AddItem(BarItem item) { return ItemLinks.Add(item); }
		public void ClearLinks() { ItemLinks.Clear(); }
		public void BeginInit() { initCount++; }
		public void EndInit() {
			// An EndInit without a matching BeginInit is ignored, so the count never goes below
			// zero.
			if(initCount > 0 && --initCount == 0 && Manager != null && !Manager.IsInitializing) CreateLinks();
		}
		public bool Opened { get { return menuControl != null && !menuControl.IsDisposed && menuControl.Form != null && menuControl.Form.Visible; } }
		/// <summary>
		/// Opens the menu with its top left corner at the screen point, or above it near the bottom of
		/// the screen.
		/// </summary>
		public void ShowPopup(Point p) {
			if(Manager == null) return;
			Manager.CloseMenus();
			// Every call makes a new menu control, and it is registered with the manager before it
			// is shown.
			menuControl = new SubMenuFormBarControl(Manager, this);
			Manager.AddOpenedMenu(menuControl);
			menuControl.SetOwnerPlace(Rectangle.Empty, p, p);
			menuControl.ShowMenu();
		}
		public void HidePopup() {
			if(menuControl != null) menuControl.CloseSelf();
			menuControl = null;
		}
		BarManager IBarLinksOwner.Manager { get { return Manager; } }
		bool IBarLinksOwner.IsLinksInMenu { get { return true; } }
		/// <summary>
		/// Only an open menu lays itself out again when the links change.
		/// </summary>
		void IBarLinksOwner.OnLinksChanged() { if(Opened) menuControl.LayoutChanged(); }
		protected override void Dispose(bool disposing) {
			if(disposing) {
				HidePopup();
				ItemLinks.Clear();
				// Clearing Manager last also removes the menu from the manager's PopupMenus list.
				Manager = null;
			}
			base.Dispose(disposing);
		}
	}

	/// <summary>
	/// A panel of any controls that a drop-down button shows under itself as a popup.
	/// </summary>
	[ToolboxItem(true)]
	public class PopupControlContainer : Panel, IBarObject {
		BarManager manager;
		PopupContainerForm popupForm;
		/// <summary>
		/// Button link the popup was opened for; null when it is shown through the public
		/// ShowPopup.
		/// </summary>
		BarButtonItemLink ownerLink;
		public PopupControlContainer() {
			Visible = false;
		}
		public BarManager Manager { get { return manager; } set { manager = value; } }
		public bool IsPopupOpen { get { return popupForm != null && popupForm.Visible; } }
		public void ShowPopup(Point p) { ShowPopup(Manager, p, null); }
		internal void ShowPopup(BarManager manager, Point p, BarButtonItemLink link) {
			if(manager == null) manager = Manager;
			// A popup that is already open is hidden first, so its previous owner link gets
			// OnDropDownClosed.
			if(IsPopupOpen) HidePopup();
			if(popupForm == null || popupForm.IsDisposed) popupForm = new PopupContainerForm(this);
			this.ownerLink = link;
			Parent = popupForm;
			Location = Point.Empty;
			Visible = true;
			// The container sits at the form's origin, and the form's client area takes the
			// container's size.
			popupForm.ClientSize = Size;
			popupForm.Location = p;
			if(manager != null) {
				this.manager = manager;
				manager.AddOpenedMenu(this);
				// The owner is the MDI parent when there is one, otherwise the manager's form.
				if(manager.Form != null) popupForm.Owner = manager.Form.MdiParent != null ? manager.Form.MdiParent : manager.Form;
			}
			popupForm.Show();
		}
		/// <summary>
		/// Hides the popup and tells the button it came from.
		/// </summary>
		public void HidePopup() {
			if(popupForm == null || !popupForm.Visible) return;
			popupForm.Hide();
			if(Manager != null) Manager.RemoveOpenedMenu(this);
			BarButtonItemLink link = ownerLink;
			// The field is cleared before the call, so a link that call sets is not wiped
			// afterwards.
			ownerLink = null;
			if(link != null) link.OnDropDownClosed();
		}
		bool IBarObject.IsBarObject { get { return true; } }
		BarManager IBarObject.Manager { get { return Manager; } }
		bool IBarObject.CloseMenuOnClick(Point p) { return false; }
		protected override void Dispose(bool disposing) {
			if(disposing) {
				HidePopup();
				if(popupForm != null && !popupForm.IsDisposed) {
					// Detaching the container first keeps disposing the form from disposing the
					// container as its child control.
					Parent = null;
					popupForm.Dispose();
				}
			}
			base.Dispose(disposing);
		}
	}

	/// <summary>
	/// Borderless window that hosts a shown PopupControlContainer without taking the focus.
	/// </summary>
	internal class PopupContainerForm : Form, IBarObject {
		PopupControlContainer container;
		internal PopupContainerForm(PopupControlContainer container) {
			this.container = container;
			FormBorderStyle = FormBorderStyle.None;
			ShowInTaskbar = false;
			StartPosition = FormStartPosition.Manual;
			ControlBox = false;
			// TopMost keeps the popup above other windows, and ShowWithoutActivation leaves the
			// focus where it was.
			TopMost = true;
		}
		protected override bool ShowWithoutActivation { get { return true; } }
		bool IBarObject.IsBarObject { get { return true; } }
		BarManager IBarObject.Manager { get { return container.Manager; } }
		bool IBarObject.CloseMenuOnClick(Point p) { return false; }
	}
}
