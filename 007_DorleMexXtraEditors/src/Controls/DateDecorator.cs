/*
 * Draws and lays out a month calendar for a date popup: a header with month and year between arrow
 * images, a row of week-day initials, a six-week grid of day numbers, and optional Today and Clear
 * buttons. InitializeComponent measures text and builds the buttons and week-day names.
 * InternalLayoutChanged turns those measurements into the rectangles in dateRects and sizes the
 * control. OnPaint draws from those rectangles. firstVisibleDate and currentDay are shared by
 * painting, hit rectangles and cell navigation, and AssignNewCurrentDay scrolls the month when the
 * selection leaves the 42 visible cells.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Globalization;
using System.Resources;
using DorleMex.Utils.Drawing;
using DorleMex.XtraEditors.ViewInfo;
using DorleMex.XtraEditors.Drawing;
using DorleMex.Utils;
using DorleMex.Utils.Paint;
using DorleMex.XtraEditors.Popup;
using DorleMex.XtraEditors.Persistent;

namespace DorleMex.XtraEditors.Controls {
	public class DateDecorator: PopupBaseControl {
		/// <summary>
		/// Gap in pixels kept above and below the day grid; the offscreen day bitmap is this much
		/// plus one pixel taller than the grid, so its separator lines fit.
		/// </summary>
		protected const int daysIndent = 3;

		protected XtraButton clearButton;
		protected XtraButton todayButton;
		/// <summary>
		/// Upper-case initials of the seven week days, starting at firstDay, drawn one per grid
		/// column above the days.
		/// </summary>
		protected string[] weekDays = null;
		protected Size MaxDaySize;
		/// <summary>
		/// Date in the grid's top-left cell; every caller passes the first of a month to
		/// CalcFirstVisibleDate, which steps back 1 to 7 days, so this lies in the month before the
		/// displayed one and AddMonths(1) gives the displayed month.
		/// </summary>
		protected System.DateTime firstVisibleDate;
		protected System.DateTime dateValue;
		protected DateRects dateRects;
		protected Brush grayBrush;
		/// <summary>
		/// Selected cell as an offset in days from firstVisibleDate, 0 to 41 row by row; a negative
		/// value draws no selection.
		/// </summary>
		protected int currentDay;
		protected int monthTitleWidth;
		protected int yearTitleWidth;
		protected Image leftArrow;
		protected Image rightArrow;
		/// <summary>
		/// Column order of the grid, reread from the current culture in InitializeComponent before
		/// the week-day initials are built.
		/// </summary>
		protected DayOfWeek firstDay = CultureInfo.CurrentCulture.DateTimeFormat.FirstDayOfWeek;

		/// <summary>
		/// Layout rectangles in control coordinates, recomputed on each layout; any rectangle that
		/// is not recomputed stays Empty after Clear.
		/// </summary>
		protected class DateRects {
			internal Rectangle todayRect;
			internal Rectangle clearRect;
			internal Rectangle daysRect;
			internal Rectangle headerRect;
			internal Rectangle monthRect;
			internal Rectangle yearRect;
			internal Rectangle monthRect_left;
			internal Rectangle monthRect_right;
			internal Rectangle yearRect_left;
			internal Rectangle yearRect_right;
			internal DateTextSizes textSizes;
			internal DateRects(DateTextSizes textSizes) { 
				this.textSizes = textSizes;
				this.Clear();
			}
			/// <summary>
			/// Resets every rectangle to Empty, so a hidden Today or Clear button keeps empty
			/// bounds and DrawButton skips it.
			/// </summary>
			public void Clear() {
				headerRect = daysRect = clearRect = todayRect = monthRect = yearRect = monthRect_left = monthRect_right = yearRect_left = yearRect_right = Rectangle.Empty;
			}
		}
		protected DateDecorator(PopupBase be) : base(be) { }
		public static string TodayText { get { return "Today";} }
		public static string ClearText { get { return "Clear";} }
		protected virtual void OnClickTodayButton() { }
		protected virtual void OnClickClearButton() { }

		/// <summary>
		/// The setter writes the editor's value and recomputes the cell offset against the current
		/// firstVisibleDate; the dateValue field itself is reread from the editor only through
		/// UpdateDateValue.
		/// </summary>
		public virtual System.DateTime DateValue {
			get { return dateValue;}
			set {
				this.editor.EditValueCore = value;
				this.currentDay = GetDaysInterval(firstVisibleDate, value);
			}
		}
		protected PersistentDateEdit Properties {
			get { return this.editor.Properties as PersistentDateEdit; }
		}

		public virtual bool ShowToday {
			get {return Properties.ShowToday;}
		}
		public virtual bool ShowClear {
			get {return Properties.ShowClear;}
		}
	
		/// <summary>
		/// Removal with a new delegate works because delegates for the same target and method
		/// compare equal.
		/// </summary>
		protected override void Dispose(bool disposing) {
			base.Dispose(disposing);
			if(disposing) {
				todayButton.Click -= new EventHandler(buttonsClick);
				clearButton.Click -= new EventHandler(buttonsClick);
			}
		}
		/// <summary>
		/// Routes both button clicks to virtual hooks that do nothing here.
		/// </summary>
		protected void buttonsClick(object sender, EventArgs e) {
			if(sender == todayButton) {
				OnClickTodayButton();
			}
			if(sender == clearButton) {
				OnClickClearButton();
			}
		}
		
		/// <summary>
		/// Measures every month name of one year with the style font and keeps the widest plus 4
		/// pixels; the year title is as wide as a four-digit number plus 4. The loop leaves the
		/// date at the first of December, then steps forward to firstDay (a Saturday, so with
		/// Monday first it advances two days) and takes the first letter of seven consecutive day
		/// names. Text sizes are measured only while still zero. UpdateDateValue(false) reads the
		/// value without layout, because layout needs the buttons that are added afterwards.
		/// </summary>
		protected override void InitializeComponent() {
			this.todayButton = new XtraButton();
			this.todayButton.Text = TodayText;
			this.todayButton.AutoSize = false;
			this.todayButton.BackColor = Properties.Style.BackColor;
			this.todayButton.Click += new EventHandler(this.buttonsClick);

			this.clearButton = new XtraButton();
			this.clearButton.Text = ClearText;
			this.clearButton.AutoSize = false;
			this.clearButton.BackColor = Properties.Style.BackColor;
			this.clearButton.Click += new EventHandler(this.buttonsClick);

			dateRects = new DateRects(((DateEdit)this.editor).textSizes);
			grayBrush = new SolidBrush(SystemColors.GrayText);
			leftArrow = null; rightArrow = null;
	
			DateTime now = DateTime.Now;
			weekDays = new string[7];
			monthTitleWidth = yearTitleWidth = 0;
			
			int index;			
			Graphics g = CreateGraphics();
			for(index = 1; index <= 12; index++) {
				now = new DateTime(2001, index, 1);
				string str = now.ToString("MMMM", Properties.DefaultFormat);
				SizeF s = Properties.Style.CalcTextSize(g, str, 0);
				int w = Convert.ToInt32(s.Width);
				if(w > monthTitleWidth) monthTitleWidth = w;
			}
			monthTitleWidth += 4; // arrows indent
			SizeF ss = Properties.Style.CalcTextSize(g, "3333", 0);
			this.yearTitleWidth = Convert.ToInt32(ss.Width) + 4;

			if(dateRects.textSizes.textHeight == 0)
				dateRects.textSizes.Recalc(g, Properties.Style);
			g.Dispose();
							
			firstDay = DateTimeFormatInfo.CurrentInfo.FirstDayOfWeek;
			for(; now.DayOfWeek != this.firstDay; now = now.AddDays(1));
			for (index = 0; index < 7; index++) {
				IFormattable fn = now;
				weekDays[index] = fn.ToString(("dddd"), Properties.DefaultFormat).Substring(0, 1).ToUpper();
				now = now.AddDays(1);
			}
			UpdateDateValue(false);
			
			Controls.AddRange(new Control[] {this.clearButton, this.todayButton});
			
			base.InitializeComponent();
		}
		/// <summary>
		/// Left empty so that OnPaint's region fill alone paints the background around the header
		/// and grid.
		/// </summary>
		protected override void OnPaintBackground(PaintEventArgs e) {}

		protected override void OnPaint(PaintEventArgs e) {
			Graphics g = e.Graphics;
			base.OnPaint(e);
			XPaint.Graphics.BeginPaint(g);
			try {
				// The XORs remove the header and the day area, with its indent above and one pixel
				// below, from the border rectangle, so the background fill does not cover areas
				// that are painted separately.
				Region reg = new Region(DrawBorder(g));
				reg.Xor(dateRects.headerRect);
				reg.Xor(new Rectangle(dateRects.daysRect.Left, dateRects.daysRect.Top - daysIndent, dateRects.daysRect.Width, dateRects.daysRect.Height + daysIndent + 1));
				e.Graphics.FillRegion(Properties.Style.BackBrush, reg);
				reg.Dispose();
				
				StringFormat sf = new StringFormat();
				sf.FormatFlags = StringFormatFlags.NoWrap;
				sf.Alignment = StringAlignment.Center;
				sf.LineAlignment = StringAlignment.Center;
				
				DrawHeaderButton(g, sf);
				DrawWeekDays(g, new Point(dateRects.daysRect.Left, dateRects.headerRect.Bottom), sf);
				DrawDaysRect(g, sf);
			} finally {
				XPaint.Graphics.EndPaint(g);
			}
		}

		protected void DrawHeaderButton(Graphics g, StringFormat sf) {
			g.FillRectangle(SystemBrushes.Control, dateRects.headerRect);
			// The source rectangle starts at (1,1) and crops away the one-pixel margin that
			// CreateArrow leaves around each arrow.
			Rectangle rr = new Rectangle(1, 1, dateRects.monthRect_left.Width, dateRects.monthRect_left.Height);
			g.DrawImage(leftArrow, dateRects.monthRect_left, rr, GraphicsUnit.Pixel);
			g.DrawImage(rightArrow, dateRects.monthRect_right, rr, GraphicsUnit.Pixel);
			g.DrawImage(leftArrow, dateRects.yearRect_left, rr, GraphicsUnit.Pixel);
			g.DrawImage(rightArrow, dateRects.yearRect_right, rr, GraphicsUnit.Pixel);
			
			// The header shows the displayed month, which is one month after firstVisibleDate.
			string s = firstVisibleDate.AddMonths(1).ToString("MMMM", Properties.DefaultFormat);
			string y = firstVisibleDate.AddMonths(1).Year.ToString();
			g.DrawString(y, Properties.Style.Font, Properties.Style.ForeBrush, dateRects.yearRect, sf);
			
			// A copy with ellipsis trimming lets a month name that is too long for monthRect end
			// in "..." instead of being clipped.
			StringFormat sstr = new StringFormat(sf);
			sstr.FormatFlags |= StringFormatFlags.NoWrap;
			sstr.Trimming = StringTrimming.EllipsisCharacter;

			g.DrawString(s, Properties.Style.Font, Properties.Style.ForeBrush, dateRects.monthRect, sstr);
			ControlPaint.DrawBorder3D(g, dateRects.headerRect, Border3DStyle.RaisedOuter);
		}

		protected void DrawDaysRect(Graphics gg, StringFormat sf) {	
			bool isCurMonth = true;
			string day = "";
			int i, j, left, top;
			int width = MaxDaySize.Width;
			int height = MaxDaySize.Height;
			int curMonth = firstVisibleDate.AddMonths(1).Month;
			// The bitmap covers the grid plus daysIndent above and one pixel below, and uses its
			// own origin, so every cell and overlay drawn into it is offset from control
			// coordinates.
			Rectangle rr = new Rectangle(0, 0, dateRects.daysRect.Width, dateRects.daysRect.Height + daysIndent + 1);
			Image image = new Bitmap(rr.Width, rr.Height);
			Graphics g = Graphics.FromImage(image);
			g.FillRectangle(Properties.Style.BackBrush, rr);
			i = 0;
			top = daysIndent;
			for (; i < 6; i++) {
				j = 0;
				left = rr.Left;
				for (; j < 7; j++) {
					Rectangle r = new Rectangle(left, top, width, height);
					// Cell (row i, column j) holds firstVisibleDate plus i*7+j days; for example,
					// row 2, column 3 is 17 days on.
					DateTime date = firstVisibleDate.AddDays(i * 7 + j);
					day = date.Day.ToString();
					// Days of the previous or next month are drawn with the gray brush.
					isCurMonth = (date.Month == curMonth);
					g.DrawString(day, Properties.Style.Font, isCurMonth ? Properties.Style.ForeBrush : grayBrush, r, sf);
					left += width;
				}
				top += height;
			}
			
			g.DrawLine(SystemPens.ControlDark, 0, 0, rr.Width, 0);
			g.DrawLine(SystemPens.ControlDark, 0, rr.Bottom - 1, rr.Width, rr.Bottom - 1);
			// The selection and the today frame are drawn after the numbers, so they lie on top of
			// them.
			DrawCurrentSelection(g, sf);
			DrawTodayFrame(g);
			// Maps the bitmap back to control coordinates: daysIndent pixels above the top of the
			// grid.
			rr.Location = new Point(dateRects.daysRect.Left, dateRects.daysRect.Top - daysIndent);
			gg.DrawImageUnscaled(image, rr.Location);
			g.Dispose();
			image.Dispose();
		}
		
		protected void DrawWeekDays(Graphics g, Point fromWhere, StringFormat sf) {
			for(int i = 0; i < 7; i++) {
				Rectangle rTemp = new Rectangle(fromWhere.X + i * MaxDaySize.Width, fromWhere.Y, MaxDaySize.Width, MaxDaySize.Height);
				g.DrawString(weekDays[i], Properties.Style.Font, Properties.Style.ForeBrush, rTemp, sf);
			}
		}

		/// <summary>
		/// An empty rectangle draws nothing; a pressed button is sunken, and its caption moves one
		/// pixel right and down.
		/// </summary>
		protected void DrawButton(Graphics g, Rectangle r, string caption, bool pressed, StringFormat sf) {
			if(r.IsEmpty) return;
			Border3DStyle bs;
			Rectangle textRect = r;
			if(pressed) {
				bs = Border3DStyle.Sunken;
				textRect.Offset(1, 1);
			} else {
				bs = Border3DStyle.Flat;
			}
			g.FillRectangle(SystemBrushes.Control, r);
			ControlPaint.DrawBorder3D(g, r, bs);
			Properties.Style.DrawString(g, caption, textRect, sf);
		}
		
		protected void DrawCurrentSelection(Graphics g, StringFormat sf) {
			if(currentDay < 0) return;
			Rectangle rr = GetDayRectByIndex(currentDay);
			// Converts the cell rectangle from control coordinates to the day bitmap's
			// coordinates, where the grid starts at (0, daysIndent).
			rr.Offset(-dateRects.daysRect.Left, -dateRects.daysRect.Top + daysIndent);
			g.FillRectangle(SystemBrushes.Control, rr);
			g.DrawString(firstVisibleDate.AddDays(currentDay).Day.ToString(), 
				Properties.Style.Font, SystemBrushes.HighlightText, rr, sf);
		}
		protected void DrawTodayFrame(Graphics g) {
			// The frame is drawn only when today falls within the 42 visible days.
			if(firstVisibleDate <= DateTime.Today && firstVisibleDate.AddDays(42) > DateTime.Today) {
				int index = GetDaysInterval(firstVisibleDate, DateTime.Today);
				Rectangle rr = GetDayRectByIndex(index);
				rr.Offset(-dateRects.daysRect.Left, -dateRects.daysRect.Top + daysIndent);
				g.DrawRectangle(Pens.Red, rr);
			}
		}
		
		protected System.DateTime CalcFirstVisibleDate(System.DateTime dt) {
			// Days to step back from dt to the previous firstDay; if dt is itself a firstDay the
			// step is a full week, so the top row always ends in the previous month. For example,
			// with Sunday first and dt a Wednesday: (7+3-0)%7 = 3.
			int indent = (dt.DayOfWeek == firstDay) ? 7 : (7 + (int)dt.DayOfWeek - (int)firstDay) % 7;
			try {
				return dt.AddDays(-indent);
			} catch {
				return FirstVisibleDate;
			}
		}
		/// <summary>
		/// Reads the date the editor offers the popup; recalc also relayouts and repaints.
		/// </summary>
		protected void UpdateDateValue(bool recalc) {
			dateValue = ((DateEdit)this.editor).GetPopupDateValue();
			if(recalc) LayoutChanged();
		}
		/// <summary>
		/// A failure during layout is swallowed, and the control is still invalidated.
		/// </summary>
		protected virtual void LayoutChanged() {
			try {
				InternalLayoutChanged();
			} catch {}
			Invalidate();
		}
		
		/// <summary>
		/// Value the grid was last positioned for; layout moves to that value's month only when it
		/// changes, so a month reached by navigation survives relayouts.
		/// </summary>
		DateTime laidOutValue = DateTime.MinValue;
		/// <summary>
		/// Lays the calendar out from the text sizes: the header with the month and year between
		/// their arrows, the week-day initials, six weeks of days and the Today and Clear buttons;
		/// the popup takes the size this needs. A new value shows its month and selects its day.
		/// </summary>
		protected virtual void InternalLayoutChanged() {
			if(dateRects == null || editor == null) return;
			// Text sizes may not be measured yet if layout runs first, so they are measured here
			// on demand.
			if(dateRects.textSizes.textHeight == 0) {
				Graphics g = CreateGraphics();
				dateRects.textSizes.Recalc(g, Properties.Style);
				g.Dispose();
			}
			int th = Math.Max(dateRects.textSizes.textHeight, Properties.Style.Font.Height);
			// Cells are at least 22 pixels wide and 4 pixels taller than the text; with 13-pixel
			// text, a cell is 22 by 17 and the grid is 154 wide.
			MaxDaySize = new Size(Math.Max(dateRects.textSizes.dayWidth + 8, 22), th + 4);
			int gridWidth = 7 * MaxDaySize.Width;
			int arrowWidth = 12;
			int headerHeight = th + 8;
			int headerWidth = 4 * arrowWidth + monthTitleWidth + yearTitleWidth + 16;
			Size buttonSize = todayButton.GetDefaultSize();
			// The width is the widest of the grid, the header, and two buttons with a 12-pixel
			// gap, plus 8 pixels of padding.
			int width = Math.Max(Math.Max(gridWidth, headerWidth), 2 * buttonSize.Width + 12) + 8;
			// Header, week-day row, indent, six day rows, indent, 8 pixels, and one button row
			// with its gap only when a button is shown.
			int height = headerHeight + MaxDaySize.Height + daysIndent + 6 * MaxDaySize.Height + daysIndent + 8 +
				((ShowToday || ShowClear) ? buttonSize.Height + 8 : 0);
			Size need = new Size(width + 2 * BorderWidth, height + 2 * BorderWidth);
			// ClientSize is assigned only when it differs.
			if(ClientSize != need) ClientSize = need;
			Rectangle client = Rectangle.Inflate(ClientRectangle, -BorderWidth, -BorderWidth);
			dateRects.Clear();
			dateRects.headerRect = new Rectangle(client.Left, client.Top, client.Width, headerHeight);
			// The header row of arrows and titles is centred; 8 pixels separate the month group
			// from the year group.
			int x = client.Left + (client.Width - headerWidth) / 2 + 2;
			int y = dateRects.headerRect.Top + 2, h = headerHeight - 4;
			dateRects.monthRect_left = new Rectangle(x, y, arrowWidth, h); x += arrowWidth;
			dateRects.monthRect = new Rectangle(x, y, monthTitleWidth, h); x += monthTitleWidth;
			dateRects.monthRect_right = new Rectangle(x, y, arrowWidth, h); x += arrowWidth + 8;
			dateRects.yearRect_left = new Rectangle(x, y, arrowWidth, h); x += arrowWidth;
			dateRects.yearRect = new Rectangle(x, y, yearTitleWidth, h); x += yearTitleWidth;
			dateRects.yearRect_right = new Rectangle(x, y, arrowWidth, h);
			dateRects.daysRect = new Rectangle(client.Left + (client.Width - gridWidth) / 2,
				dateRects.headerRect.Bottom + MaxDaySize.Height + daysIndent, gridWidth, 6 * MaxDaySize.Height);
			int buttonsTop = dateRects.daysRect.Bottom + daysIndent + 8;
			int count = (ShowToday ? 1 : 0) + (ShowClear ? 1 : 0);
			// Centres the visible buttons with an 8-pixel gap between them.
			int bx = client.Left + (client.Width - count * buttonSize.Width - (count - 1) * 8) / 2;
			if(ShowToday) {
				dateRects.todayRect = new Rectangle(bx, buttonsTop, buttonSize.Width, buttonSize.Height);
				bx += buttonSize.Width + 8;
			}
			if(ShowClear) dateRects.clearRect = new Rectangle(bx, buttonsTop, buttonSize.Width, buttonSize.Height);
			todayButton.Visible = ShowToday;
			todayButton.Bounds = dateRects.todayRect;
			clearButton.Visible = ShowClear;
			clearButton.Bounds = dateRects.clearRect;
			// Both arrows get the size of the arrow rectangle, which every header arrow shares.
			leftArrow = CreateArrow(dateRects.monthRect_left.Size, true);
			rightArrow = CreateArrow(dateRects.monthRect_left.Size, false);
			// Only a changed value moves the grid to its month and selects its day.
			if(dateValue != laidOutValue) {
				laidOutValue = dateValue;
				firstVisibleDate = CalcFirstVisibleDate(dateValue.AddDays(1 - dateValue.Day));
				currentDay = GetDaysInterval(firstVisibleDate, dateValue);
			}
		}
		/// <summary>
		/// A triangle pointing left or right, drawn one pixel inside a bitmap one pixel larger on
		/// every side than the arrow rectangle.
		/// </summary>
		static Image CreateArrow(Size size, bool left) {
			// One extra pixel on each side; DrawHeaderButton crops it through its (1,1) source
			// offset.
			Bitmap bmp = new Bitmap(Math.Max(1, size.Width + 2), Math.Max(1, size.Height + 2));
			using(Graphics g = Graphics.FromImage(bmp)) {
				g.Clear(SystemColors.Control);
				// The half-height d is a third of the height, clamped to 1..4; for height 17: d=4,
				// cx=7, cy=9.
				int cx = 1 + size.Width / 2, cy = 1 + size.Height / 2, d = Math.Min(4, Math.Max(1, size.Height / 3));
				// Continuing that example, the left arrow's tip is at (4,9) and its base runs from
				// (10,5) to (10,13); the right arrow mirrors it.
				Point[] pts = left ? new Point[] { new Point(cx - d / 2 - 1, cy), new Point(cx + d / 2 + 1, cy - d), new Point(cx + d / 2 + 1, cy + d) } :
					new Point[] { new Point(cx + d / 2 + 1, cy), new Point(cx - d / 2 - 1, cy - d), new Point(cx - d / 2 - 1, cy + d) };
				g.FillPolygon(SystemBrushes.ControlText, pts);
			}
			return bmp;
		}

		/// <summary>
		/// Whole days between the dates, truncated toward zero, and negative when dtEnd is earlier.
		/// </summary>
		protected int GetDaysInterval(DateTime dtBegin, DateTime dtEnd) {
			return (dtEnd - dtBegin).Days; 
		}
		
		/// <summary>
		/// A negative index gives Empty, and so invalidates or draws nothing.
		/// </summary>
		protected Rectangle GetDayRectByIndex(int index) {
			if(index < 0) return Rectangle.Empty;
			// Column is index mod 7 and row is index div 7; index 9 is column 2, row 1.
			int left = dateRects.daysRect.Left + (index - 7 * (index / 7)) * MaxDaySize.Width;
			int top = dateRects.daysRect.Top + (index / 7) * MaxDaySize.Height;
			return new Rectangle(left, top, MaxDaySize.Width, MaxDaySize.Height);
		}


		protected Size DayCellSize { get { return this.MaxDaySize;}}
		/// <summary>
		/// Invalidates the old and new cells and repaints at once; a month change also invalidates
		/// the header and grid through FirstVisibleDate.
		/// </summary>
		protected int CurrentDayCell {
			get {return this.currentDay;}
			set {
				if(this.currentDay != value) {
					Invalidate(GetDayRectByIndex(this.currentDay));
					this.AssignNewCurrentDay(value);
					Invalidate(GetDayRectByIndex(this.currentDay));
					Update();
				}
			}
		}

		protected virtual void AssignNewCurrentDay(int newIndex) {
			// An index inside the 42 visible cells just moves the selection.
			if(newIndex >= 0 && newIndex < 42) {
				this.currentDay = newIndex;
				return;
			}
			// A negative index shows the previous month, which is the one containing the old first
			// visible date, then re-indexes the same target date.
			if(newIndex < 0) {
				DateTime dtOld = FirstVisibleDate;
				FirstVisibleDate = CalcFirstVisibleDate(new DateTime(dtOld.Year, dtOld.Month, 1));
				// Target is dtOld+newIndex, and the new first date is (dtOld+interval)-42, so the
				// new index is 42+newIndex-interval.
				this.currentDay = 42 + newIndex - GetDaysInterval(dtOld, FirstVisibleDate.AddDays(42));
				return;
			}
			// Only indexes of 42 and above reach this branch; it shows the month after the
			// displayed one.
			if(newIndex > 0) {
				DateTime dtNew = FirstVisibleDate.AddMonths(2);
				DateTime dtOldLast = FirstVisibleDate.AddDays(41);
				FirstVisibleDate = CalcFirstVisibleDate(new DateTime(dtNew.Year, dtNew.Month, 1));
				// Re-indexes the target firstVisibleDate+newIndex against the new first date
				// through the old last cell, which is 41 days after the old first.
				this.currentDay = (newIndex - 41) + GetDaysInterval(FirstVisibleDate, dtOldLast);
				return;
			}
		}
		
		/// <summary>
		/// Setting a different date invalidates the header and the grid.
		/// </summary>
		protected System.DateTime FirstVisibleDate {
			get { return this.firstVisibleDate;}
			set {
				if(this.firstVisibleDate != value) {
					this.firstVisibleDate = value;
					Invalidate(dateRects.headerRect);
					Invalidate(dateRects.daysRect);
				}
			}
		}
		
		/// <summary>
		/// First day of the displayed month: one month after firstVisibleDate, then back to day 1.
		/// </summary>
		protected System.DateTime MonthBeginning {
			get{
				DateTime end, beginning;
				end = firstVisibleDate.AddMonths(1);
				beginning = end.AddDays(1 - end.Day);
				return beginning;
			}
		}
	}
}
