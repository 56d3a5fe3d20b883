/*
 * Paints and lays out the drop-down list of a lookup editor: a header row of column captions, a
 * grid of row strings, a footer panel with a close cross and a size grip, and a vertical scroll
 * bar. LayoutChanged measures a row height, splits the client area into header, table and panel
 * rectangles kept in viewInfo, sizes the scroll bar and caches the formatted strings of the rows
 * from the top visible one. OnPaint then draws from those rectangles, the column list and the
 * cached strings. The scroll bar's value is the top visible row, while viewInfo.BarPosition is the
 * absolute index of the highlighted row. Column resizing works against width snapshots kept in
 * sizeInfo.InfoBefore.
 */
using System;
using System.Drawing;
using System.Drawing.Text;
using System.Reflection;
using System.Collections;
using System.Windows.Forms;
using System.ComponentModel;
using DorleMex.Utils;
using DorleMex.Utils.Paint;
using System.Drawing.Drawing2D;
using DorleMex.XtraEditors.Persistent;
namespace DorleMex.XtraEditors.Controls {
	#region LookUpDecorator
	
	[ToolboxItem(false), DesignTimeVisible(false)]
	public class LookUpDecorator : PopupBaseControl { 
		protected LookUpDecoratorViewInfo viewInfo;	
		protected SizeInfo sizeInfo;
		protected VScrollBar vScrollBar;

		protected LookUpDecorator(PopupBase be): base(be) { } 
		#region LookUpDecoratorViewInfo
		/// <summary>
		/// Layout results and paint state shared by the layout and paint methods;
		/// InternalLayoutChanged fills the rectangles after Clear resets them.
		/// </summary>
		protected class LookUpDecoratorViewInfo {
			public Image FindImage { get { return findImages.Images[0]; } }

			internal LookUpDecoratorViewInfo() { 
				VisibleStrings = new ArrayList();
				Clear();
				ClosePushed = false;
				CloseFocused = false;
				DrawBar = true;
				BarPosition = 0;
				// The image list is static, so it is loaded once, by the first instance, and
				// shared by all later ones; the Add overload takes Magenta as the transparent
				// colour of the bitmap.
				if(findImages == null) {
					findImages = new ImageList();
					findImages.ImageSize = new Size(15, 13);
					findImages.Images.Add(Image.FromStream(Assembly.GetExecutingAssembly().GetManifestResourceStream("Images.Find.bmp")), Color.Magenta);
				}
			}
			public Rectangle CloseRect, SizeGripRect, TableRect, HeaderRect, PanelRect;
			public bool ClosePushed, CloseFocused, DrawBar;
			public Size MinSize;
			/// <summary>
			/// Absolute record index of the highlighted row, compared with RowInfo.RowIndex and
			/// with TopVisibleRow, not a position within the page.
			/// </summary>
			public int BarPosition;
			public ArrayList VisibleStrings;
			static ImageList findImages = null;
			internal void Clear() {
				CloseRect = SizeGripRect = TableRect = HeaderRect = PanelRect = Rectangle.Empty;
				MinSize = new Size();
				VisibleStrings.Clear();
			}
		}
		#endregion LookUpDecoratorViewInfo

		#region SizeInfo
		/// <summary>
		/// Snapshot taken around a column drag: resize methods compute new widths from the widths
		/// in InfoBefore, not from the live ones.
		/// </summary>
		protected class SizeInfo {
			public ArrayList InfoBefore;
			public Size SizeBefore;
			public int WidthBefore;
			public int SizedColumnIndex;
			public int SelectedRow;
			public bool IsClientSizing;
			public bool FirstTime;
			public SizeInfo() { 
				Clear();
				// Clear resets FirstTime to false, so it is raised again here; while it is true
				// UpdateLeftSides does not stretch the last column.
				FirstTime = true;
			}
			public void Clear() {
				InfoBefore = new ArrayList();
				SizeBefore = Size.Empty;
				WidthBefore = 0;
				SizedColumnIndex = -1;
				SelectedRow = -1;
				IsClientSizing = false;
				FirstTime = false;
			}
		}
		#endregion SizeInfo

		#region InitializeComponent
		protected override void InitializeComponent() {
			base.InitializeComponent();
			this.viewInfo = new LookUpDecoratorViewInfo();
			this.sizeInfo = new SizeInfo();
			this.vScrollBar = new VScrollBar();
			this.vScrollBar.Visible = false;
			this.vScrollBar.SmallChange = 1;
			this.vScrollBar.LargeChange = 1;
			this.vScrollBar.Width = SystemInformation.HorizontalScrollBarArrowWidth;
			this.Controls.Add(vScrollBar);
			this.SetStyle(ControlStyles.DoubleBuffer | ControlStyles.AllPaintingInWmPaint |
				ControlStyles.StandardDoubleClick | ControlStyles.UserPaint, true);
		}
		#endregion InitializeComponent

		#region Paint
		protected override void OnPaint(PaintEventArgs e) { 
			Graphics g = e.Graphics;
			XPaint.Graphics.BeginPaint(g);
			// Style resources are created before painting and released in the finally block, so
			// drawing errors still release them and end the paint scope.
			Properties.Style.CreateResources();
			try {
				DrawTable(g);
				DrawPanel(g);		
				DrawBorder(g);
			} finally {
				Properties.Style.ReleaseResources();
				XPaint.Graphics.EndPaint(g);
			}
		}
		void DrawTable(Graphics g) {
			DrawHeader(g);
			DrawTableArea(g);
		}
		void DrawHeader(Graphics g){ 
			if(viewInfo.HeaderRect.IsEmpty) return ;
			StringFormat strFmt = new StringFormat();
			strFmt.Alignment = StringAlignment.Center;
			strFmt.LineAlignment = StringAlignment.Center;
			strFmt.Trimming = StringTrimming.EllipsisCharacter;
			strFmt.FormatFlags |= StringFormatFlags.NoWrap;
			Borders bs = new Borders(BorderStyles.Single);
			Rectangle buttonRect;
			// With no columns the header is one blank button across its whole width.
			if(Table.Columns.Count == 0) {
				buttonRect = viewInfo.HeaderRect;
				DrawButton(g, buttonRect, "", bs, strFmt, false);
				return;
			}
			int leftSidePos = viewInfo.HeaderRect.Left;
			for(int i = 0; i < Table.Columns.Count; i++) { 
				LookUpColumnInfo column = Table.Columns[i];
				buttonRect = new Rectangle(leftSidePos, viewInfo.HeaderRect.Top, column.Width, viewInfo.HeaderRect.Height);
				// Each caption button is as wide as its column and starts where the previous one
				// ended; the search column also shows the find image.
				DrawButton(g, buttonRect, column.Caption, bs, strFmt, i == Table.SearchInfo.columnIndex);
				leftSidePos += column.Width;
			}
		}
		void DrawButton(Graphics g, Rectangle bounds, string caption, Borders bs, StringFormat sf, bool drawFindImage) { 
			// DrawEdges returns the area inside the border, which is filled and used for the text.
			bounds = bs.DrawEdges(g, bounds, ButtonStates.Normal, SystemColors.Control);
			XPaint.Graphics.FillRectangle(g, SystemBrushes.Control, bounds);
			// The image sits at the left edge, centred vertically, and the text is moved right by
			// its width plus 2 pixels; if the button is narrower than the image only the text is
			// drawn.
			if(drawFindImage && bounds.Width >= viewInfo.FindImage.Width) {
				Rectangle findRect = new Rectangle(bounds.Left, 
					bounds.Top + (bounds.Height - viewInfo.FindImage.Height)/2, 
					viewInfo.FindImage.Width, viewInfo.FindImage.Height);
				g.DrawImageUnscaled(viewInfo.FindImage, findRect);
				bounds.Offset(findRect.Width + 2, 0);
				bounds.Width -= findRect.Width + 2;
			}
			XPaint.Graphics.DrawString(g, caption, Properties.Style.Font, SystemBrushes.WindowText, bounds, sf);
		}
		void DrawTableArea(Graphics g){ 
			InternalDrawTableArea(g);
			g.DrawLine(Pens.Black, viewInfo.TableRect.Left, viewInfo.TableRect.Top - 1, viewInfo.TableRect.Width, viewInfo.TableRect.Top - 1);
			g.DrawLine(Pens.Black, viewInfo.TableRect.Left, viewInfo.TableRect.Bottom, viewInfo.PanelRect.Width, viewInfo.TableRect.Bottom);
		}
		void InternalDrawTableArea(Graphics g) { 
			Rectangle bounds;
			Rectangle rect = viewInfo.TableRect;
			int topPos = rect.Top;
			int leftPos, selectedIndex = 0;
			int i = 0;
			RowInfo row = null;
			string cell = "";
			Brush back, fore;
			StringFormat strFmt = new StringFormat();
			strFmt.Trimming = StringTrimming.EllipsisCharacter;
			strFmt.FormatFlags |= StringFormatFlags.NoWrap;
			// Only rows that fit completely are drawn; the extra row cached past the page is
			// skipped when there is no full row of room, and the leftover strip is filled below.
			while(topPos - rect.Top + Table.RowHeight <= rect.Height && i < viewInfo.VisibleStrings.Count) { 
				leftPos = rect.Left;
				row = viewInfo.VisibleStrings[i] as RowInfo;
				bool selected = viewInfo.BarPosition == row.RowIndex;
				back = selected && viewInfo.DrawBar ? SystemBrushes.ActiveCaption : Properties.Style.BackBrush;
				if(selected) fore = viewInfo.DrawBar ? SystemBrushes.ActiveCaptionText : SystemBrushes.ActiveCaption;
				else fore = Properties.Style.ForeBrush;
				for(int j = 0; j < Table.Columns.Count; j++) {
					LookUpColumnInfo column = Table.Columns[j];
					// selectedIndex walks the cells in column order and is reset for each row, so
					// RowInfo.Cells must hold one string per column in Table.Columns order.
					cell = row.Cells[selectedIndex] as string;
					if(Properties.ShowLines) { 
						// With lines on, the cell is one pixel narrower and that pixel becomes the
						// vertical grid line on its right.
						bounds = new Rectangle(leftPos, topPos, column.Width - 1, Table.RowHeight);
						XPaint.Graphics.FillRectangle(g, SystemBrushes.ActiveBorder, bounds.Right, bounds.Top, 1, bounds.Height);
					}
					else bounds = new Rectangle(leftPos, topPos, column.Width, Table.RowHeight);
					XPaint.Graphics.FillRectangle(g, back, bounds);
					strFmt.Alignment = column.Alignment;
					bounds.Inflate(-2, 0);
					// Only the selected row's cell in the search column is drawn with the typed
					// prefix highlighted.
					if(selected && Table.SearchInfo.columnIndex == j)
						DrawSelectedCell(g, cell, Properties.Style.Font, bounds, strFmt);
					else XPaint.Graphics.DrawString(g, cell, Properties.Style.Font, fore, bounds, strFmt);
					leftPos += column.Width;
					selectedIndex++;
				}	
				topPos += Table.RowHeight;
				i++;
				selectedIndex = 0;
			}
			if(topPos < rect.Bottom) {
				bounds = new Rectangle(rect.Left, topPos, rect.Width, rect.Bottom - topPos);
				XPaint.Graphics.FillRectangle(g, Properties.Style.BackBrush, bounds);
			}
		}
		void DrawPanel(Graphics g){ 
			XPaint.Graphics.FillRectangle(g, SystemBrushes.Control, viewInfo.PanelRect);
			if(!viewInfo.SizeGripRect.IsEmpty)
				ControlPaint.DrawSizeGrip(g, SystemColors.Control, viewInfo.SizeGripRect);
			DrawCloseButton(g);
		}
		void DrawCloseButton(Graphics g){ 
			Border3DStyle style;
			if(viewInfo.CloseFocused) {
				style = viewInfo.ClosePushed ? Border3DStyle.SunkenOuter : Border3DStyle.RaisedInner;
				ControlPaint.DrawBorder3D(g, viewInfo.CloseRect, style);
			}
			Rectangle rect = Rectangle.Inflate(viewInfo.CloseRect, -4, -4);
			// Unpushed, the cross is shifted up-left by a pixel, so pressing appears to move it
			// down-right into the sunken border.
			if(!viewInfo.ClosePushed) rect.Offset(-1, -1);
			g.DrawLine(Pens.Black, rect.Left, rect.Top, rect.Right, rect.Bottom);
			g.DrawLine(Pens.Black, rect.Left, rect.Bottom, rect.Right, rect.Top);
		}
		#endregion Paint

		int CalcTextHeight(string s, Graphics g) {
			SizeF sf = Properties.Style.CalcTextSize(g, s, 0);
			return Convert.ToInt32(sf.Height);
		}
		void DrawSelectedCell(Graphics g, string s, Font font, Rectangle rect, StringFormat strFmt) { 
			// The typed prefix is drawn on the Info colour and the rest in caption colours; for
			// search "ab" and cell "abcd" the ranges are (0, 2) and (2, 2).
			if(Table.SearchInfo.searchValue.Length != 0) { 
				MultiColorDrawStringParams multiDrawParams = new MultiColorDrawStringParams();
				multiDrawParams.Text = s;
				multiDrawParams.Bounds = rect;
				multiDrawParams.BackBrush = SystemBrushes.ActiveCaption;
				multiDrawParams.Format = strFmt;
				multiDrawParams.Format.Trimming = StringTrimming.None;
				multiDrawParams.Format.FormatFlags = StringFormatFlags.NoWrap | StringFormatFlags.LineLimit;
				multiDrawParams.Font = font;
				multiDrawParams.Ranges = new CharacterRangeWithFormat[] { 
					new CharacterRangeWithFormat(0, Table.SearchInfo.searchValue.Length, SystemBrushes.WindowText, SystemBrushes.Info),
					new CharacterRangeWithFormat(Table.SearchInfo.searchValue.Length, s.Length - Table.SearchInfo.searchValue.Length, SystemBrushes.ActiveCaptionText, SystemBrushes.ActiveCaption)
				};
				XPaint.Graphics.MultiColorDrawString(g, multiDrawParams);
			}
			else { 
				Brush br = viewInfo.DrawBar ? SystemBrushes.ActiveCaptionText : SystemBrushes.ActiveCaption;
				XPaint.Graphics.DrawString(g, s, font, br, rect, strFmt);
			}
		}
		protected void InvalidateSelection() { 
			// Repaints just the search-column cell of the highlighted row, and nothing when there
			// is no valid search column or the row is scrolled out of view.
			if(Table.SearchInfo.columnIndex < 0 || 
				Table.SearchInfo.columnIndex > Table.Columns.Count - 1) return;
			if(viewInfo.BarPosition < TopVisibleRow || 
				viewInfo.BarPosition > TopVisibleRow + Table.VisibleRowCount - 1) return;
			Rectangle bounds = GetBarRectByIndex(viewInfo.BarPosition - TopVisibleRow);
			LookUpColumnInfo column = Table.Columns[Table.SearchInfo.columnIndex];
			Rectangle columnRect = new Rectangle(column.LeftSide, bounds.Top, column.Width, bounds.Height);
			Invalidate(columnRect);
		}
		/// <summary>
		/// Grows the size to MinSize, then snaps the height down to whole rows above the minimum:
		/// MinSize.Height 100, RowHeight 16 and height 140 give remains 40, count 2, height 132.
		/// RowHeight is set by layout, so layout must run first.
		/// </summary>
		protected Size GetCorrectSize(Size sz){ 
			if(sz.Width < viewInfo.MinSize.Width) sz.Width = viewInfo.MinSize.Width;
			if(sz.Height < viewInfo.MinSize.Height) sz.Height = viewInfo.MinSize.Height;
			int remains = sz.Height - viewInfo.MinSize.Height;
			int count = remains/Table.RowHeight;
			if(count*Table.RowHeight != remains)
				sz.Height = viewInfo.MinSize.Height + count*Table.RowHeight;
			return sz;
		}
		/// <summary>
		/// barIndex counts from the top visible row; -1 yields an empty rectangle.
		/// </summary>
		protected Rectangle GetBarRectByIndex(int barIndex){
			if(barIndex == -1) return Rectangle.Empty;						
			Rectangle r = viewInfo.TableRect;
			Rectangle bounds = new Rectangle(r.Left, r.Top + barIndex*Table.RowHeight, 
				r.Width, Table.RowHeight);
			return bounds;	
		}		
		protected virtual void LayoutChanged() { 
			// Layout measures text on a temporary Graphics bracketed by BeginCalc and EndCalc,
			// then disposes it and invalidates the whole control.
			Graphics g = CreateGraphics();
			XPaint.Graphics.BeginCalc(g);
			try {
				InternalLayoutChanged(g);
			} finally {
				XPaint.Graphics.EndCalc(g);
				g.Dispose();
			}
			Invalidate();
		}
		/// <summary>
		/// Lays the popup out: column headers on top, the footer panel with the close button and
		/// the size grip at the bottom, the rows between them, and a scroll bar when not all rows
		/// fit; the rows are then read again from the top visible one.
		/// </summary>
		protected virtual void InternalLayoutChanged(Graphics g) {
			viewInfo.Clear();
			Rectangle client = Rectangle.Inflate(ClientRectangle, -BorderWidth, -BorderWidth);
			// A row is the sample text height plus 4, but at least 16: text 13 pixels high gives
			// rows 17, header and footer 21.
			int rowHeight = Math.Max(16, CalcTextHeight("Wg", g) + 4);
			int headerHeight = Properties.ShowHeader ? rowHeight + 4 : 0;
			int panelHeight = Properties.ShowFooter ? rowHeight + 4 : 0;
			viewInfo.HeaderRect = new Rectangle(client.Left, client.Top, client.Width, headerHeight);
			viewInfo.PanelRect = new Rectangle(client.Left, client.Bottom - panelHeight, client.Width, panelHeight);
			// The table bottom is never above its top, so a popup too short for header and footer
			// gets an empty table instead of a negative height.
			viewInfo.TableRect = Rectangle.FromLTRB(client.Left, viewInfo.HeaderRect.Bottom + 1, client.Right, Math.Max(viewInfo.HeaderRect.Bottom + 1, viewInfo.PanelRect.Top - 1));
			RecalcTableInfo(rowHeight);
			bool scroll = IsNeededScrollBar;
			// The page of the scroll bar is the visible rows even while it is hidden, since the
			// keyboard moves the bar by it.
			vScrollBar.Minimum = 0;
			vScrollBar.Maximum = Math.Max(0, Properties.RecordCount - 1);
			vScrollBar.LargeChange = Math.Max(1, Table.VisibleRowCount);
			vScrollBar.Visible = scroll;
			if(scroll) {
				int w = vScrollBar.Width;
				viewInfo.TableRect.Width -= w;
				viewInfo.HeaderRect.Width -= w;
				vScrollBar.Bounds = new Rectangle(viewInfo.TableRect.Right, viewInfo.HeaderRect.Top, w, viewInfo.TableRect.Bottom - viewInfo.HeaderRect.Top);
				// Maximum - LargeChange + 1 is the last top row that still shows a full page: 20
				// records and 8 visible rows give Maximum 19 and highest value 12, showing rows 12
				// to 19.
				if(vScrollBar.Value > vScrollBar.Maximum - vScrollBar.LargeChange + 1)
					vScrollBar.Value = Math.Max(0, vScrollBar.Maximum - vScrollBar.LargeChange + 1);
			}
			else if(vScrollBar.Value != 0) vScrollBar.Value = 0;
			if(panelHeight > 0) {
				viewInfo.CloseRect = new Rectangle(viewInfo.PanelRect.Left + 2, viewInfo.PanelRect.Top + 2, panelHeight - 4, panelHeight - 4);
				if(Properties.Sizeable) viewInfo.SizeGripRect = new Rectangle(viewInfo.PanelRect.Right - panelHeight, viewInfo.PanelRect.Top, panelHeight, panelHeight);
			}
			// The minimum size leaves room for the close button and size grip in width, and for
			// header, footer, three rows and the borders in height.
			viewInfo.MinSize = new Size(Math.Max(60, 2 * panelHeight + 20), headerHeight + panelHeight + 3 * rowHeight + 2 * BorderWidth + 2);
			UpdateLeftSides();
			RecalcVisibleStringsInfo(TopVisibleRow);
		}
		void RecalcTableInfo(int rowHeight) {
			Table.RowHeight = rowHeight;
			// Whole rows only, never more than the record count: a 100-pixel table with 17-pixel
			// rows shows 5.
			Table.VisibleRowCount = Math.Min(Properties.RecordCount, viewInfo.TableRect.Height/Table.RowHeight);
			if(sizeInfo.IsClientSizing) {
				SetBarVisible(TopVisibleRow);
			}
		}
		#region RecalcVisibleStringsInfo
		/// <summary>
		/// Caches rows from topRowIndex through topRowIndex + VisibleRowCount, one past the page,
		/// within the record count; the list is left empty when there are no columns or no data
		/// source.
		/// </summary>
		protected void RecalcVisibleStringsInfo(int topRowIndex) {
			viewInfo.VisibleStrings.Clear();
			if(Table.Columns.Count == 0) return;
			IList records = Properties.DataSource;
			if(records == null) return;
			for(int row = topRowIndex; row <= topRowIndex + Table.VisibleRowCount && row < records.Count; row++) { 
				RowInfo info = new RowInfo();
				info.RowIndex = row;
				foreach(LookUpColumnInfo column in Table.Columns) { 
					object obj = LookUpDataAdapter.GetValueByIndex(Properties, column.FieldName, row);
					info.Cells.Add(LookUpDataAdapter.GetStringByObject(obj, column));
				}
				viewInfo.VisibleStrings.Add(info);
			}
		}
		#endregion
		#region ResizeThe
		protected virtual void ResizeThe(int index, int byUnits){ 
			if(byUnits == 0) return;
			// The last column cannot be dragged, since there must be a column to its right to give
			// or take the width.
			if(index < 0 || index > Table.Columns.Count - 2) return;
			LookUpColumnInfo info = sizeInfo.InfoBefore[index] as LookUpColumnInfo;
			LookUpColumnInfo column = Table.Columns[index];
			column.Width = info.Width + byUnits;
			// The following columns get the opposite change, so the total width of the columns
			// stays the same.
			ResizeColumns(index + 1, -byUnits);
		}
		#endregion
		#region PoorResize
		protected virtual void PoorResize(int fromIndex, int byUnits, bool after){ 
			LookUpColumnInfo info, column;
			int rest = byUnits;
			// negative is the sign of byUnits, and one unit at a time is moved to each column that
			// stays at or above MinColumnWidth.
			int negative = byUnits/Math.Abs(byUnits);
			for(int i = fromIndex; i < Table.Columns.Count && rest != 0; i++) { 
				column = Table.Columns[i];
				info = sizeInfo.InfoBefore[i] as LookUpColumnInfo;
				if(column.Width + negative >= MinColumnWidth) { 
					if(after) column.Width += negative;
					else column.Width = info.Width + negative;
					rest -= negative;
				}
			}
			// Units left over are handed out again from the start, but only if this pass moved
			// some; a pass that moves none stops the recursion.
			if(rest != 0 && rest != byUnits) PoorResize(fromIndex, rest, after);
		}
		#endregion
		#region ResizeColumns
		protected virtual void ResizeColumns(int fromIndex, int byUnits){ 
			if(byUnits == 0) return;
			if(fromIndex < 0 || fromIndex > Table.Columns.Count - 1) return;
			int count = Table.Columns.Count - fromIndex;
			// Each column gets the quotient and the remainder is handed out afterwards; byUnits 7
			// over 3 columns gives 2 each and rest 1.
			int quot = byUnits/count;
			int rest = byUnits - quot*count;
			LookUpColumnInfo info, column;
			int i;
			if(quot == 0) PoorResize(fromIndex, rest, false);
			else{ //there is enough space
				for(i = fromIndex; i < Table.Columns.Count; i++) {
					column = Table.Columns[i];
					info = sizeInfo.InfoBefore[i] as LookUpColumnInfo;
					if(info.Width + quot < MinColumnWidth){
						// A column that would drop below the minimum is clamped and the unapplied
						// part joins rest: quot -10 on width 8 sets 5 and adds -7.
						rest += quot + (info.Width - MinColumnWidth);
						column.Width = MinColumnWidth;
					}
					else column.Width = info.Width + quot;	
				}
				if(rest != 0){ 
					// A positive remainder larger than the column count is spread again; any other
					// remainder, negative ones included, goes out one unit at a time.
					if(rest > Table.Columns.Count - fromIndex) ResizeColumns(fromIndex, rest);
					else PoorResize(fromIndex, rest, true); 
				}
			}
			UpdateLeftSides();
			// Repaints from the column left of fromIndex to the right of the table, header
			// included.
			info = Table.Columns[Math.Max(0, fromIndex - 1)];
			Rectangle rect = new Rectangle(info.LeftSide, viewInfo.HeaderRect.Top, 
				viewInfo.TableRect.Right - info.LeftSide, 
				viewInfo.TableRect.Bottom - viewInfo.HeaderRect.Top);
			Invalidate(rect);
		}
		#endregion
		#region UpdateLeftSides
		protected virtual void UpdateLeftSides(){
			int nextPos = viewInfo.TableRect.Left;
			foreach(LookUpColumnInfo column in Table.Columns) { 
				column.LeftSide = nextPos;
				nextPos += column.Width;
			}
			// The last column stretches to the table's right edge, at least 5 pixels: table 0 to
			// 200 and widths 50, 60, 40 give left sides 0, 50, 110 and a last width of 90.
			if(Table.Columns.Count > 0 && !sizeInfo.FirstTime) { 
				LookUpColumnInfo last = Table.Columns[Table.Columns.Count - 1];
				last.Width = Math.Max(5, viewInfo.TableRect.Right - last.LeftSide);
			}
		}
		#endregion
		protected virtual void OnSelectedRowChanged(int absoluteIndex) { }
		internal void SetDrawBar(bool drawBar, int barPos) {
			viewInfo.DrawBar = drawBar;
			viewInfo.BarPosition = barPos;
			// Scrolls the bar into view: above the page it becomes the top row, below it the
			// bottom row; with 5 visible rows, top 0 and bar 7 the value becomes 3.
			if(vScrollBar.Visible && barPos > -1) { 
				if(viewInfo.BarPosition < TopVisibleRow) 
					vScrollBar.Value = viewInfo.BarPosition;
				if(viewInfo.BarPosition >= TopVisibleRow + Table.VisibleRowCount)
					vScrollBar.Value = Math.Min(viewInfo.BarPosition - Table.VisibleRowCount + 1, 
						Properties.RecordCount - Table.VisibleRowCount + 1); 
			}
		}
		private void SetBarVisible(int topRowIndex){ 
			if(!vScrollBar.Visible) return;
			// During client sizing the page is moved down by how far the bar lies below it, or
			// else moved back when it runs past the last record: top 4, 5 visible and 7 records
			// scroll back by 2.
			if(viewInfo.BarPosition >= topRowIndex + Table.VisibleRowCount){ 
				vScrollBar.Value += Math.Max(0, viewInfo.BarPosition - (topRowIndex + Table.VisibleRowCount - 1));
			} else if(topRowIndex + Table.VisibleRowCount > Properties.RecordCount){
				vScrollBar.Value -= (topRowIndex + Table.VisibleRowCount - Properties.RecordCount);
			}
		}
		protected int TopVisibleRow { get { return vScrollBar.Value; } }
		protected PersistentLookUpEdit Properties { 
			get { return editor.Properties as PersistentLookUpEdit; } 
		}
		bool IsNeededScrollBar { 
			// Also true while scrolled away from the top with more records than visible rows, so
			// the bar stays until the view is back at row 0.
			get { return viewInfo.TableRect.Height < Table.RowHeight*Properties.RecordCount || 
					 (vScrollBar.Value != 0 && Properties.RecordCount > Table.VisibleRowCount); } 
		}
		protected LookUpEdit Editor { get { return editor as LookUpEdit; } }
		internal TableInfo Table { get { return Editor.tableInfo; } }
		/// <summary>
		/// Same 5-pixel floor that UpdateLeftSides applies to the last column.
		/// </summary>
		protected int MinColumnWidth { get { return 5; } }
	}
	#endregion LookUpDecorator
}
