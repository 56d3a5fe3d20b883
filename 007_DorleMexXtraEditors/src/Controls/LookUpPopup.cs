/*
 * Implements the drop-down list of a lookup editor: a table of rows under column headers, with a
 * close button, a size grip and a vertical scroll bar. A left-button press is hit-tested and
 * stored in mouseDownInfo. Until the release, that stored hit decides whether moves resize the
 * popup, drag a column edge or drag the highlighted row, which auto-scrolls on a timer. Keys move
 * the bar or run an incremental search on the auto-search column. Committing (Enter or a row
 * click) writes the row's key value into the editor. Cancelling restores the value index captured
 * by ShowPopup. Both paths save popup size, row count and column widths back into Properties.
 */
#pragma warning disable 1591

using System;
using System.Drawing;
using System.Windows.Forms;
using System.Collections;
using DorleMex.Utils.Drawing;
using DorleMex.XtraEditors.Painters;
using DorleMex.XtraEditors.ViewInfo;
using DorleMex.XtraEditors.Controls;
using DorleMex.XtraEditors.Persistent;
using DorleMex.XtraEditors.Registrator;

namespace DorleMex.XtraEditors.Controls {
    internal class LookUpPopup : LookUpDecorator {
        /// <summary>
        /// Zones a client point can fall in; None is -1 so the others start at 0.
        /// </summary>
        protected enum LookUpHitTest { None = -1, SizeGrip, Close, Column, ColumnEdge, Row, TableArea };
        /// <summary>
        /// Button of the most recent press, kept because OnDoubleClick receives no button
        /// information.
        /// </summary>
        System.Windows.Forms.MouseButtons lastButton;
        /// <summary>
        /// Result of MouseHitTest: the zone, the tested point, and Index, which is a column index
        /// for Column and ColumnEdge, an absolute row index for Row, and -1 otherwise.
        /// </summary>
        protected struct MouseHitInfo {
            public LookUpHitTest hitTest;
            public Point hitPoint;
            public int Index;
            public MouseHitInfo(LookUpHitTest lht) {
                hitTest = lht;
                hitPoint = new Point();
                Index = -1;
            }
            public void Clear() {
                hitTest = LookUpHitTest.None;
                hitPoint = new Point();
                Index = -1;
            }
        };
        /// <summary>
        /// Zone currently under the pointer; cursor and close-button hover are updated only when a
        /// new hit differs from it.
        /// </summary>
        private LookUpHitTest mouseOwner;
        /// <summary>
        /// Hit taken at the last left-button press, kept until the release clears it; it selects
        /// the drag mode, IsSizingMode and whether Escape may close.
        /// </summary>
        private MouseHitInfo mouseDownInfo;
        /// <summary>
        /// Table.ValueIndex at the moment the popup was shown; OnExit returns the editor to this
        /// row when the popup is cancelled.
        /// </summary>
        internal int oldValueIndex;
        System.Windows.Forms.Timer scrollTimer;
        /// <summary>
        /// OnResize runs a first layout here; setting FirstTime afterwards makes the next resize
        /// apply the initial size, column stretch and scroll position.
        /// </summary>
        public LookUpPopup(PopupBase be) : base(be) { 
            OnResize(EventArgs.Empty); 
            sizeInfo.FirstTime = true;
        }
        /// <summary>
        /// The scroll bar and the timer that scrolls while a row drag is held outside the popup
        /// are wired up; nothing is under the mouse yet.
        /// </summary>
        protected override void InitializeComponent() {
            base.InitializeComponent();
            mouseOwner = LookUpHitTest.None;
            mouseDownInfo = new MouseHitInfo(LookUpHitTest.None);
            scrollTimer = new System.Windows.Forms.Timer();
            scrollTimer.Interval = 50;
            scrollTimer.Tick += new EventHandler(ScrollTimer_Tick);
            vScrollBar.Scroll += new ScrollEventHandler(OnScroll);
            vScrollBar.ValueChanged += new EventHandler(OnScrollValueChanged);
        }
        /// <summary>
        /// The scroll bar handlers added in InitializeComponent are detached only on an explicit
        /// dispose.
        /// </summary>
        protected override void Dispose(bool disposing) {
            base.Dispose(disposing);
            if(disposing) {
                vScrollBar.Scroll -= new ScrollEventHandler(OnScroll);
                vScrollBar.ValueChanged -= new EventHandler(OnScrollValueChanged);
            }
        }
        /// <summary>
        /// The current value index is captured before the popup opens so a cancel can restore it.
        /// </summary>
        public override void ShowPopup() {
            oldValueIndex = Table.ValueIndex;
            base.ShowPopup();
        }
        /// <summary>
        /// Any button is recorded for OnDoubleClick, but only the left button starts an action. A
        /// grip press opens a whole-popup sizing session (index -1), a column-edge press opens one
        /// for that column, and a row press moves the bar at once.
        /// </summary>
        protected override void OnMouseDown(MouseEventArgs e) {
            base.OnMouseDown (e);
            lastButton = e.Button;
            if((e.Button & System.Windows.Forms.MouseButtons.Left) == 0) return;
            mouseDownInfo = MouseHitTest(new Point(e.X, e.Y));
            switch(mouseDownInfo.hitTest) {
                case LookUpHitTest.SizeGrip:
                    BeginColumnSizing(-1);
                    break;
                case LookUpHitTest.Close:
                    viewInfo.ClosePushed = true;
                    Invalidate(viewInfo.CloseRect);
                    break;
                case LookUpHitTest.ColumnEdge:
                    BeginColumnSizing(mouseDownInfo.Index);
                    break;
                case LookUpHitTest.Row:
                    MoveBar(mouseDownInfo.Index);
                    break;
            }
        }
        /// <summary>
        /// A double click on a column edge fits that column to its content inside a complete
        /// begin/end sizing session.
        /// </summary>
        protected override void OnDoubleClick(EventArgs e) {
            base.OnDoubleClick (e);
            if(lastButton != System.Windows.Forms.MouseButtons.Left) return;
            MouseHitInfo info = MouseHitTest(PointToClient(Control.MousePosition));
            if(info.hitTest == LookUpHitTest.ColumnEdge) {
                BeginColumnSizing(info.Index);
                FitColumn(info.Index);
                EndColumnSizing();
            }
        }
        /// <summary>
        /// Behaviour follows the zone pressed, not the zone under the pointer. Grip dragging adds
        /// the pointer's travel since the press to the saved size: SizeBefore 200x150, press at
        /// (195,145), pointer at (215,160) gives 220x165 before GetCorrectSize. Row dragging
        /// follows the row under the pointer and starts the scroll timer when the scroll bar is
        /// shown, so holding the pointer above or below the popup keeps scrolling. Hover updates
        /// are skipped while sizing so the resize cursor stays.
        /// </summary>
        protected override void OnMouseMove(MouseEventArgs e) {
            base.OnMouseMove (e);
            Point p = new Point(e.X, e.Y);
            MouseHitInfo info = MouseHitTest(p);
            if(mouseDownInfo.hitTest == LookUpHitTest.SizeGrip) {
                Size newSize = new Size(sizeInfo.SizeBefore.Width + p.X - mouseDownInfo.hitPoint.X,
                    sizeInfo.SizeBefore.Height + p.Y - mouseDownInfo.hitPoint.Y);
                newSize = GetCorrectSize(newSize);
                if(Size != newSize) Size = newSize;
            }
            if(mouseDownInfo.hitTest == LookUpHitTest.Row) {
                if(info.hitTest == LookUpHitTest.Row) MoveBar(info.Index);
                if(vScrollBar.Visible) scrollTimer.Enabled = true;
            }
            if(mouseDownInfo.hitTest == LookUpHitTest.ColumnEdge) {
                ProcessColumnSizing(mouseDownInfo.Index, p.X);
            }
            if(mouseOwner != info.hitTest && !IsSizingMode) OnChangeMouseFocus(info.hitTest);
        }
        /// <summary>
        /// Each action completes only if the release lands on the zone that was pressed. The close
        /// button closes without applying when released over itself. A header click chooses a new
        /// auto-search column. A row drag stops the timer and commits the row under the pointer.
        /// Sizing sessions end, and the press record is cleared.
        /// </summary>
        protected override void OnMouseUp(MouseEventArgs e) {
            base.OnMouseUp(e);
            if((e.Button & System.Windows.Forms.MouseButtons.Left) == 0) return;
            Point p = new Point(e.X, e.Y);
            MouseHitInfo info = MouseHitTest(p);
            if(mouseDownInfo.hitTest == LookUpHitTest.Close) {
                viewInfo.ClosePushed = false;
                Invalidate(viewInfo.CloseRect);
                if(info.hitTest == mouseDownInfo.hitTest) { 
                    // Cleared by hand because the early return skips the Clear below.
                    mouseDownInfo.hitTest = LookUpHitTest.None;
                    RaiseCloseUp(false);
                    return;
                }
            }
            if(mouseDownInfo.hitTest == LookUpHitTest.Column &&
                mouseDownInfo.hitTest == info.hitTest && mouseDownInfo.Index == info.Index) {
                if(Table.SearchInfo.columnIndex != info.Index) {
                    InvalidateSelection();
                    Properties.AutoSearchColumnIndex = info.Index;
                    Invalidate(viewInfo.HeaderRect);
                }
            }
            if(mouseDownInfo.hitTest == LookUpHitTest.Row) {
                scrollTimer.Enabled = false;
                if(mouseDownInfo.hitTest == info.hitTest) {
                    OnEnterValue(info.Index, Table.DisplayColumnIndex);
                }
            }
            if(mouseDownInfo.hitTest == LookUpHitTest.SizeGrip) EndColumnSizing();
            if(mouseDownInfo.hitTest == LookUpHitTest.ColumnEdge) EndColumnSizing();
            mouseDownInfo.Clear();
            if(mouseOwner != info.hitTest) OnChangeMouseFocus(info.hitTest);
        }
        /// <summary>
        /// The cursor may enter over a special zone, so hover state is refreshed from the current
        /// position.
        /// </summary>
        protected override void OnMouseEnter(EventArgs e) {
            base.OnMouseEnter (e);
            Point p = PointToClient(System.Windows.Forms.Cursor.Position);
            MouseHitInfo info = MouseHitTest(p);
            if(mouseOwner != info.hitTest) OnChangeMouseFocus(info.hitTest);
        }
        /// <summary>
        /// While sizing, the hover state is kept so the resize cursor survives leaving the popup.
        /// </summary>
        protected override void OnMouseLeave(EventArgs e) {
            base.OnMouseLeave (e);
            if(!IsSizingMode) OnChangeMouseFocus(LookUpHitTest.None);
        }
        /// <summary>
        /// Each wheel event scrolls exactly one row whatever its Delta; a positive delta scrolls
        /// up.
        /// </summary>
        internal void PopupMouseWheel(MouseEventArgs e) {
            int cy = (e.Delta > 0) ? -1 : 1;
            ChangeVScrollBarValue(cy);
        }
        /// <summary>
        /// Fires every 50 ms during a row drag and scrolls one row toward the pointer when the
        /// pointer is above or below the popup.
        /// </summary>
        protected virtual void ScrollTimer_Tick(object sender, EventArgs e) {
            int direction = GetScrollDirection();
            if(direction == 0) return;
            ChangeVScrollBarValue(direction);
        }
        /// <summary>
        /// Clamps to 0..Maximum-LargeChange+1, the highest value a WinForms scroll bar reaches
        /// through its UI; with Maximum 99 and LargeChange 10 the top value is 90. Does nothing
        /// while the scroll bar is hidden.
        /// </summary>
        void ChangeVScrollBarValue(int cy) {
            if(vScrollBar.Visible) {
                int newVal = Math.Max(0, vScrollBar.Value + cy);
                newVal = Math.Min(newVal, vScrollBar.Maximum - vScrollBar.LargeChange + 1);
                vScrollBar.Value = newVal;
            }
        }
    
        /// <summary>
        /// Compares Control.MousePosition with Bounds. A point within the vertical span of Bounds
        /// gives 0 even when it lies left or right of the popup; below gives 1, above gives -1.
        /// </summary>
        int GetScrollDirection() {
            Point pt = Control.MousePosition;
            if(Bounds.Contains(pt)) return 0;
            if(pt.Y >= Bounds.Top && pt.Y <= Bounds.Bottom) return 0;
            if(pt.Y >= Bounds.Top) return 1;
            return -1;
        }
        /// <summary>
        /// Navigation keys become a row delta for SetBarPosition; Home and End pass the record
        /// count, which SetBarPosition clamps to the first or last row. Enter commits the bar row
        /// unless Ctrl or Shift is held. Escape cancels unless the grip is being dragged.
        /// Ctrl+Delete cancels. Any other key is left unhandled.
        /// </summary>
        protected override void OnKeyDown(KeyEventArgs e) {
            e.Handled = true;
            int cy = 0;
            switch(e.KeyCode) {
                case Keys.PageUp:
                    cy = -Table.VisibleRowCount;
                    break;
                case Keys.PageDown:
                    cy = Table.VisibleRowCount;
                    break;
                case Keys.Up:
                    cy = -1;
                    break;
                case Keys.Down:
                    cy = 1 ;
                    break;
                case Keys.Home:
                    cy = -Properties.RecordCount ;
                    break;
                case Keys.End:
                    cy = Properties.RecordCount;
                    break;
                case Keys.Enter:
                    if(!e.Control && !e.Shift) OnEnterValue(viewInfo.BarPosition, Table.DisplayColumnIndex);
                    return;
                case Keys.Escape:
                    if(mouseDownInfo.hitTest != LookUpHitTest.SizeGrip) RaiseCloseUp(false);
                    return;
                case Keys.Delete:
                    if(e.Control) RaiseCloseUp(false);
                    return;
                default:
                    e.Handled = false;
                    return;
            }
            SetBarPosition(cy);
        }
        /// <summary>
        /// Printable keys, Backspace, Ctrl+Enter and Shift+Enter feed IncrementalSearch; the
        /// selection is repainted only when a row matched.
        /// </summary>
        protected override void OnKeyPress(System.Windows.Forms.KeyPressEventArgs e) {
            e.Handled = IncrementalSearch(e);
            if(e.Handled) InvalidateSelection();
        }
        /// <summary>
        /// After the first-time flag is set, the first resize with a view sizes the popup from
        /// Properties. DropDownRows above the record count is cut to that count, but not below 3.
        /// For example, 7 requested rows and 2 records give 3 rows. Each row beyond three adds
        /// RowHeight to MinSize.Height, so 10 rows at height 16 add 112. The columns are then
        /// widened by the gap between the last column's right edge and the table's right edge.
        /// Finally the current value is scrolled into view.
        /// </summary>
        protected override void OnResize(EventArgs e) {
            if(viewInfo != null) {
                LayoutChanged();
                if(sizeInfo.FirstTime) {
                    sizeInfo.FirstTime = false;
                    
                    if(Properties.DropDownRows > Properties.RecordCount) 
                        Properties.DropDownRows = Math.Max(Properties.RecordCount, 3);

                    Size = new Size(Properties.PopupWidth, viewInfo.MinSize.Height +
                            (Properties.DropDownRows - 3) * Table.RowHeight);
                    
                    UpdateLeftSides();
                    if(Table.Columns.Count != 0 && !sizeInfo.IsClientSizing) {
                        LookUpColumnInfo ci = Table.Columns[Table.Columns.Count - 1];
                        BeginColumnSizing(-1);
                        ResizeColumns(0, viewInfo.TableRect.Right - ci.LeftSide - ci.Width);
                        EndColumnSizing();
                    }
                    vScrollBar.Value = MakeBarVisible();
                    Invalidate();                
                }
            }
            base.OnResize(e);
        }
        internal void UpdateView() {
            LayoutChanged();
        }

        /// <summary>
        /// No shadow is drawn while the popup is being resized with the grip.
        /// </summary>
        protected override bool CanShowShadow { 
            get { 
                if(sizeInfo != null && sizeInfo.IsClientSizing) return false;
                return base.CanShowShadow;
            }
        }
        /// <summary>
        /// Puts the bar on the current value and returns a scroll value that shows it. With
        /// LargeChange 10 and Maximum 99, index 5 gives 0, index 95 gives 90 (the last page) and
        /// index 40 gives 40 (the row at the top). The result is 0 when the scroll bar is hidden.
        /// </summary>
        int MakeBarVisible() {
            viewInfo.BarPosition = Table.ValueIndex;
            int barValue = Table.ValueIndex;
            if(vScrollBar.Visible) {
                if(barValue < vScrollBar.LargeChange) barValue = 0;
                else if(barValue > vScrollBar.Maximum - vScrollBar.LargeChange) 
                    barValue = vScrollBar.Maximum - vScrollBar.LargeChange + 1;
            }
            else barValue = 0;
            return barValue;
        }
        /// <summary>
        /// The measured width is applied only if the column's new right edge still leaves 5 pixels
        /// for each column after it inside the table; the width difference is passed to ResizeThe.
        /// </summary>
        void FitColumn(int i) {
            LookUpColumnInfo info = Table.Columns[i];
            Graphics graphics = CreateGraphics();
            int correctWidth = Editor.Properties.MeasureColumn(graphics, info, i);
            graphics.Dispose();
            if(info.LeftSide + correctWidth < viewInfo.TableRect.Right - (Table.Columns.Count - i - 1) * 5) {
                ResizeThe(i, correctWidth - info.Width);
            }
        }
        /// <summary>
        /// When scrolled back to the top, the scroll bar is shown only if all rows do not fit the
        /// table height; hiding it triggers a new layout.
        /// </summary>
        protected virtual void OnScroll(object sender, ScrollEventArgs e) {
            RefreshParentsTitle();
            if(e.NewValue == 0) {
                vScrollBar.Visible = viewInfo.TableRect.Height < Table.RowHeight * Properties.RecordCount;
                if(!vScrollBar.Visible) LayoutChanged();
            }
        }
        /// <summary>
        /// The visible-row strings are rebuilt for the new top row before the table is repainted.
        /// </summary>
        protected virtual void OnScrollValueChanged(object sender, EventArgs e) {
            RecalcVisibleStringsInfo(TopVisibleRow);
            Invalidate(viewInfo.TableRect);
        }
        /// <summary>
        /// Clamps the bar to 0..RecordCount-1. Above the view, the scroll bar jumps so the bar
        /// becomes the top row. Below the view, it scrolls just far enough to make the bar the last
        /// visible row: Value 10, LargeChange 8 and bar 20 give Value 13, showing rows 13 to 20.
        /// Inside the view, the old position is restored and MoveBar repaints only the two affected
        /// rows and reports the change itself, hence the early return.
        /// </summary>
        protected virtual void SetBarPosition(int cy) {
            if(Properties.RecordCount == 0) return;
            int prevPosition = viewInfo.BarPosition;
            viewInfo.BarPosition = Math.Max(0, 
                Math.Min(Properties.RecordCount - 1, viewInfo.BarPosition + cy));
            if(viewInfo.BarPosition < vScrollBar.Value) {
                vScrollBar.Value = viewInfo.BarPosition;
            }
            else if(viewInfo.BarPosition >= vScrollBar.Value + vScrollBar.LargeChange) {
                vScrollBar.Value += viewInfo.BarPosition - 
                    (vScrollBar.Value + vScrollBar.LargeChange) + 1;
            }
            else if(prevPosition != viewInfo.BarPosition) {
                int rectCy = viewInfo.BarPosition - prevPosition;
                viewInfo.BarPosition = prevPosition;
                MoveBar(prevPosition + rectCy);
                return;
            }
            OnSelectedRowChanged(viewInfo.BarPosition);
        }
        /// <summary>
        /// Rows are drawn relative to the scroll value, so the old and new bar rectangles are
        /// computed from index minus scroll value and both are invalidated.
        /// </summary>
        protected virtual void MoveBar(int absoluteIndex) {
            if(absoluteIndex == viewInfo.BarPosition) return;
            viewInfo.DrawBar = true;
            int value = vScrollBar.Visible ? vScrollBar.Value : 0;
            Rectangle rc = GetBarRectByIndex(viewInfo.BarPosition - value);
            viewInfo.BarPosition = absoluteIndex;
            Invalidate(rc);
            rc = GetBarRectByIndex(viewInfo.BarPosition - value);
            Invalidate(rc);
            OnSelectedRowChanged(absoluteIndex);
        }
        /// <summary>
        /// Index -1 starts a whole-popup resize and saves the client size and selected row;
        /// otherwise the column's width is saved. Copies of every column's caption, width and left
        /// side are kept in InfoBefore.
        /// </summary>
        protected virtual void BeginColumnSizing(int columnIndex) {
            sizeInfo.SizedColumnIndex = columnIndex;
            if(columnIndex < 0) {
                sizeInfo.SizeBefore = ClientSize;
                sizeInfo.SelectedRow = TopVisibleRow + viewInfo.BarPosition;
                sizeInfo.IsClientSizing = true;
            }
            else sizeInfo.SizeBefore.Width = Table.Columns[columnIndex].Width;
            sizeInfo.WidthBefore = viewInfo.TableRect.Width;
            sizeInfo.InfoBefore.Clear();
            LookUpColumnInfo newInfo;
            foreach(LookUpColumnInfo ci in Table.Columns) {
                newInfo = new LookUpColumnInfo();
                newInfo.Caption = ci.Caption;
                newInfo.Width = ci.Width;
                newInfo.LeftSide = ci.LeftSide;
                sizeInfo.InfoBefore.Add(newInfo);
            }
        }
        /// <summary>
        /// The pointer is kept between the column's left side plus MinColumnWidth and a right limit
        /// reserving MinColumnWidth for each column to the right. For example, table right 300,
        /// three columns, sizing column 0 and MinColumnWidth 20 give a limit of 260. The delta is
        /// measured from the press point.
        /// </summary>
        protected virtual void ProcessColumnSizing(int columnIndex, int pt_X) {
            LookUpColumnInfo ci = Table.Columns[columnIndex];
            int rightEdge = viewInfo.TableRect.Right - 
                (Table.Columns.Count - mouseDownInfo.Index - 1) * MinColumnWidth;
            if(pt_X < ci.LeftSide + MinColumnWidth) pt_X = ci.LeftSide + MinColumnWidth;
            if(pt_X > rightEdge) pt_X = rightEdge;
            int deltaX = 0;
            if(pt_X >= ci.LeftSide + MinColumnWidth && pt_X <= rightEdge)
                deltaX = pt_X - mouseDownInfo.hitPoint.X;
            ResizeThe(mouseDownInfo.Index, deltaX);
        }
        /// <summary>
        /// Ends a sizing session and rebuilds the shadows for the new popup size.
        /// </summary>
        protected virtual void EndColumnSizing() {
            sizeInfo.Clear();
            DestroyShadows();
            UpdateShadows();
        }
        /// <summary>
        /// Zones are tested in priority order: grip, close button, header, table. In the header, cx
        /// is the running right edge of column i. A point in (cx-1, cx+2] is that column's edge,
        /// and a point left of it is the column. With a single column, rightOffset stays -1, so the
        /// loop does not run and the header yields no column hit. In the table, the row is the
        /// pixel offset divided by RowHeight, plus the top visible row.
        /// </summary>
        protected virtual MouseHitInfo MouseHitTest(Point pt) {
            MouseHitInfo result = new MouseHitInfo(LookUpHitTest.None);
            result.hitPoint = pt;
            if(viewInfo.SizeGripRect.Contains(pt)) {
                result.hitTest = LookUpHitTest.SizeGrip;
                return result;
            }
            if(viewInfo.CloseRect.Contains(pt)) {
               result.hitTest = LookUpHitTest.Close;
               return result;
            }
            if(viewInfo.HeaderRect.Contains(pt) && Table.Columns.Count > 0) {
                LookUpColumnInfo info = Table.Columns[0];
                int cx = viewInfo.HeaderRect.Left + info.Width;
                int i = 0;
                int rightOffset = -1;
                if(Table.Columns.Count > 1) {
                    info = Table.Columns[Table.Columns.Count - 1];
                    rightOffset = info.LeftSide + info.Width;
                }
                while(cx <= rightOffset) {
                    if(IntInRange(pt.X, cx - 1, cx + 2)) {
                        result.hitTest = LookUpHitTest.ColumnEdge;
                        result.Index = i;
                        return result;
                    }
                    if(pt.X < cx - 1) {
                        result.hitTest = LookUpHitTest.Column;
                        result.Index = i;
                        return result;
                    }
                    info = Table.Columns[++i];
                    // A null column ends the scan with a hit on the preceding column.
                    if(info == null) {
                        result.hitTest = LookUpHitTest.Column;
                        result.Index = i - 1;
                        return result;
                    }
                    cx += info.Width;
                }
            }
            if(viewInfo.TableRect.Contains(pt)) {
                int cy = (pt.Y - viewInfo.TableRect.Top) / Table.RowHeight;
                // Space below the last record is reported as TableArea, not as a row.
                if(cy >= Properties.RecordCount) {
                    result.hitTest = LookUpHitTest.TableArea;
                    return result;
                }
                result.hitTest = LookUpHitTest.Row;
                result.Index = cy + TopVisibleRow;
                return result;
            }
            return result;
        }

        /// <summary>
        /// Indexes outside the records are ignored. Otherwise the search text is reset and the
        /// row's key value is written into the editor. oldValueIndex is saved and restored around
        /// that assignment so the cancel target stays the value from when the popup opened.
        /// </summary>
        protected override void OnSelectedRowChanged(int absoluteIndex) {
            if(absoluteIndex < 0 || absoluteIndex >= Properties.RecordCount) 
                return;
            Table.SearchInfo.searchValue = string.Empty;
            Editor.valueFound = true;
            int old = oldValueIndex;
            Editor.EditValueCore = LookUpDataAdapter.GetValueByIndex(Properties, 
                Properties.LookUpData.KeyField, absoluteIndex);
            oldValueIndex = old;
            Editor.SelectionLength = 0;
        }

        /// <summary>
        /// Shows SizeNWSE over the grip and SizeWE over a column edge, and returns to the arrow on
        /// leaving them; leaving the grip keeps its cursor while sizing. Re-entering the close
        /// button while the press began on it shows it pushed again.
        /// </summary>
        void OnChangeMouseFocus(LookUpHitTest newFocus) {
            if(newFocus == LookUpHitTest.SizeGrip) Cursor = System.Windows.Forms.Cursors.SizeNWSE;
            else if(mouseOwner == LookUpHitTest.SizeGrip && !IsSizingMode)
                Cursor = System.Windows.Forms.Cursors.Arrow;
            if(newFocus == LookUpHitTest.ColumnEdge) Cursor = System.Windows.Forms.Cursors.SizeWE;
            else if(mouseOwner == LookUpHitTest.ColumnEdge) Cursor = System.Windows.Forms.Cursors.Arrow;
            if(newFocus == LookUpHitTest.Close) {
                CloseFocused = true;
                viewInfo.ClosePushed = mouseDownInfo.hitTest == LookUpHitTest.Close;
            }
            else if(mouseOwner == LookUpHitTest.Close) {
                CloseFocused = false;
            }
            mouseOwner = newFocus;
        }
        /// <summary>
        /// Writes the hover flag to the view info and repaints only the close button.
        /// </summary>
        private bool CloseFocused {
            get { return viewInfo.CloseFocused; }
            set {
                viewInfo.CloseFocused = value;
                Invalidate(viewInfo.CloseRect);
            }
        }

        /// <summary>
        /// Left bound excluded, right bound included.
        /// </summary>
        bool IntInRange(int x, int left, int right) {
            return (x > left && x <= right);
        }
        private bool IsSizingMode {
            get { 
                return (mouseDownInfo.hitTest == LookUpHitTest.SizeGrip || 
                    mouseDownInfo.hitTest == LookUpHitTest.ColumnEdge);
            }
        }

        /// <summary>
        /// Returns false without a valid search column. Backspace drops the last character, and an
        /// empty text then matches row 0. Ctrl+Enter (LineFeed) looks for the next match after the
        /// bar. Shift+Enter looks backward from the row before it; at row 0 the start equals the
        /// end, so nothing is scanned. Plain Enter rescans from row 0. Any other character is
        /// appended, so "ab" plus 'c' searches "abc" from row 0. The first match moves the bar and
        /// stores the text; with no match, the previous text is kept.
        /// </summary>
        protected virtual bool IncrementalSearch(KeyPressEventArgs e) {
            if(Table.SearchInfo.columnIndex < 0 ||
               Table.SearchInfo.columnIndex > Table.Columns.Count - 1)
                return false;
            string oldSearch = Table.SearchInfo.searchValue;

            int startPosition = 0;
            int endPosition = Properties.RecordCount;
            int step = 1;

            switch(e.KeyChar) {
                case (char)(int)Keys.Back:
                    if(oldSearch.Length > 0)
                            oldSearch = Table.SearchInfo.searchValue.Substring(0,
                                            Table.SearchInfo.searchValue.Length - 1);
                    break;
                case (char)(int)Keys.LineFeed:
                    if((ModifierKeys & Keys.Control) != 0) {
                        startPosition = viewInfo.BarPosition + 1;
                        endPosition = Properties.RecordCount;
                        step = 1;
                    }
                    if(oldSearch.Length == 0) return false;
                    break;
                case (char)(int)Keys.Return:
                    if((ModifierKeys & Keys.Shift) != 0) {
                        startPosition = viewInfo.BarPosition - 1;
                        endPosition = -1;
                        step = -1;
                    }
                    if(oldSearch.Length == 0) return false;
                    break;
                default:
                    oldSearch += e.KeyChar;
                    break;
            }
            if(!Properties.CaseSensitiveSearch) oldSearch = oldSearch.ToLower();
            LookUpColumnInfo info = Table.Columns[Table.SearchInfo.columnIndex];
            for(int i = startPosition; i != endPosition; i += step) {
                object val = LookUpDataAdapter.GetValueByIndex(Properties, info.FieldName, i);
                string strVal = LookUpDataAdapter.GetStringByObject(val, info);
                if(strVal.Length < oldSearch.Length) continue;
                // Without case sensitivity, the search text is already lower case and the row text
                // is lowered only when it does not already match.
                if(!Properties.CaseSensitiveSearch && !strVal.StartsWith(oldSearch)) strVal = strVal.ToLower();
                if(strVal.StartsWith(oldSearch)) {
                    SetBarPosition(i - viewInfo.BarPosition);
                    Table.SearchInfo.searchValue = oldSearch;
                    return true;
                }
            }
            return false;
        }
        /// <summary>
        /// With no data source or a row out of range, the value is reverted and the popup stays
        /// open. Otherwise the row's key value is written to the editor. The editor's text is
        /// refreshed from the display text if the value had not been found. The options are then
        /// saved and the popup closes with apply set.
        /// </summary>
        protected virtual void OnEnterValue(int rowIndex, int cellIndex) {
            IList list = Properties.DataSource;
            if(list == null || rowIndex < 0 || rowIndex >= list.Count) { OnExit(); return; }
            editor.EditValueCore = LookUpDataAdapter.GetValueByIndex(Properties,
                Properties.LookUpData.KeyField, rowIndex);
            LookUpEdit le = editor as LookUpEdit;
            if(!le.valueFound) {
                le.valueFound = true;
                le.Text = le.Properties.GetDisplayText(editor.EditValue);
                viewInfo.DrawBar = true;
            }
            Table.ValueIndex = viewInfo.BarPosition;
            SavePopupOptions();
            RaiseCloseUp(true);
        }
        /// <summary>
        /// The key value, visible row count, popup width and each column width are written back to
        /// Properties inside an update block. The last column also gets the scroll bar width, if
        /// shown, plus two border widths. The properties are marked user-modified even when a step
        /// throws.
        /// </summary>
        protected virtual void SavePopupOptions() {
            Properties.BeginUpdate();
            try {
                Properties.LookUpData.KeyValue = editor.EditValue;
                Properties.DropDownRows = Table.VisibleRowCount;
                Properties.PopupWidth = ClientSize.Width;
                for(int i = 0; i < Table.Columns.Count; i ++ ) {
                    LookUpColumnInfo tableColInfo = Table.Columns[i];
                    LookUpColumnInfo propertiesInfo = 
                        Properties.LookUpData.ListFields[tableColInfo.FieldName];
                    propertiesInfo.Width = tableColInfo.Width;
                    if(i == Table.Columns.Count - 1)
                        propertiesInfo.Width += (vScrollBar.Visible ? vScrollBar.Width : 0) +
                            2 * BorderWidth;
                }
            }
            finally {
                Properties._wasUserModified = true;
                Properties.CancelUpdate();
            }
        }
        /// <summary>
        /// The editor goes back to the row captured by ShowPopup, or to DBNull when that index is
        /// out of range or there is no data source; the popup options are saved on this path too.
        /// </summary>
        protected virtual void OnExit() {
            if(viewInfo == null) return;
            IList list = Properties.DataSource;
            if(list == null || oldValueIndex < 0 || oldValueIndex >= list.Count) {
                editor.EditValueCore = DBNull.Value;
            }
            else {
                editor.EditValueCore = LookUpDataAdapter.GetValueByIndex(Properties,
                    Properties.LookUpData.KeyField, oldValueIndex);
                Properties.LookUpData.KeyValue = editor.EditValue;
            }
            Table.ValueIndex = oldValueIndex;
            SavePopupOptions();
        }
        /// <summary>
        /// A close without apply reverts the value first; the scroll timer is stopped on every
        /// close.
        /// </summary>
        public override void RaiseCloseUp(bool apply) {
            if(!apply) OnExit();
            if(scrollTimer != null)
                scrollTimer.Enabled = false;
            base.RaiseCloseUp(apply);
        }

        internal bool IsClientSizing { get { return sizeInfo.IsClientSizing; } }
    }
}
#pragma warning restore 1591
