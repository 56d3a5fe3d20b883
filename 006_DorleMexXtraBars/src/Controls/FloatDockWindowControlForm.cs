/*
 * A floating form for a dock window that adds a tab bar for the window's inner windows. The
 * painter draws the tab bar, and FloatDockWindowControlFormViewInfo places it, and any layout
 * change of the tab bar triggers a relayout. Dragging the form hands over to the dock window's own
 * move. Resizing writes the new size back to the dock window as its float size. The dock window is
 * reached through BarControl cast to FloatDockWindowBarControl, so the form requires that control
 * type.
 */
using DorleMex.Utils.Drawing;
using System;
using DorleMex.XtraBars.Painters;
using System.Windows.Forms;
using System.Drawing;
using DorleMex.XtraBars.Forms;
using DorleMex.XtraBars.Objects;
using System.ComponentModel;
using DorleMex.XtraBars.Docking;
using DorleMex.XtraBars.Styles;
using DorleMex.Utils;
using DorleMex.XtraBars.ViewInfo;

namespace DorleMex.XtraBars.Controls {
	[ToolboxItem(false)]
	class FloatDockWindowControlForm : FloatingBarControlForm, IBarObject {
		TabBarEl tabBar;
		public FloatDockWindowControlForm(CustomBarControl barControl) : base(barControl) {
			this.tabBar = new TabBarEl(DockWindow);
			tabBar.Control = this;
			tabBar.TabBarLayoutChanged += new EventHandler(OnTabBarLayoutChanged);
			painter = new FloatDockWindowControlFormPainter();
			Visible = false;
			barControl.Visible = true;
		}
		void OnTabBarLayoutChanged(object sender, EventArgs e) { LayoutChanged(); }
		public TabBarEl TabBar { get { return tabBar; } }
		internal void SwitchDockWindow(BarDockWindow newDockWindow) {
			TabBar.DockWindow = newDockWindow;
			UpdateTitleBar();
		}
		protected override CustomViewInfo CreateViewInfo() {
			return new FloatDockWindowControlFormViewInfo(BarControl.Manager.DrawParameters, this);
		}
		protected override void OnMouseDown(MouseEventArgs e) {
			// A right click on a tab selects that inner window and consumes the event. Elsewhere,
			// GetHitIndex returns -1 and the base handling runs.
			if(e.Button == MouseButtons.Right) {
				int i = TabBar.GetHitIndex(new Point(e.X, e.Y));
				if(i != -1) {
					DockWindow.SelectedInnerWindowIndex = i;
					return;
				}
			}
			base.OnMouseDown(e);
		}
		protected override void Dispose(bool disposing) {
			if(disposing) {
				// Collects the non-bar children first, since reparenting inside the foreach would
				// change Controls during enumeration. Detaching them keeps the hosted dock window
				// from being disposed with the form.
				System.Collections.ArrayList list = new System.Collections.ArrayList();
				foreach(Control control in Controls) {
					if(!(control is CustomBarControl)) {
						list.Add(control);
					}
				}
				foreach(Control control in list) {
					control.Parent = null;
				}
			}
			base.Dispose(disposing);
		}
		internal override bool HasShadow { get { return false; } }
		/// <summary>
		/// Left empty because the size is driven by SetFormBounds and the dock window's float size.
		/// </summary>
		internal override void UpdateSize() {
		}
		protected override bool CanDragged(MouseEventArgs e) { return true; }
		protected override bool CanSized { get { return true; } }
		protected override void DraggingChanged() {
			if(IsFormDragging && DockWindow != null) {
				// Passes the index of the tab under the cursor, or -1 when the cursor is not on a
				// tab.
				DockWindow.StartMoving(this, TabBar.GetHitIndex(PointToClient(Control.MousePosition)));
			}
			else base.DraggingChanged();
		}
		private BarDockWindow DockWindow { get { return ((FloatDockWindowBarControl)BarControl).dockWindow; } }
		protected override void SetDockObjectFloatLocation(Point p) {
			if(DockWindow != null) DockWindow.floatLocation = p;
		}
		protected override Size CalcSizeByWidth(int width) {
			Size r = new Size(width, DockWindow.FloatSize.Height);
			CalcFormSize(ref r, true);
			return r;
		}
		protected override Size CalcSizeByHeight(int width, int heightDelta) {
			Size r = new Size(width, heightDelta + DockWindow.FloatSize.Height);
			CalcFormSize(ref r, true);
			return r;
		}
		protected override void SetFormBounds(Rectangle newBounds) {
			Size r = newBounds.Size;
			// Converts the proposed bounds with CalcFormSize(false) and clamps each side to at
			// least 40. It stores the result as the float size, then converts back with
			// CalcFormSize(true). For example, a converted width of 30 is stored as 40.
			CalcFormSize(ref r, false);
			if(r.Width < 40) r.Width = 40;
			if(r.Height < 40) r.Height = 40;
			DockWindow.floatSize = r;
			CalcFormSize(ref r, true);
			newBounds.Size = r;
			base.SetFormBounds(newBounds);
		}
		protected override void SwitchDockStyle() { DockWindow.SwitchDockStyle(); }
		protected override void HideDockableObject() { DockWindow.DockWindowVisible = false; }
		protected override void UpdateTitleBar() { DockWindow.UpdateTitleBar(TitleBar); }
		/// <summary>
		/// Any click counts as one that closes open menus.
		/// </summary>
		bool IBarObject.CloseMenuOnClick(Point p) { return true; }
	}
}
