/*
 * A borderless, non-selectable list box that serves as a drop-down popup. It takes its items, font
 * and colors from the editor's properties, sizes itself to at most RowsCount rows and to its
 * widest item, and raises CloseUp with the selected index on Enter, Escape or mouse release. Mouse
 * down captures the mouse. Moving inside the list selects the hovered item; dragging above or
 * below it with the left button starts a timer that scrolls one row per tick, faster the farther
 * away the pointer is. Setting Editor subscribes to property changes and refreshes the list, and
 * Dispose unsubscribes.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Threading;

using DorleMex.XtraEditors.Persistent;

namespace DorleMex.XtraEditors.Controls {
	[ToolboxItem(false)]
	public class ListBoxControl : ListBox {
		/// <summary>
		/// Turning off Selectable keeps a click from moving focus to the popup. The 2x2 size holds
		/// only until RecalcSize runs.
		/// </summary>
		public ListBoxControl() {
			SetStyle(ControlStyles.Selectable, false);
			SetStyle(ControlStyles.UserMouse, true);
			this.Size = new Size(2, 2);
			DrawMode = DrawMode.Normal;
			IntegralHeight = true;
			BorderStyle = BorderStyle.None;
		}
		public event RefreshFocusEventHandler RefreshFocus;
		public event CloseUpEventHandler CloseUp;
		protected virtual void RaiseRefreshFocus() {
			if(RefreshFocus != null)
				RefreshFocus(new EventArgs());
		}
		/// <summary>
		/// Enter and the mouse released inside the list accept the selection; Escape and a release
		/// outside it cancel.
		/// </summary>
		protected virtual void RaiseCloseUp(bool accept) {
			if(CloseUp != null)
				CloseUp(this, new CloseUpEventArgs(SelectedIndex, accept));
		}
		protected virtual void RaiseKeyDown(KeyEventArgs e) {	base.OnKeyDown(e);	}
		/// <summary>
		/// Enter and Escape are consumed here and never reach the base handler.
		/// </summary>
		protected override void OnKeyDown(KeyEventArgs e) {
			switch(e.KeyCode) {
				case Keys.Enter:
					RaiseCloseUp(true);
					break;
				case Keys.Escape:
					RaiseCloseUp(false);
					break;
				default:
					base.OnKeyDown(e);
					break;
			}
		}
		/// <summary>
		/// Each item's width is its measured text plus 6 pixels, and the widest is kept: items 40.7
		/// and 80.2 wide give 46 and 86, so 86. If there are more items than visible rows, the
		/// scroll bar width is added. Exceptions while measuring are swallowed and the widest value
		/// so far is kept.
		/// </summary>
		protected virtual int CalcMinWidth() {
			int maxWidth = 0;
			Graphics gr = null;
			try {
				gr = this.CreateGraphics();
				for(int i = 0; i < this.Items.Count; i++) {
					SizeF size = gr.MeasureString(Items[i] as string, Font);
					maxWidth = Math.Max((int)size.Width + 5 + 1, maxWidth);
				}
			} catch {
			} finally {
				gr.Dispose();
			}
			if(Items.Count > RowsCount) maxWidth += SystemInformation.VerticalScrollBarWidth;
			return maxWidth;
		}
		/// <summary>
		/// The row count is clamped between 1 and RowsCount, so an empty list still gets one row: 3
		/// items with RowsCount 7 and ItemHeight 13 give 3*13+2 = 41. The width never shrinks below
		/// the current width.
		/// </summary>
		public virtual void RecalcSize() {
			if(Properties == null) return;
			int rows = Math.Min(RowsCount, Math.Max(Items.Count, 1));
			int height = rows * ItemHeight + 2;
			int width = CalcMinWidth();
			width = Math.Max(this.Width, width);
			if(this.Width != width || this.Height != height) 
				this.Size = new Size(width, height);
		}
		/// <summary>
		/// Selects the first item whose text exactly matches the editor text, scrolling up only
		/// when that item lies above the top row. With no match, the selection is cleared.
		/// </summary>
		public virtual void RefreshSelection() {
				int index = -1;
				string str = Editor.Text;
				for(int i = 0; i < Items.Count; i++) {
					if(Items[i] as String == str) {index = i; break;}
				}
				if(index >= 0) {
					SelectedIndex = index;
					if(TopIndex > index) TopIndex = index;
				} else SelectedIndex = -1;
		}
		/// <summary>
		/// While true, property change notifications are ignored.
		/// </summary>
		protected bool pauseRefresh = false;
		/// <summary>
		/// Rebuilds the items from a PersistentComboBox's list by calling ToString on each entry,
		/// resizes the list, makes the hosting form as tall as the list, and raises
		/// SelectedIndexChanged with null arguments.
		/// </summary>
		protected virtual void RefreshProperties() {
			if(Properties == null) return;
			this.SuspendLayout();
			Items.Clear();
			this.BackColor = Properties.Style.BackColor;
			this.Font = Properties.Style.Font;
			this.ForeColor = Properties.Style.ForeColor;
			if(Properties is PersistentComboBox && (Properties as PersistentComboBox).Items != null) {
				for(int i = 0; i < (Properties as PersistentComboBox).Items.Count; i++)
					Items.Add((Properties as PersistentComboBox).Items[i].ToString());
			}		
			RecalcSize();
			if(this.FindForm() != null) this.FindForm().Height = this.Height;
			this.ResumeLayout();
			base.OnSelectedIndexChanged(null);
		}
		/// <summary>
		/// Drives auto-scrolling during a drag; direction is -1 for up, 1 for down and 0 for none.
		/// </summary>
		private System.Windows.Forms.Timer timer = new System.Windows.Forms.Timer();
		protected int direction = 0;
		#region Action Processing
		/// <summary>
		/// Focus notifications are swallowed, so GotFocus and LostFocus are never raised.
		/// </summary>
		protected override void OnGotFocus(EventArgs e) {	}
		protected override void OnLostFocus(EventArgs e) { }
		protected override void OnResize(EventArgs e) {	base.OnResize (e);	}
		/// <summary>
		/// Stops scrolling, detaches the tick handler that OnMouseDown attached, and releases
		/// capture.
		/// </summary>
		protected override void OnMouseUp(MouseEventArgs e) {
			timer.Stop();
			timer.Tick -= new EventHandler(TimerEventProcessor);
			Capture = false;
			RaiseCloseUp(this.ClientRectangle.Contains(e.X, e.Y));
		}
		/// <summary>
		/// Reset to -1 on every press so the first move is always processed.
		/// </summary>
		int oldMouseX = -1, oldMouseY = -1;
		/// <summary>
		/// Captures the mouse so moves outside the list still arrive here, then runs the move logic
		/// at the press point.
		/// </summary>
		protected override void OnMouseDown(MouseEventArgs e) {
			RaiseRefreshFocus();
			this.Capture = true;
			DBG.dbg.WriteString("ListBoxMouseDown: x=" + e.X + ", y=" + e.Y + " capture=" + this.Capture);
			oldMouseX = -1;
			oldMouseY = -1;
			timer.Tick += new EventHandler(TimerEventProcessor);
			timer.Stop();
			this.OnMouseMove(e);
		}
		public virtual int RowsCount {
			get {
				if(!(Properties is PersistentComboBox)) return 7;
				return (Properties as PersistentComboBox).DropDownRows;
			}
		}
		/// <summary>
		/// Each tick scrolls one row and moves the selection along with it. Scrolling down stops
		/// once the last page is visible: with 20 items and 7 rows, it stops at TopIndex 13.
		/// </summary>
		protected virtual void TimerEventProcessor(object sender, EventArgs e) {
			switch(direction) {
				case -1:
					if(TopIndex > 0) {
						TopIndex--; SelectedIndex -= 1;
					}
					break;
				case 1:
					if(TopIndex < Items.Count - RowsCount) {
						TopIndex ++; SelectedIndex += 1;
					}
					break;
				case 0:
					break;
			}
		}
		/// <summary>
		/// A move to the same position as before only reaches the base handler. Outside the list,
		/// the interval is 250 - 2*distance ms, with a minimum of 1: a pointer 30 px below gives
		/// 190 ms, and 125 px or more gives 1 ms. One row also scrolls immediately.
		/// </summary>
		protected override void OnMouseMove(MouseEventArgs e) {
			DBG.dbg.WriteString("ListBoxMouseMove: x=" + e.X + ", y=" + e.Y + " capture=" + this.Capture);
			if(e == null || e.X == oldMouseX && e.Y == oldMouseY) {
				base.OnMouseMove(e);
				return;
			}
			oldMouseX = e.X;
			oldMouseY = e.Y;
			if(this.ClientRectangle.Contains(e.X, e.Y)) {
				timer.Stop();
				int index = IndexFromPoint(e.X, e.Y);
				if(index != SelectedIndex && index != -1) SetSelected(index, true);
				direction = 0;
			} else {
				if(e.Button == MouseButtons.Left) {
					int dif = 0;
					if(e.Y > this.Height) {
						dif = e.Y - this.Height; 
						direction = 1;
					} else {
						dif = -e.Y; 
						direction = -1;
					} 
					dif = 250 - 2*dif;
					if(dif <= 0) dif = 1;
					timer.Interval = dif;
					if(!timer.Enabled) timer.Start();
					TimerEventProcessor(null, null);
				}
				return;
			}
		}
		#endregion Action Processing
		protected override void Dispose (bool disposing) {
			if(disposing && editor != null && Properties != null) 
				Properties.iChanged -= new PropertiesChangedEventHandler(PropertiesChanged);
			base.Dispose (disposing);
		}
		protected virtual void PropertiesChanged(object sender, PropertiesChangedEventArgs e) {
			if(pauseRefresh) return;
			RefreshProperties();
		}
		public Persistent.PersistentPopup Properties { get { return Editor.Properties; } }
		private PopupBase editor = null;
		/// <summary>
		/// The subscription is moved from the old editor's properties to the new editor's before
		/// the list is refreshed.
		/// </summary>
		public PopupBase Editor {
			get { return editor; }
			set {
				if(editor != value) {
					if(editor != null) Properties.iChanged -= new PropertiesChangedEventHandler(PropertiesChanged);
					editor = value;
					if(editor != null) {
						Properties.iChanged += new PropertiesChangedEventHandler(PropertiesChanged);
						RefreshProperties();
					}
				}
			}
		}
	}
	/// <summary>
	/// An owner-drawn variant whose items must be ColorListBoxItem instances.
	/// </summary>
	[ToolboxItem(false)]
	public class ColorListBox : ListBoxControl {
		public ColorListBox() {
			DrawMode = DrawMode.OwnerDrawFixed;
			this.DrawItem += new DrawItemEventHandler(this.OnDrawItem);
			this.BorderStyle = BorderStyle.Fixed3D;
		}
		protected override void Dispose(bool disposing) {
			if(disposing) this.DrawItem -= new DrawItemEventHandler(this.OnDrawItem);
			base.Dispose (disposing);
		}
		/// <summary>
		/// Draws a framed swatch 22 px wide, inset 2 px, and fills it 1 px further in with the
		/// item's color. The name is drawn 26 px from the left. Selected rows use the caption
		/// colors.
		/// </summary>
		private void OnDrawItem(object sender, DrawItemEventArgs e) {
			if(e.Index < 0) return;

			Graphics gr = e.Graphics;
			ColorListBoxItem item = (ColorListBoxItem)Items[e.Index];
			Brush backBrush, textBrush;
			if((e.State & DrawItemState.Selected) != 0) {
				backBrush = SystemBrushes.ActiveCaption;
				textBrush = SystemBrushes.ActiveCaptionText;
			} else {
				backBrush = SystemBrushes.Window;
				textBrush = SystemBrushes.WindowText;
			}
			DorleMex.Utils.Paint.XPaint.Graphics.BeginPaint(gr);
			try {
				DorleMex.Utils.Paint.XPaint.Graphics.FillRectangle(gr, backBrush, e.Bounds);
				if((e.State & DrawItemState.Focus) != 0) System.Windows.Forms.ControlPaint.DrawFocusRectangle(gr, e.Bounds);
				Rectangle r = Rectangle.Inflate(e.Bounds, -2,-2);
				r.Width = 22;
				DorleMex.Utils.Paint.XPaint.Graphics.DrawRectangle(gr, SystemPens.WindowFrame, r);
				r.Inflate(-1,-1);
				DorleMex.Utils.Paint.XPaint.Graphics.FillRectangle(gr, new SolidBrush(item.Color), r);
				Rectangle t = new Rectangle(e.Bounds.Left + 26, e.Bounds.Top, e.Bounds.Width - 26, e.Bounds.Bottom);
				DorleMex.Utils.Paint.XPaint.Graphics.DrawString(gr, item.Name, e.Font, textBrush, t, new StringFormat());
			} finally {
				DorleMex.Utils.Paint.XPaint.Graphics.EndPaint(gr);
			}
		}
		/// <summary>
		/// Items are never rebuilt from the properties here.
		/// </summary>
		protected override void RefreshProperties() {}
		/// <summary>
		/// Counts the rows that fit in the current height: a height of 100 with items 16 px tall
		/// gives 6.
		/// </summary>
		public override int RowsCount {
			get { return this.Height / this.GetItemHeight(0);	}
		}
	}
}
