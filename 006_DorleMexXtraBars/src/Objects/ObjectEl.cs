/*
 * Elements paint inside a rectangle of a host control and, when their state changes, invalidate
 * only that rectangle, unless a BeginUpdate/EndUpdate count holds the repaint back. Setting
 * Control moves the element's mouse handlers from the old host to the new one, and Dispose clears
 * it, which unhooks them. TitleBarEl uses press and release on the host to report a click on its
 * close button. TabBarEl copies the pages of a dock window and, before each draw or hit test, lays
 * out tab rectangles by measuring the captions. A press on a tab changes the window's selected
 * page. TabBarElViewInfo measures the strip with the same rule.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using DorleMex.XtraBars.Forms;
using DorleMex.XtraBars.Painters;
using DorleMex.XtraBars.ViewInfo;

namespace DorleMex.XtraBars.Objects {
	public class ObjectElCalcSizeArgs {
		Graphics graphics;
		public ObjectElCalcSizeArgs(Graphics graphics) { this.graphics = graphics; }
		/// <summary>
		/// May be null; the element then measures with a screen Graphics.
		/// </summary>
		public Graphics Graphics { get { return graphics; } }
	}

	/// <summary>
	/// A painted part of a window (title bar, tab strip): it lives in ElementRectangle of Control and
	/// repaints there when it changes, except between BeginUpdate and EndUpdate.
	/// </summary>
	public abstract class ObjectEl : IDisposable {
		Control control;
		Rectangle elementRectangle;
		/// <summary>
		/// Depth of nested BeginUpdate calls; Invalidate does nothing while it is above zero.
		/// </summary>
		int lockUpdate;
		/// <summary>
		/// Assigning the control that is already set returns at once, so the handlers are never
		/// hooked twice on the same control.
		/// </summary>
		public Control Control {
			get { return control; }
			set {
				if(control == value) return;
				if(control != null) UnhookControl(control);
				control = value;
				if(control != null) HookControl(control);
				Invalidate();
			}
		}
		public Rectangle ElementRectangle {
			get { return elementRectangle; }
			// An equal rectangle is ignored, so reassigning the same bounds causes no repaint.
			set { if(elementRectangle == value) return; elementRectangle = value; Invalidate(); }
		}
		public void BeginUpdate() { lockUpdate++; }
		/// <summary>
		/// Example: Begin, Begin, End leaves 1 and no repaint; the next End reaches 0 and repaints
		/// once. An extra End is clamped back to 0, so a later BeginUpdate still locks.
		/// </summary>
		public void EndUpdate() { if(--lockUpdate <= 0) { lockUpdate = 0; Invalidate(); } }
		protected bool IsLocked { get { return lockUpdate > 0; } }
		protected void Invalidate() {
			// No repaint while locked, with no host, or once the host is disposed.
			if(IsLocked || control == null || control.IsDisposed) return;
			control.Invalidate(elementRectangle);
		}
		protected virtual void HookControl(Control c) { }
		protected virtual void UnhookControl(Control c) { }
		/// <summary>
		/// With a null g, returns a Graphics for the screen (handle zero) and sets created, so the
		/// caller must dispose it; a given Graphics comes back unchanged and stays the caller's.
		/// </summary>
		protected Graphics GetGraphics(Graphics g, out bool created) {
			created = g == null;
			return g != null ? g : Graphics.FromHwnd(IntPtr.Zero);
		}
		/// <summary>
		/// Setting Control to null runs UnhookControl on the current host.
		/// </summary>
		public virtual void Dispose() { Control = null; }
	}

	/// <summary>
	/// Caption of a floating window with a close button when the window may be closed.
	/// </summary>
	public class TitleBarEl : ObjectEl {
		BarManager manager;
		string caption = "";
		/// <summary>
		/// closePressed is set only by a left press inside the close button and is cleared on every
		/// release.
		/// </summary>
		bool selected, closePressed;
		public event EventHandler CloseItemClick;
		public TitleBarEl(BarManager manager) { this.manager = manager; }
		public string Caption { get { return caption; } set { caption = value == null ? "" : value; Invalidate(); } }
		public bool Selected { get { return selected; } set { selected = value; Invalidate(); } }
		Font Font { get { return manager.ItemsFontCore; } }
		/// <summary>
		/// Never below 16 pixels; a font 13 pixels high gives 17.
		/// </summary>
		public int CalcHeight(Graphics g, int width) { return Math.Max(16, Font.Height + 4); }
		/// <summary>
		/// The close button shows unless the window's bar disables closing.
		/// </summary>
		public bool ShowCloseButton {
			get {
				BarControlForm form = Control as BarControlForm;
				// Only a BarControlForm whose bar can be reached can hide the button; any other
				// host shows it.
				if(form != null && form.BarControl != null && form.BarControl.Bar != null) return !form.BarControl.Bar.DisableClose;
				return true;
			}
		}
		public Rectangle CloseButtonRect {
			get {
				if(!ShowCloseButton || ElementRectangle.IsEmpty) return Rectangle.Empty;
				// A square two pixels in from the right and top edges: a 100x20 element at (0,0)
				// gives a 16x16 button at (82,2).
				int size = ElementRectangle.Height - 4;
				return new Rectangle(ElementRectangle.Right - size - 2, ElementRectangle.Y + 2, size, size);
			}
		}
		public void Draw(Graphics g) {
			Rectangle r = ElementRectangle;
			if(r.IsEmpty) return;
			BarDrawParameters dp = manager.DrawParameters;
			BarUtils.FillRectangle(g, selected ? dp.FloatingCaptionBrush : dp.BarBackBrush, r);
			Rectangle text = r;
			text.X += 3;
			// The text starts 3 pixels in and gives up the button width plus 4: with width 100 and
			// a 16-pixel button it keeps 100 - 3 - 20 = 77.
			text.Width -= 3 + (CloseButtonRect.IsEmpty ? 0 : CloseButtonRect.Width + 4);
			Brush fore = selected ? dp.FloatingCaptionForeBrush : dp.BarItemForeBrush;
			if(text.Width > 0) g.DrawString(caption, Font, fore, text, dp.SingleLineStringFormat);
			Rectangle cr = CloseButtonRect;
			if(cr.IsEmpty) return;
			using(Pen pen = new Pen(fore, 2)) {
				// The cross is drawn 3 pixels inside the button on each side.
				cr.Inflate(-3, -3);
				g.DrawLine(pen, cr.Left, cr.Top, cr.Right, cr.Bottom);
				g.DrawLine(pen, cr.Right, cr.Top, cr.Left, cr.Bottom);
			}
		}
		protected override void HookControl(Control c) {
			c.MouseDown += new MouseEventHandler(OnControlMouseDown);
			c.MouseUp += new MouseEventHandler(OnControlMouseUp);
		}
		protected override void UnhookControl(Control c) {
			c.MouseDown -= new MouseEventHandler(OnControlMouseDown);
			c.MouseUp -= new MouseEventHandler(OnControlMouseUp);
		}
		void OnControlMouseDown(object sender, MouseEventArgs e) {
			closePressed = e.Button == MouseButtons.Left && CloseButtonRect.Contains(e.X, e.Y);
		}
		/// <summary>
		/// A release on the close button that was pressed raises CloseItemClick.
		/// </summary>
		void OnControlMouseUp(object sender, MouseEventArgs e) {
			// The release must also fall inside the button, so pressing it and releasing elsewhere
			// cancels the click.
			bool click = closePressed && CloseButtonRect.Contains(e.X, e.Y);
			closePressed = false;
			if(click && CloseItemClick != null) CloseItemClick(this, EventArgs.Empty);
		}
	}

	/// <summary>
	/// Size of a tab strip.
	/// </summary>
	public class TabBarElViewInfo {
		TabBarEl owner;
		internal TabBarElViewInfo(TabBarEl owner) { this.owner = owner; }
		/// <summary>
		/// A strip shows only for two pages or more; its height is one line of text.
		/// </summary>
		public Size CalcSize(ObjectElCalcSizeArgs e) {
			// A single page or none gives Size.Empty, matching DoDraw and GetHitIndex, which also
			// ignore one page.
			if(owner.Pages.Count < 2) return Size.Empty;
			bool created;
			Graphics g = owner.GetGraphicsFor(e.Graphics, out created);
			try {
				int width = 0;
				// Same rule as CalcTabs, caption width plus 12 per tab: captions measuring 40 and
				// 55 give 52 + 67 = 119.
				foreach(BarDockWindow page in owner.Pages) width += (int)g.MeasureString(page.DockCaption, owner.Font).Width + 12;
				return new Size(width, owner.Font.Height + 8);
			}
			finally { if(created) g.Dispose(); }
		}
	}

	/// <summary>
	/// The page tabs of a floating dock window that holds several windows; a press on a tab selects it.
	/// </summary>
	public class TabBarEl : ObjectEl {
		BarDockWindow dockWindow;
		/// <summary>
		/// Copy of the dock window's inner windows; it changes only when InitTabPages runs again.
		/// </summary>
		ArrayList pages = new ArrayList();
		/// <summary>
		/// Rebuilt by CalcTabs before every draw and hit test; index i belongs to pages[i].
		/// </summary>
		ArrayList tabRects = new ArrayList();
		TabBarElViewInfo viewInfo;
		public event EventHandler TabBarLayoutChanged;
		public TabBarEl(BarDockWindow dockWindow) {
			this.dockWindow = dockWindow;
			this.viewInfo = new TabBarElViewInfo(this);
			InitTabPages();
		}
		public BarDockWindow DockWindow {
			get { return dockWindow; }
			set { if(dockWindow == value) return; dockWindow = value; InitTabPages(); }
		}
		public TabBarElViewInfo ViewInfo { get { return viewInfo; } }
		internal ArrayList Pages { get { return pages; } }
		internal Font Font { get { return dockWindow != null && dockWindow.Manager != null ? dockWindow.Manager.ItemsFontCore : System.Windows.Forms.Control.DefaultFont; } }
		internal Graphics GetGraphicsFor(Graphics g, out bool created) { return GetGraphics(g, out created); }
		/// <summary>
		/// Takes the pages from the dock window again and reports when their number changed.
		/// </summary>
		public void InitTabPages() {
			int old = pages.Count;
			pages.Clear();
			if(dockWindow != null) pages.AddRange(dockWindow.InnerWindows);
			// The event fires only when the count changes, so swapping one page for another raises
			// nothing.
			if(old != pages.Count && TabBarLayoutChanged != null) TabBarLayoutChanged(this, EventArgs.Empty);
			Invalidate();
		}
		void CalcTabs(Graphics g) {
			tabRects.Clear();
			// Tabs run left to right from the element's left edge, each as tall as the element.
			int x = ElementRectangle.X;
			foreach(BarDockWindow page in pages) {
				int w = (int)g.MeasureString(page.DockCaption, Font).Width + 12;
				tabRects.Add(new Rectangle(x, ElementRectangle.Y, w, ElementRectangle.Height));
				x += w;
			}
		}
		public int GetHitIndex(Point p) {
			if(pages.Count < 2) return -1;
			// Tab rectangles are recomputed with a screen Graphics, since no paint Graphics is at
			// hand.
			using(Graphics g = Graphics.FromHwnd(IntPtr.Zero)) CalcTabs(g);
			for(int i = 0; i < tabRects.Count; i++) if(((Rectangle)tabRects[i]).Contains(p)) return i;
			return -1;
		}
		public void DoDraw(PaintEventArgs e) {
			if(pages.Count < 2 || ElementRectangle.IsEmpty) return;
			Graphics g = e.Graphics;
			CalcTabs(g);
			BarDrawParameters dp = dockWindow.Manager.DrawParameters;
			g.FillRectangle(dp.BarBackBrush, ElementRectangle);
			for(int i = 0; i < pages.Count; i++) {
				Rectangle r = (Rectangle)tabRects[i];
				// The selected page's tab gets the menu background; the others keep the strip
				// background.
				bool selected = i == dockWindow.SelectedInnerWindowIndex;
				if(selected) g.FillRectangle(dp.SubMenuBackGroundBrush, r);
				g.DrawRectangle(dp.SeparatorPen, r.X, r.Y, r.Width - 1, r.Height - 1);
				g.DrawString(((BarDockWindow)pages[i]).DockCaption, Font, dp.BarItemForeBrush, r, dp.SingleLineStringFormat);
			}
		}
		protected override void HookControl(Control c) { c.MouseDown += new MouseEventHandler(OnControlMouseDown); }
		protected override void UnhookControl(Control c) { c.MouseDown -= new MouseEventHandler(OnControlMouseDown); }
		void OnControlMouseDown(object sender, MouseEventArgs e) {
			if(e.Button != MouseButtons.Left) return;
			int i = GetHitIndex(new Point(e.X, e.Y));
			// A press outside every tab, or with fewer than two pages, gives -1 and leaves the
			// selection as it is.
			if(i >= 0 && dockWindow != null) dockWindow.SelectedInnerWindowIndex = i;
		}
	}
}
