using System;
using System.Drawing;
using System.Windows.Forms;

namespace DorleMex.XtraEditors.Controls {
	public partial class ColorPopup {
		/// <summary>
		/// Builds the three pages (the grid of custom colours, the web colours and the system
		/// colours), the list and its scroll bar; the custom page is shown first.
		/// </summary>
		protected override void InitializeComponent() {
			if(editor == null) return;
			InitColors();
			tabControl = new TabControl(this);
			tabControl.AddTab(CustomTabName);
			tabControl.AddTab(WebTabName);
			tabControl.AddTab(SystemTabName);
			tabControl.TabChanged += new TabChangedEventHandler(this.OnTabChanged);
			lbColors = new ColorListBox();
			lbColors.Visible = false;
			lbColors.SelectedIndexChanged += new EventHandler(this.OnListBoxSelectedIndexChanged);
			lbColors.CloseUp += new CloseUpEventHandler(this.listBoxCloseUp);
			vScrollBar = new XtraVScrollBar();
			vScrollBar.Visible = false;
			vScrollBar.Scroll += new ScrollEventHandler(this.OnVScroll);
			vScrollBar.QueryXPThemeSupport += new QueryXPThemeSupportEventHandler(this.OnScrollBarQueryXPThemeSupport);
			Controls.Add(vScrollBar);
			Controls.Add(lbColors);
			vScrollBar.BringToFront();
			InitCustomColorsTab();
			base.InitializeComponent();
			SetStyle(ControlStyles.DoubleBuffer | ControlStyles.AllPaintingInWmPaint | ControlStyles.UserPaint, true);
			tabControl.ClientRect = Rectangle.Inflate(ClientRectangle, -BorderWidth, -BorderWidth);
			CellSize = new Size(18, 18);
			Size = new Size(8 * cellSize.Width + 31 + 2 * BorderWidth, tabControl.MinSize.Height + 16 + 8 * cellSize.Height + 10 + 2 * BorderWidth);
		}
		/// <summary>
		/// Places the 64 cells of the custom page in eight rows under the tab headers, centred;
		/// when the page is too small the cells shrink to fit.
		/// </summary>
		protected void RecalcColorCells() {
			if(customColors == null || tabControl == null || cellSize.IsEmpty) return;
			Rectangle client = tabControl.ClientRect;
			int top = client.Top + tabControl.MinSize.Height + 16;
			int stepX = Math.Max(4, Math.Min(cellSize.Width, (client.Width - 16) / 8));
			int stepY = Math.Max(4, Math.Min(cellSize.Height, (client.Bottom - top - 6) / 8));
			int left = client.Left + (client.Width - 8 * stepX) / 2;
			for(int i = 0; i < 8; i++)
				for(int j = 0; j < 8; j++)
					customColors[8 * i + j].Rect = new Rectangle(left + j * stepX + 1, top + i * stepY + 1, stepX - 2, stepY - 2);
			Invalidate();
		}
	}

	internal partial class TabControl {
		/// <summary>
		/// Lays the tab headers side by side at the top of ClientRect; the active one stands two
		/// pixels higher, and its neighbours hide the edge next to it.
		/// </summary>
		void RecalcPageInfo() {
			int x = rect.Left + 2;
			int height = font.Height + 6;
			int index = tabs.IndexOf(activeTab);
			using(Bitmap bmp = new Bitmap(1, 1))
			using(Graphics g = Graphics.FromImage(bmp)) {
				for(int i = 0; i < tabs.Count; i++) {
					TabPageInfo info = (TabPageInfo)tabs[i];
					int width = (int)Math.Ceiling(g.MeasureString(info.tabName, font).Width) + 12;
					bool active = info == activeTab;
					info.active = active;
					info.tabRect = active ? new Rectangle(x - 2, rect.Top, width + 4, height + 2) : new Rectangle(x, rect.Top + 2, width, height);
					info.canDrawLeftEdge = active || i != index + 1;
					info.canDrawRightEdge = active || i != index - 1;
					x += width;
				}
			}
			if(ownerContainer != null) ownerContainer.Invalidate();
		}
	}

	public partial class DatePopup {
		/// <summary>
		/// The part of the popup under pt: the arrows and titles of the header, or a day cell with
		/// its index in the six-week grid.
		/// </summary>
		protected HitTestInfo GetMouseHitTest(Point pt) {
			HitTestInfo res = new HitTestInfo();
			if(dateRects == null) return res;
			Rectangle[] rects = { dateRects.monthRect_left, dateRects.monthRect_right, dateRects.yearRect_left, dateRects.yearRect_right, dateRects.monthRect, dateRects.headerRect };
			DateHitTest[] tests = { DateHitTest.PrevMonth, DateHitTest.NextMonth, DateHitTest.PrevYear, DateHitTest.NextYear, DateHitTest.Month, DateHitTest.Header };
			for(int i = 0; i < rects.Length; i++) {
				if(rects[i].Contains(pt)) {
					res.HitTest = tests[i];
					res.Rect = rects[i];
					return res;
				}
			}
			if(dateRects.daysRect.Contains(pt) && MaxDaySize.Width > 0 && MaxDaySize.Height > 0) {
				int col = (pt.X - dateRects.daysRect.Left) / MaxDaySize.Width;
				int row = (pt.Y - dateRects.daysRect.Top) / MaxDaySize.Height;
				if(col < 7 && row < 6) {
					res.HitTest = DateHitTest.Day;
					res.DayIndex = row * 7 + col;
					res.Rect = GetDayRectByIndex(res.DayIndex);
				}
			}
			return res;
		}
	}
}
