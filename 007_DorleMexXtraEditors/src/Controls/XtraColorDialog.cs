/*
 * These are the tab strip and small item types used by a colour dialog. TabControl keeps
 * TabPageInfo entries in an ArrayList in the order they were added, with one of them active. The
 * setters of ActiveTab, ClientRect and Font call RecalcPageInfo to lay out the tab rectangles, and
 * ActiveTab also raises TabChanged with the old and new tab. Draw paints each tab's edges and
 * centred caption, then the frame of the page joined to the active tab. Next and Prev cycle the
 * active tab, and CalcHitTest maps a point to a tab. ColorListBoxItem pairs a colour with a name,
 * and CustomColorItem holds a colour and its rectangle, starting white.
 */
namespace DorleMex.XtraEditors.Controls {
	using DorleMex.Utils;
	using DorleMex.Utils.Paint;
	using System;
	using System.Collections;
	using System.Drawing;
	using System.Windows.Forms;
	public class TabPageInfo {
		public string tabName;
		public Rectangle tabRect;
		public bool active;
		/// <summary>
		/// When an edge flag is false, that edge is not drawn and hit testing trims 3 pixels off
		/// that side.
		/// </summary>
		public bool canDrawLeftEdge;
		public bool canDrawRightEdge;
		public TabPageInfo() {
			this.tabName = "";
			this.tabRect = Rectangle.Empty;
			this.active = false;
			this.canDrawLeftEdge = true;
			this.canDrawRightEdge = true;
		}
	}
	internal partial class TabControl {
		/// <summary>
		/// Next and Prev cycle through this list in the order the tabs were added.
		/// </summary>
		private ArrayList tabs = new ArrayList();
		private Font font = new Font("Microsoft Sans Serif", 8.0f);
		private Rectangle rect = Rectangle.Empty;
		private TabPageInfo activeTab = null;
		private Control ownerContainer;
		public event TabChangedEventHandler TabChanged;
		internal TabControl(Control container) {
			ownerContainer = container;
		}
		internal void AddTab(string tabName) {
			TabPageInfo info = new TabPageInfo();
			info.tabName = tabName;
			tabs.Add(info);
			// This writes the field, not ActiveTab, so adding tabs raises no TabChanged, leaves
			// the active flag untouched and keeps the first tab active.
			activeTab = (tabs[0] as TabPageInfo);
		}
		internal TabPageInfo this[string tabName] {
			get {
				// The search is linear and matches the name exactly and case-sensitively. The
				// first match wins, and the result is null if none matches.
				foreach(TabPageInfo info in tabs) {
					if (info.tabName == tabName)
						return info;
				}
				return null;
			}
		}
		internal TabPageInfo CalcHitTest(Point pt) {
			foreach(TabPageInfo info in tabs) {
				Rectangle r = info.tabRect;
				// A tab at X=10 with width 50 and neither edge drawn is hit only for x from 13 to
				// 56.
				if(!info.canDrawLeftEdge) { r.X += 3; r.Width -= 3; }
				if(!info.canDrawRightEdge) { r.Width -= 3; }
				if(r.Contains(pt)) return info;
			}
			return null;
		}
		internal void DrawTab(Graphics g, TabPageInfo tp, Pen forePen, Pen backPen) {
			if(tp.canDrawLeftEdge) {
				// The left edge is a vertical line up to 4 pixels below the top, then a quarter
				// arc (180 to 270 degrees) in a 6-pixel square that rounds the top-left corner.
				g.DrawLine(forePen, new Point(tp.tabRect.Left, tp.tabRect.Bottom),
					new Point(tp.tabRect.Left, tp.tabRect.Top + 4));
				g.DrawArc(forePen, tp.tabRect.Left, tp.tabRect.Top, 6, 6, 180, 90);
			}
			if(tp.canDrawRightEdge) {
				// The right edge is two dark vertical lines one pixel apart, plus a one-pixel
				// diagonal at the top, forming a shadowed side.
				g.DrawLine(SystemPens.ControlDark,
					new Point(tp.tabRect.Right - 2, tp.tabRect.Bottom),
					new Point(tp.tabRect.Right - 2, tp.tabRect.Top + 2));
				g.DrawLine(SystemPens.WindowFrame,
					new Point(tp.tabRect.Right - 1, tp.tabRect.Bottom),
					new Point(tp.tabRect.Right - 1, tp.tabRect.Top + 3));
				g.DrawLine(SystemPens.WindowFrame,
					new Point(tp.tabRect.Right - 2, tp.tabRect.Top + 1),
					new Point(tp.tabRect.Right - 1, tp.tabRect.Top + 2));
			}
			// The top line runs between the corner arc and the right shadow.
			g.DrawLine(forePen, new Point(tp.tabRect.Left + 2, tp.tabRect.Top),
				new Point(tp.tabRect.Right - 3, tp.tabRect.Top));
			StringFormat sf = new StringFormat();
			sf.Alignment = StringAlignment.Center;
			sf.LineAlignment = StringAlignment.Center;
			// The caption is centred in the tab rectangle shrunk by 3 pixels on each side.
			XPaint.Graphics.DrawString(g, tp.tabName, this.Font, Brushes.Black,
				Rectangle.Inflate(tp.tabRect, -3, -3), sf);
		}
		internal void DrawTabs(Graphics g) {
			Pen forePen = SystemPens.ControlLightLight;
			Pen backPen = SystemPens.ControlDarkDark;
			foreach(TabPageInfo tp in tabs) DrawTab(g, tp, forePen, backPen);
			{
				// The page frame is drawn one pixel inside rect. Light lines run along the active
				// tab's bottom on both sides of it and down the left side, and dark lines run
				// along the bottom and right side, so the active tab opens into the page.
				Rectangle clientRect = Rectangle.Inflate(rect, -1, -1);
				if(tabs.Count > 0) {
					g.DrawLine(forePen, new Point(clientRect.Left, ActiveTab.tabRect.Bottom),
						new Point(ActiveTab.tabRect.Left, ActiveTab.tabRect.Bottom));
					g.DrawLine(forePen, new Point(ActiveTab.tabRect.Right, ActiveTab.tabRect.Bottom),
						new Point(clientRect.Right - 1, ActiveTab.tabRect.Bottom));
					g.DrawLine(forePen, new Point(clientRect.Left, ActiveTab.tabRect.Bottom),
						new Point(clientRect.Left, clientRect.Bottom - 1));
					g.DrawLine(backPen, new Point(clientRect.Left + 1, clientRect.Bottom - 1),
						new Point(clientRect.Right - 1, clientRect.Bottom - 1));
					g.DrawLine(backPen, new Point(clientRect.Right - 1, ActiveTab.tabRect.Bottom + 1),
						new Point(clientRect.Right - 1, clientRect.Bottom - 1));
				}
			}
		}
		internal void Draw(Graphics g) {
			DrawTabs(g);
		}
		internal void Next() {
			// Nothing happens with fewer than two tabs or no active tab.
			if(tabs.Count < 2 || ActiveTab == null) return;
			int ind = tabs.IndexOf(ActiveTab);
			// This wraps forward; for example, index 2 of 3 tabs goes to 0.
			ind = (ind + 1) % tabs.Count;
			ActiveTab = (tabs[ind] as TabPageInfo);
		}
		internal void Prev() {
			if(tabs.Count < 2 || ActiveTab == null) return;
			int ind = tabs.IndexOf(ActiveTab);
			// Adding Count keeps the value non-negative before the modulo; for example, index 0 of
			// 3 tabs goes to 2.
			ind = (tabs.Count + ind - 1) % tabs.Count;
			ActiveTab = (tabs[ind] as TabPageInfo);
		}
		protected virtual void DoTabChanged(TabPageInfo tpiOld, TabPageInfo tpiNew) {
			if(TabChanged != null)
				TabChanged(tpiOld, tpiNew);
		}
		internal Rectangle ClientRect {
			get { return rect; }
			set {
				// Layout is recomputed only when the value actually changes.
				if(rect != value) {
					rect = value;
					RecalcPageInfo();
				}
			}
		}
		internal Font Font {
			get { return font; }
			set {
				if(font != value) {
					font = value;
					RecalcPageInfo();
				}
			}
		}
		internal TabPageInfo ActiveTab {
			get { return activeTab; }
			set {
				if(activeTab != value) {
					// The active flag moves from the old tab to the new one, then the layout is
					// redone, then TabChanged is raised with the old and new tab. Either tab may
					// be null.
					if(activeTab != null)
						activeTab.active = false;
					TabPageInfo t = activeTab;
					activeTab = value;
					if(activeTab != null)
						activeTab.active = true;
					RecalcPageInfo();
					DoTabChanged(t, activeTab);
				}
			}
		}
		internal Size MinSize {
			get {
				if(tabs.Count == 0) return Size.Empty;
				TabPageInfo first = (TabPageInfo)tabs[0];
				TabPageInfo last = (TabPageInfo)tabs[tabs.Count - 1];
				// The width spans from the first tab's left edge to the last tab's right edge, and
				// the height is the first tab's height.
				return new Size(last.tabRect.Right - first.tabRect.Left, first.tabRect.Height);
			}
		}
	}
	internal class ColorListBoxItem {
		public Color Color;
		public string Name;
		internal ColorListBoxItem(Color color, string colorName) {
			this.Color = color;
			this.Name = colorName;
		}
	}
	internal class CustomColorItem {
		public Color Color;
		public Rectangle Rect;
		internal CustomColorItem() {
			this.Color = Color.White;
			this.Rect = Rectangle.Empty;
		}
	}
}
