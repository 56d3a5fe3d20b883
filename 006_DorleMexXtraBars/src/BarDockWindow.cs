/*
 * Keeps a panel either docked to one side of the manager's form or inside its own floating window,
 * depending on DockStyle and DockWindowVisible. Changes to either setting go through
 * UpdateDocking. Other panels can be joined as pages. They live in InnerWindows after this panel,
 * are parented inside it, and only the selected page is shown while floating. Dragging a page's
 * tab detaches it into its own floating window.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DorleMex.XtraBars.Controls;
using DorleMex.XtraBars.Objects;

namespace DorleMex.XtraBars {
	/// <summary>
	/// A panel of controls that docks along a side of the manager's form or floats in a window with a
	/// title bar; windows joined to it show as pages with tabs.
	/// </summary>
	[ToolboxItem(true)]
	public class BarDockWindow : Panel {
		BarManager manager;
		string dockCaption = "";
		internal Point floatLocation;
		internal Size floatSize = new Size(200, 150);
		internal FloatDockWindowBarControl barControl;
		ArrayList innerWindows = new ArrayList();
		int selectedInnerWindowIndex;
		BarDockStyle dockStyle = BarDockStyle.None, lastDockStyle = BarDockStyle.Left;
		bool dockWindowVisible;
		/// <summary>
		/// Index 0 of InnerWindows is always this panel, so the indexes of joined pages start at 1.
		/// </summary>
		public BarDockWindow() { innerWindows.Add(this); }
		public BarManager Manager { get { return manager; } set { manager = value; } }
		public string DockCaption { get { return dockCaption; } set { dockCaption = value == null ? "" : value; UpdateFormTitle(); } }
		public Point FloatLocation { get { return floatLocation; } set { floatLocation = value; } }
		public Size FloatSize { get { return floatSize; } set { floatSize = value; } }
		/// <summary>
		/// The windows shown as pages, this one first.
		/// </summary>
		public ArrayList InnerWindows { get { return innerWindows; } }
		public void AddInnerWindow(BarDockWindow window) {
			if(innerWindows.Contains(window)) return;
			// The joined window is hidden first so it does not also show docked or floating by
			// itself.
			window.DockWindowVisible = false;
			innerWindows.Add(window);
			UpdatePages();
		}
		public int SelectedInnerWindowIndex {
			get { return selectedInnerWindowIndex; }
			set {
				// Out-of-range or unchanged indexes are ignored, so SelectedWindow can always
				// index the list.
				if(value < 0 || value >= innerWindows.Count || value == selectedInnerWindowIndex) return;
				selectedInnerWindowIndex = value;
				UpdatePages();
			}
		}
		BarDockWindow SelectedWindow { get { return (BarDockWindow)innerWindows[selectedInnerWindowIndex]; } }
		public BarDockStyle DockStyle {
			get { return dockStyle; }
			set {
				if(dockStyle == value) return;
				if(value != BarDockStyle.None) lastDockStyle = value;
				dockStyle = value;
				UpdateDocking();
			}
		}
		public bool DockWindowVisible {
			get { return dockWindowVisible; }
			set { if(dockWindowVisible == value) return; dockWindowVisible = value; UpdateDocking(); }
		}
		internal void ClearParent() { Parent = null; }
		/// <summary>
		/// lastDockStyle starts as Left and is only updated to non-None styles, so docking back
		/// returns to the last side used.
		/// </summary>
		public void SwitchDockStyle() { DockStyle = DockStyle == BarDockStyle.None ? lastDockStyle : BarDockStyle.None; }
		/// <summary>
		/// Dragging a page's tab takes that page out into a window of its own.
		/// </summary>
		public void StartMoving(Form form, int tabIndex) {
			// Tab 0 is this panel itself and cannot be taken out.
			if(tabIndex <= 0 || tabIndex >= innerWindows.Count) return;
			BarDockWindow page = (BarDockWindow)innerWindows[tabIndex];
			innerWindows.RemoveAt(tabIndex);
			// Keeps the selection in range. For example, with three windows and tab 2 selected,
			// removing tab 2 leaves two windows and selects index 1.
			if(selectedInnerWindowIndex >= innerWindows.Count) selectedInnerWindowIndex = innerWindows.Count - 1;
			UpdatePages();
			page.ClearParent();
			page.floatLocation = Control.MousePosition;
			// The field is set rather than the property, so lastDockStyle is kept. The visibility
			// change below then runs UpdateDocking, which floats the page.
			page.dockStyle = BarDockStyle.None;
			page.DockWindowVisible = true;
		}
		public void UpdateTitleBar(TitleBarEl titleBar) {
			if(titleBar == null) return;
			titleBar.BeginUpdate();
			titleBar.Caption = SelectedWindow.DockCaption;
			titleBar.EndUpdate();
		}
		void UpdateFormTitle() {
			if(barControl != null && barControl.HasForm) barControl.Form.Invalidate();
		}
		/// <summary>
		/// Shows the selected page in the floating window.
		/// </summary>
		void UpdatePages() {
			if(barControl == null || !barControl.HasForm) return;
			// Starts at 1 to skip this panel. Each joined page fills the panel, and only the
			// selected one is visible.
			for(int i = 1; i < innerWindows.Count; i++) {
				BarDockWindow page = (BarDockWindow)innerWindows[i];
				page.Parent = this;
				page.Dock = System.Windows.Forms.DockStyle.Fill;
				page.Visible = i == selectedInnerWindowIndex;
			}
			FloatDockWindowControlForm form = barControl.Form as FloatDockWindowControlForm;
			if(form != null) {
				form.TabBar.InitTabPages();
				UpdateTitleBar(form.TitleBar);
				form.Invalidate();
			}
		}
		void UpdateDocking() {
			if(Manager == null) return;
			if(!dockWindowVisible) {
				if(barControl != null) barControl.DoSetVisible(false);
				else Visible = false;
				return;
			}
			if(dockStyle == BarDockStyle.None) {
				if(barControl == null) barControl = new FloatDockWindowBarControl(this, Manager, null, this);
				barControl.DoSetVisible(true);
				UpdatePages();
				return;
			}
			// barControl is cleared and the panel detached from its parent before the floating
			// form and control are disposed.
			if(barControl != null) {
				FloatDockWindowBarControl control = barControl;
				barControl = null;
				ClearParent();
				if(control.HasForm) control.Form.Dispose();
				control.Dispose();
			}
			Parent = Manager.Form;
			switch(dockStyle) {
				case BarDockStyle.Left: Dock = System.Windows.Forms.DockStyle.Left; break;
				case BarDockStyle.Right: Dock = System.Windows.Forms.DockStyle.Right; break;
				case BarDockStyle.Top: Dock = System.Windows.Forms.DockStyle.Top; break;
				// Only Bottom reaches this default, because a DockStyle of None has already
				// returned above.
				default: Dock = System.Windows.Forms.DockStyle.Bottom; break;
			}
			// FloatSize sets the docked thickness: its width on the left or right side, its height
			// on the top or bottom.
			if(dockStyle == BarDockStyle.Left || dockStyle == BarDockStyle.Right) Width = floatSize.Width;
			else Height = floatSize.Height;
			Visible = true;
		}
	}
}
