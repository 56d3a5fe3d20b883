using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DorleMex.XtraBars.Forms;
using DorleMex.XtraBars.Painters;
using DorleMex.XtraBars.ViewInfo;

namespace DorleMex.XtraBars.Controls {
	/// <summary>
	/// A bar in a row of its dock control. A toolbar that allows it ends with the quick customization
	/// arrow; a double click on the drag border floats the bar.
	/// </summary>
	[ToolboxItem(false)]
	public class DockedBarControl : CustomBarControl {
		BarItemLinks quickLinks;
		BarQuickCustomizationItemLink quickLink;
		internal DockedBarControl(BarManager manager, Bar bar) : base(manager, bar, bar) { }
		public BarDockControl DockControl { get { return Parent as BarDockControl; } }
		public override bool Vertical { get { return DockControl != null && DockControl.IsVertical; } }
		internal override BarQuickCustomizationItemLink QuickCustomizationLink {
			get {
				bool show = Bar.AllowQuickCustomization && Manager.AllowCustomization && !Bar.IsMainMenu;
				if(!show) {
					if(quickLink != null) { quickLink.Dispose(); quickLink = null; }
					return null;
				}
				if(quickLink == null) {
					if(quickLinks == null) quickLinks = new BarItemLinks(Bar);
					quickLink = (BarQuickCustomizationItemLink)Manager.QuickCustomizationItem.CreateLink(quickLinks, Bar);
					Manager.QuickCustomizationItem.Links.AddLink(quickLink);
				}
				return quickLink;
			}
		}
		/// <summary>
		/// Menus opened from the bar close when its links move, unless the bar is being changed from its
		/// own quick customization menu.
		/// </summary>
		internal override void LayoutChanged() {
			if(Bar.canCloseMenu && HasOpenMenu) CloseMenu();
			base.LayoutChanged();
			if(DockControl != null) DockControl.LayoutChanged();
		}
		protected override void OnDoubleClick(EventArgs e) {
			base.OnDoubleClick(e);
			BarControlViewInfo vi = BarViewInfo as BarControlViewInfo;
			if(vi != null && vi.DragBorderRect.Contains(PointToClient(Control.MousePosition))) Bar.SwitchDockStyle();
		}
		protected override void Dispose(bool disposing) {
			if(disposing && quickLink != null) { quickLink.Dispose(); quickLink = null; }
			base.Dispose(disposing);
		}
	}

	/// <summary>
	/// A bar control that lives in a window of its own, made when Form is first asked for: a floating
	/// bar, a menu, a quick customization list or a floating dock window.
	/// </summary>
	[ToolboxItem(false)]
	public class FloatFormBarControl : CustomBarControl {
		BarControlForm form;
		internal FloatFormBarControl(BarManager manager, Bar bar, object linksSource) : base(manager, bar, linksSource) { }
		public BarControlForm Form {
			get {
				if(form == null || form.IsDisposed) {
					form = CreateBarControlForm();
					Form owner = Manager.Form;
					if(owner != null && owner.MdiParent != null) owner = owner.MdiParent;
					if(owner != null && owner != form) form.Owner = owner;
				}
				return form;
			}
		}
		internal bool HasForm { get { return form != null && !form.IsDisposed; } }
		protected virtual BarControlForm CreateBarControlForm() { return new FloatingBarControlForm(this); }
		public override string BarName { get { return base.BarName; } }
		public override bool MultiLine { get { return true; } }
		internal virtual Point FloatLocation { get { return Bar != null ? Bar.FloatLocation : Point.Empty; } }
		internal virtual void DoSetVisible(bool newVisible) {
			if(newVisible) {
				Visible = true;
				if(!Form.Visible) Form.Show();
			}
			else if(HasForm) Form.Hide();
		}
		/// <summary>
		/// Size for the width when the user drags the bottom edge; a taller window narrows the bar until
		/// its lines fill the new height.
		/// </summary>
		internal virtual Size CalcSizeByHeight(int width, int heightDelta) {
			Size size = CalcSize(width);
			if(heightDelta <= 0) return size;
			int target = size.Height + heightDelta;
			for(int w = width - 8; w > 8; w -= 8) {
				Size s = CalcSize(w);
				if(s.Height >= target) return s;
				size = s;
			}
			return size;
		}
		internal override void LayoutChanged() {
			base.LayoutChanged();
			if(HasForm) form.LayoutChanged();
		}
		internal override void CloseMenu(bool setHotTrack) { base.CloseMenu(setHotTrack); }
		protected override void Dispose(bool disposing) {
			base.Dispose(disposing);
		}
	}

	/// <summary>
	/// A bar control shown as a popup next to an owner rectangle on the screen.
	/// </summary>
	[ToolboxItem(false)]
	public class FormBarControl : FloatFormBarControl {
		Rectangle ownerRectangle = Rectangle.Empty;
		Point placeBottom = BarManager.zeroPoint;
		internal FormBarControl(BarManager manager, Bar bar, object linksSource) : base(manager, bar, linksSource) { }
		/// <summary>
		/// The screen rectangle of the link the popup belongs to; empty for a popup at a point.
		/// </summary>
		public Rectangle OwnerRectangle { get { return ownerRectangle; } }
		/// <summary>
		/// A popup window made after SetOwnerPlace starts below its owner.
		/// </summary>
		internal override Point FloatLocation { get { return placeBottom; } }
		internal void SetOwnerPlace(Rectangle owner, Point bottom, Point top) {
			this.ownerRectangle = owner;
			this.placeBottom = bottom;
			BarControlForm f = Form;
			f.bottomLocation = bottom;
			f.topLocation = top;
			f.Location = BarManager.CalcLocation(bottom, top, f.Size, Manager.DrawParameters.FloatingShadowSize);
		}
	}

	/// <summary>
	/// The menu of a sub-menu link or of a popup menu.
	/// </summary>
	[ToolboxItem(false)]
	public class SubMenuFormBarControl : FormBarControl {
		internal SubMenuFormBarControl(BarManager manager, BarCustomContainerItemLink containerLink) : base(manager, null, containerLink) { }
		internal SubMenuFormBarControl(BarManager manager, PopupMenu menu) : base(manager, null, menu) { }
		public BarCustomContainerItemLink ContainerLink { get { return linksSource as BarCustomContainerItemLink; } }
		protected override CustomBarControlViewInfo CreateViewInfo() { return new SubMenuControlViewInfo(Manager.DrawParameters, this); }
		protected override CustomPainter CreatePainter() { return new SubMenuControlPainter(); }
		protected override BarControlForm CreateBarControlForm() { return new SubMenuBarControlForm(this); }
		protected override bool IsMenu { get { return true; } }
		public override bool MultiLine { get { return false; } }
		public override string BarName { get { return ContainerLink != null ? ContainerLink.Caption : ""; } }
		internal override Brush BarBackBrushCore { get { return Manager.DrawParameters.SubMenuBackGroundBrush; } }
		internal void ShowMenu() {
			Form.LayoutChanged();
			Form.Location = BarManager.CalcLocation(Form.bottomLocation, Form.topLocation, Form.Size, Manager.DrawParameters.FloatingShadowSize);
			if(!Form.Visible) Form.Show();
		}
		/// <summary>
		/// Closes this menu, through its link when it has one.
		/// </summary>
		internal void CloseSelf() {
			BarCustomContainerItemLink link = ContainerLink;
			if(link != null && link.SubMenuBarControl == this) link.CloseMenu();
			else DestroyMenu();
		}
		/// <summary>
		/// Closes the menus opened from this one, then hides and frees the window.
		/// </summary>
		internal void DestroyMenu() {
			if(IsDisposed) return;
			CloseMenu();
			Manager.RemoveOpenedMenu(this);
			if(HasForm) {
				Form.Hide();
				Form.Dispose();
			}
			Dispose();
		}
	}

	/// <summary>
	/// The menu of the quick customization arrow: one row for each link of the bar, checked while the
	/// link is shown.
	/// </summary>
	[ToolboxItem(false)]
	public class QuickCustomizationBarControl : SubMenuFormBarControl, IBarLinksOwner {
		CustomBarControl customizingBarControl;
		BarItemLinks quickLinks;
		internal QuickCustomizationBarControl(BarManager manager, CustomBarControl customizingBarControl, BarQuickCustomizationItemLink link) : base(manager, link) {
			this.customizingBarControl = customizingBarControl;
			this.quickLinks = new BarItemLinks(this);
			foreach(BarItemLink barLink in customizingBarControl.Bar.ItemLinks) {
				if(barLink.Item.Visibility == BarItemVisibility.Never) continue;
				BarQuickCustListItem item = new BarQuickCustListItem(this, barLink);
				BarQuickCustListItemLink listLink = (BarQuickCustListItemLink)quickLinks.Add(item);
				listLink.CustomizingLink = barLink;
			}
			this.linksSource = quickLinks;
		}
		public CustomBarControl CustomizingBarControl { get { return customizingBarControl; } }
		protected override BarControlForm CreateBarControlForm() { return new QuickCustomizationForm(this); }
		public override string BarName { get { return customizingBarControl.BarName; } }
		BarManager IBarLinksOwner.Manager { get { return Manager; } }
		bool IBarLinksOwner.IsLinksInMenu { get { return true; } }
		void IBarLinksOwner.OnLinksChanged() { if(quickLinks != null) LayoutChanged(); }
		protected override void Dispose(bool disposing) {
			if(disposing && quickLinks != null) {
				foreach(BarItemLink link in new ArrayList(quickLinks)) link.Item.Dispose();
				quickLinks = null;
			}
			base.Dispose(disposing);
		}
	}
}
