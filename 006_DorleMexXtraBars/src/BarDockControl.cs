using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DorleMex.XtraBars.Controls;
using DorleMex.XtraBars.Docking;

namespace DorleMex.XtraBars {
	/// <summary>
	/// The strip along one side of the form that holds the docked bars, row after row. Its height (or
	/// width, on the left and right) follows the rows.
	/// </summary>
	[ToolboxItem(false)]
	public class BarDockControl : Control {
		BarManager manager;
		BarDockStyle dockStyle = BarDockStyle.None;
		ArrayList rows = new ArrayList();
		bool layoutLocked;
		public BarDockControl() {
			SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.UserPaint | ControlStyles.ResizeRedraw, true);
			SetStyle(ControlStyles.Selectable, false);
			TabStop = false;
			Size = new Size(0, 0);
		}
		[Browsable(false)]
		public BarManager Manager { get { return manager; } set { manager = value; } }
		public BarDockStyle DockStyle {
			get { return dockStyle; }
			set {
				if(dockStyle == value) return;
				dockStyle = value;
				switch(value) {
					case BarDockStyle.Top: Dock = System.Windows.Forms.DockStyle.Top; break;
					case BarDockStyle.Bottom: Dock = System.Windows.Forms.DockStyle.Bottom; break;
					case BarDockStyle.Left: Dock = System.Windows.Forms.DockStyle.Left; break;
					case BarDockStyle.Right: Dock = System.Windows.Forms.DockStyle.Right; break;
					default: Dock = System.Windows.Forms.DockStyle.None; break;
				}
				LayoutChanged();
			}
		}
		public bool IsVertical { get { return DockStyle == BarDockStyle.Left || DockStyle == BarDockStyle.Right; } }
		public ArrayList Rows { get { return rows; } }
		public int RowCount { get { return rows.Count; } }

		/// <summary>
		/// Puts the bar's control into the first row from the bar's DockRow on that can share with it,
		/// ordered by DockCol; a new row is added when none can.
		/// </summary>
		internal void AddBar(Bar bar, DockedBarControl control) {
			Controls.Add(control);
			int start = Math.Max(0, Math.Min(bar.DockRow, rows.Count));
			for(int i = start; i < rows.Count; i++) {
				DockRow row = (DockRow)rows[i];
				if(!row.CanAddDockable(bar)) continue;
				int index = 0;
				while(index < row.ObjectCount && ((Bar)row[index]).DockCol <= bar.DockCol) index++;
				row.Insert(index, bar);
				return;
			}
			DockRow newRow = new DockRow(this);
			rows.Add(newRow);
			newRow.Add(bar);
		}
		internal void RemoveBar(Bar bar) {
			foreach(DockRow row in new ArrayList(rows)) {
				if(!row.Contains(bar)) continue;
				CustomBarControl control = row.GetBarControl(bar);
				row.Remove(bar);
				if(row.ObjectCount == 0) rows.Remove(row);
				if(control != null) Controls.Remove(control);
			}
			LayoutChanged();
		}
		internal void DockRowChanged(DockRow row) { LayoutChanged(); }
		/// <summary>
		/// The row a bar dropped at the point joins.
		/// </summary>
		internal int GetRowIndexAt(Point p) {
			for(int i = 0; i < rows.Count; i++) {
				Rectangle r = ((DockRow)rows[i]).RowRect;
				if(IsVertical ? p.X < r.Right : p.Y < r.Bottom) return i;
			}
			return rows.Count;
		}
		int AvailableLength {
			get {
				Size size = Parent != null ? Parent.ClientSize : Size;
				if(Dock == System.Windows.Forms.DockStyle.None) size = Size;
				else if(!IsVertical) size.Width = Width > 0 ? Width : size.Width;
				return IsVertical ? size.Height : size.Width;
			}
		}
		/// <summary>
		/// Lays the rows out one after the other; a bar that does not fit after the others of its row
		/// starts a new line of that row. A bar that uses the whole row or has a spring item takes the
		/// rest of its line.
		/// </summary>
		internal void LayoutChanged() {
			if(layoutLocked) return;
			layoutLocked = true;
			try {
				int length = Math.Max(AvailableLength, 1);
				int pos = 0;
				foreach(DockRow row in rows) {
					int rowStart = pos, along = 0, line = 0;
					row.ObjectRects.Clear();
					bool first = true;
					for(int i = 0; i < row.ObjectCount; i++) {
						Bar bar = row[i] as Bar;
						CustomBarControl control = row.GetBarControl(row[i]);
						if(control == null || bar == null || !bar.Visible) continue;
						int offset = first ? Math.Max(0, bar.Offset) : 0;
						Size size = control.CalcSize(-1);
						int sizeAlong = IsVertical ? size.Height : size.Width;
						if(!first && along + sizeAlong > length) { pos += line; along = 0; line = 0; offset = 0; }
						bool stretch = bar.UseWholeRow || control.HasSpringLinks;
						int free = length - along - offset;
						if(stretch || sizeAlong > free) {
							size = control.CalcSize(Math.Max(free, 1));
							if(stretch) { if(IsVertical) size.Height = free; else size.Width = free; }
						}
						Rectangle r = IsVertical ? new Rectangle(pos, along + offset, size.Width, size.Height) : new Rectangle(along + offset, pos, size.Width, size.Height);
						control.Bounds = r;
						row.ObjectRects.Add(r);
						along = (IsVertical ? r.Bottom : r.Right);
						line = Math.Max(line, IsVertical ? r.Width : r.Height);
						first = false;
					}
					pos += line;
					row.rowRect = IsVertical ? new Rectangle(rowStart, 0, pos - rowStart, length) : new Rectangle(0, rowStart, length, pos - rowStart);
				}
				if(IsVertical) Width = pos; else Height = pos;
			}
			finally {
				layoutLocked = false;
			}
			Invalidate();
		}
		/// <summary>
		/// The form's scaling does not size the strip: its rows do.
		/// </summary>
		protected override void ScaleControl(SizeF factor, BoundsSpecified specified) { LayoutChanged(); }
		protected override void ScaleCore(float dx, float dy) { LayoutChanged(); }
		protected override void OnResize(EventArgs e) {
			base.OnResize(e);
			LayoutChanged();
		}
		protected override void OnParentChanged(EventArgs e) {
			base.OnParentChanged(e);
			LayoutChanged();
		}
		protected override void OnPaint(PaintEventArgs e) {
			using(SolidBrush brush = new SolidBrush(BackColor)) e.Graphics.FillRectangle(brush, ClientRectangle);
		}
	}
}
