/*
 * Handles mouse, wheel and keyboard input for a drop-down month calendar built on DateDecorator.
 * FirstVisibleDate marks the grid's first cell, and CurrentDayCell is the selected cell's offset
 * from it. Held month or year arrows repeat through a 200 ms timer, a drag moves across day cells
 * and the release commits the day, and the month caption opens a menu of month names. Month, year
 * and menu moves all go through SetDate; picking a day, Today or Clear writes the value and closes
 * the popup.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.Windows.Forms;

using DorleMex.Utils;
using DorleMex.Utils.Drawing;
using DorleMex.Utils.Text;
using DorleMex.XtraEditors;

namespace DorleMex.XtraEditors.Controls {
	public partial class DatePopup : DateDecorator {
		protected enum DateHitTest {
			None = -1,
			Today = 0,
			Clear = 1,
			Header = 2,
			PrevMonth = 3,
			NextMonth = 4,
			PrevYear = 5,
			NextYear = 6,
			Month = 7,
			Day = 8
		};
		/// <summary>
		/// Result of hit-testing a point; Clear resets it to no hit, an empty rectangle and day
		/// index -1.
		/// </summary>
		protected class HitTestInfo {
			public DateHitTest HitTest;
			public Rectangle Rect;
			public int DayIndex;
			public HitTestInfo() {
				Clear();
			}
			public void Clear() {
				HitTest = DateHitTest.None;
				Rect = Rectangle.Empty;
				DayIndex = -1;
			}
		}
		protected Timer mouseTimer;
		protected HitTestInfo mouseDownHitTest, mouseHitTest;
		protected ContextMenu monthMenu;
		public DatePopup(PopupBase be) : base(be) { }
		protected override void Dispose(bool disposing) {
			base.Dispose (disposing);
			if(disposing) {
				mouseTimer.Enabled = false;
			}
		}
		/// <summary>
		/// Both hit-test fields start as one shared object until the first mouse down replaces the
		/// down one.
		/// </summary>
		protected override void InitializeComponent() {
			base.InitializeComponent ();
			mouseDownHitTest = mouseHitTest = new HitTestInfo();
			mouseTimer = new Timer();
			mouseTimer.Interval = 200;
			mouseTimer.Tick += new EventHandler(OnTickTimer);
			mouseTimer.Enabled = false;
			CreateMonthMenu();
		}
		/// <summary>
		/// One item per month, named in the current culture, so an item's index plus one is its
		/// month number.
		/// </summary>
		protected virtual void CreateMonthMenu() {
			monthMenu = new ContextMenu();
			for(int i = 1; i < 13; i++) {
				monthMenu.MenuItems.Add(new DateTime(1, i, 1).ToString("MMMM"), new EventHandler(MonthMenuItemClick));
			}
		}
		protected override void OnResize(EventArgs e) {
			base.OnResize (e);
			if(editor != null) LayoutChanged();
		}
		protected override void OnMouseDown(MouseEventArgs e) {
			base.OnMouseDown (e);
			mouseDownHitTest = GetMouseHitTest(new Point(e.X, e.Y));
			// The month caption opens the menu for any mouse button, since this runs before the
			// left-button check.
			if(mouseDownHitTest.HitTest == DateHitTest.Month) {
				monthMenu.Show(this, new Point(mouseDownHitTest.Rect.Left, mouseDownHitTest.Rect.Bottom));
				return;
			}
			if((e.Button & MouseButtons.Left) == 0) return;
			mouseHitTest = mouseDownHitTest;
			if(mouseHitTest.HitTest == DateHitTest.Day) {
				CurrentDayCell = mouseHitTest.DayIndex;
				return;
			}
			// An arrow moves once at once and starts the timer, which repeats the move until mouse
			// up.
			if(mouseDownHitTest.HitTest == DateHitTest.PrevMonth) {
				MoveMonth(false);
				mouseTimer.Enabled = true;
				return;
			}
			if(mouseDownHitTest.HitTest == DateHitTest.NextMonth) {
				MoveMonth(true);
				mouseTimer.Enabled = true;
				return;
			}
			if(mouseDownHitTest.HitTest == DateHitTest.PrevYear) {
				MoveYear(false);
				mouseTimer.Enabled = true;
				return;
			}
			if(mouseDownHitTest.HitTest == DateHitTest.NextYear) {
				MoveYear(true);
				mouseTimer.Enabled = true;
				return;
			}
		}
		protected override void OnMouseMove(MouseEventArgs e) {
			base.OnMouseMove (e);
			if((e.Button & MouseButtons.Left) == 0) return;
			mouseHitTest = GetMouseHitTest(new Point(e.X, e.Y));
			if(mouseDownHitTest.HitTest == DateHitTest.Day) {
				// Dragging off the day cells keeps the cell where the press began selected.
				CurrentDayCell = mouseHitTest.DayIndex < 0 ? mouseDownHitTest.DayIndex : mouseHitTest.DayIndex;
				return;
			}
		}
		protected override void OnMouseUp(MouseEventArgs e) {
			base.OnMouseUp (e);
			if((e.Button & MouseButtons.Left) == 0) return;
			if(mouseTimer.Enabled) mouseTimer.Enabled = false;
			mouseHitTest = GetMouseHitTest(new Point(e.X, e.Y));
			// Releasing on a day cell selects and commits it; releasing elsewhere restores the
			// pressed cell.
			if(mouseDownHitTest.HitTest == DateHitTest.Day) {
				if(mouseHitTest.HitTest == DateHitTest.Day) {
					CurrentDayCell = mouseHitTest.DayIndex;
					OnInputDayCell();
				}
				else
					CurrentDayCell = mouseDownHitTest.DayIndex;
			}
			mouseDownHitTest.Clear();
		}
		protected override void OnMouseWheel(MouseEventArgs e) {
			base.OnMouseWheel (e);
			if(e.Delta > 0) CurrentDayCell--;
			else CurrentDayCell++;
		}
		protected override void OnMouseLeave(EventArgs e) {
			base.OnMouseLeave (e);
			mouseHitTest.Clear();
		}
		/// <summary>
		/// Returning true lets Enter and the arrow keys reach OnKeyDown instead of dialog
		/// navigation.
		/// </summary>
		protected override bool IsInputKey(Keys keyData) {
			switch(keyData) {																			
				case Keys.Enter:
				case Keys.Left:
				case Keys.Up:
				case Keys.Right:
				case Keys.Down:
					return true;
				default:
					return base.IsInputKey (keyData);
			}
		}
		public override void RaiseKeyDown(KeyEventArgs e) {
			// Runs the key navigation in the override below.
			OnKeyDown(e);
		}
		protected override void OnKeyDown(KeyEventArgs e) {
			e.Handled = true;
			switch(e.KeyCode) {
				case Keys.Left:
					if(e.Control) MoveMonth(false);
					else if(e.Shift) MoveYear(false);
					else CurrentDayCell--;
					break;
				case Keys.Right:
					if(e.Control) MoveMonth(true);
					else if(e.Shift) MoveYear(true);
					else CurrentDayCell++;
					break;
				case Keys.Up:
					CurrentDayCell -= 7;
					break;
				case Keys.Down:
					CurrentDayCell += 7;
					break;
				case Keys.Home:
					// Home and End jump to the start and end of the current week row: cell 17
					// gives 14 and 20.
					CurrentDayCell = 7 * (CurrentDayCell / 7);
					break;
				case Keys.End:
					CurrentDayCell = 7 * (CurrentDayCell / 7) + 6;
					break;
				case Keys.PageUp: {
						DateTime cur, mb;
						try {
							cur = FirstVisibleDate.AddDays(CurrentDayCell);
							mb = CalcFirstVisibleDate(FirstVisibleDate.AddDays(1 - FirstVisibleDate.Day));
						}
						catch {
							break;
						}
						// If the current date still fits in the 42 cells of the grid for
						// FirstVisibleDate's month, only the grid moves back. Otherwise the
						// selection steps back one month, e.g. 28 cells from 15 March to 15
						// February in a non-leap year.
						if(GetDaysInterval(mb, cur) < 42) {
							FirstVisibleDate = mb;
							CurrentDayCell = GetDaysInterval(mb, cur);
						}
						else {
							try {
								CurrentDayCell -= GetDaysInterval(cur.AddMonths(-1), cur);
							} catch {}
						}
					}
					break;
				case Keys.PageDown: {
						DateTime cur, mb;
						try {
							cur = FirstVisibleDate.AddDays(CurrentDayCell);
							mb = FirstVisibleDate.AddMonths(2);
							mb = CalcFirstVisibleDate(mb.AddDays(1 - mb.Day));
						}
						catch {
							break;
						}
						// The grid jumps to the month after next only when the current date
						// already lies in it. Otherwise the selection steps forward to the same
						// day of the next month.
						if(cur >= mb) {
							FirstVisibleDate = mb;
							CurrentDayCell = GetDaysInterval(mb, cur);
						}
						else {
							try {
								CurrentDayCell += GetDaysInterval(cur, cur.AddMonths(1));
							} catch {}
						}
					}
					break;
				case Keys.Escape:
					RaiseCloseUp(false);
					break;
				default:
					e.Handled = false;
					break;
			}
		}
		protected override void OnKeyPress(KeyPressEventArgs e) {
			if(e.KeyChar == '\r') OnInputDayCell();
			base.OnKeyPress (e);
		}
		public override void ShowPopup() {
			UpdateDateValue(true);
			base.ShowPopup ();
		}
		protected virtual void MoveMonth(bool forward) {
			DateTime d;
			try {
				d = FirstVisibleDate.AddDays(CurrentDayCell);
				DateTime mb = MonthBeginning;
				// Forward adds a month only to a date before the month after MonthBeginning, and
				// back subtracts one only from a date on or after MonthBeginning. A date already
				// in the target month keeps its day, and the grid is just rebuilt around it.
				if((forward && d < mb.AddMonths(1) ) || (!forward && d >= mb)) 
					d = d.AddMonths(forward ? 1 : -1);
			}
			catch {
				// A move past DateTime's range throws, and is dropped with nothing changed.
				return;
			}
			SetDate(d);
		}
		protected virtual void MoveYear(bool forward) {
			DateTime d;
			try {
				d = FirstVisibleDate.AddDays(CurrentDayCell);
				d = d.AddYears(forward ? 1 : -1);
			}
			catch {
				return;
			}
			SetDate(d);
		}
		/// <summary>
		/// Example: for 20 March the grid is rebuilt from 1 March, and the cell becomes the day
		/// count from the new first visible date to 20 March.
		/// </summary>
		private void SetDate(DateTime cur) {
			FirstVisibleDate = CalcFirstVisibleDate(cur.AddDays(1 - cur.Day));
			CurrentDayCell = GetDaysInterval(FirstVisibleDate, cur);
		}
		protected override void OnClickTodayButton() {
			DateValue = DateTime.Today;
			RaiseCloseUp(true);
		}
		/// <summary>
		/// Clear empties the editor value and closes with false, while Today and day picks close
		/// with true.
		/// </summary>
		protected override void OnClickClearButton() {
			editor.EditValueCore = null;
			RaiseCloseUp(false);
		}
		protected virtual void OnInputDayCell() {
			DateValue = FirstVisibleDate.AddDays(CurrentDayCell);
			RaiseCloseUp(true);
		}
		protected virtual void OnTickTimer(object sender, EventArgs e) {
			// Repeats only while the pointer is still over the pressed arrow; OnMouseMove keeps
			// mouseHitTest current during the drag.
			if(mouseDownHitTest.HitTest == DateHitTest.PrevMonth || mouseDownHitTest.HitTest == DateHitTest.NextMonth) {
				if(mouseDownHitTest.HitTest == mouseHitTest.HitTest) MoveMonth(mouseDownHitTest.HitTest == DateHitTest.NextMonth);
			}
			if(mouseDownHitTest.HitTest == DateHitTest.PrevYear || mouseDownHitTest.HitTest == DateHitTest.NextYear) {
				if(mouseDownHitTest.HitTest == mouseHitTest.HitTest) MoveYear(mouseDownHitTest.HitTest == DateHitTest.NextYear);
			}
		}
		protected virtual void MonthMenuItemClick(object sender, EventArgs e) {
			int month = ((MenuItem)sender).Index + 1;
			DateTime dt = FirstVisibleDate.AddDays(CurrentDayCell);
			// AddMonths keeps the day where it can and clamps it otherwise: 31 January with March
			// chosen gives 31 March, and with February its last day.
			dt = dt.AddMonths(month - dt.Month);
			SetDate(dt);
		}
	}
}
