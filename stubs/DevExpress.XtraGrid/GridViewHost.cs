// Stand-in for the outside grid library DevExpress.XtraGrid (not available): draws a GridView on
// a WinForms DataGridView in virtual mode (cells, group rows, master-row buttons, previews, the
// footer with the summaries and the auto filter row), hosts the DorleMex editor of the cell being
// edited, and hands the user's clicks and keys back to the view.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Base;
using DevExpress.XtraGrid.Views.Grid.ViewInfo;
using DorleMex.Utils;
using DorleMex.XtraEditors;
using DorleMex.XtraEditors.Repository;

namespace DevExpress.XtraGrid.Views.Grid {
	internal class GridViewHost {
		const int GroupIndent = 16;

		readonly GridView view;
		readonly Panel panel;
		readonly HostGrid grid;
		readonly FooterPanel footer;
		readonly Panel filterRow;
		readonly List<GridColumn> shownColumns = new List<GridColumn>();
		readonly Dictionary<GridColumn, TextBox> filterBoxes = new Dictionary<GridColumn, TextBox>();
		bool syncing, inCellChange, refreshPosted, focusPosted;
		int paintDepth, userInput;
		bool clickOnFocusedCell;
		int topRow = -1;
		BaseEdit editor;
		string searchText = "";
		DateTime searchTime;

		internal GridViewHost(GridView view) {
			this.view = view;
			panel = new Panel();
			grid = new HostGrid(this);
			footer = new FooterPanel(this);
			filterRow = new Panel();
			filterRow.Dock = DockStyle.Top;
			filterRow.Height = 22;
			filterRow.Visible = false;
			grid.Dock = DockStyle.Fill;
			panel.Controls.Add(grid);
			panel.Controls.Add(filterRow);
			panel.Controls.Add(footer);

			grid.VirtualMode = true;
			grid.ReadOnly = true;
			grid.AllowUserToAddRows = false;
			grid.AllowUserToDeleteRows = false;
			grid.AllowUserToOrderColumns = false;
			grid.MultiSelect = false;
			grid.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
			grid.EditMode = DataGridViewEditMode.EditProgrammatically;
			grid.AutoGenerateColumns = false;
			grid.BorderStyle = BorderStyle.None;
			grid.BackgroundColor = SystemColors.Window;
			grid.StandardTab = true;
			grid.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing;

			grid.CellValueNeeded += OnCellValueNeeded;
			grid.CellFormatting += OnCellFormatting;
			grid.CellPainting += OnCellPainting;
			grid.RowPostPaint += OnRowPostPaint;
			grid.CurrentCellChanged += OnCurrentCellChanged;
			grid.CellMouseDown += OnCellMouseDown;
			grid.CellClick += OnCellClick;
			grid.MouseDown += OnMouseDown;
			grid.MouseUp += OnMouseUp;
			grid.DoubleClick += OnDoubleClick;
			grid.KeyDown += (s, e) => view.RaiseKeyDown(e);
			grid.KeyPress += OnKeyPress;
			grid.ColumnHeaderMouseClick += OnColumnHeaderMouseClick;
			grid.ColumnWidthChanged += OnColumnWidthChanged;
			grid.Scroll += OnScroll;
			grid.Enter += (s, e) => { if(view.GridControl != null) view.GridControl.OnViewEntered(view); };
			grid.Resize += (s, e) => { if(editor != null) view.CloseEditor(); RefillColumns(); ArrangeFilterBoxes(); };
			SyncLayout();
		}

		internal Control Panel { get { return panel; } }
		internal bool InPaint { get { return paintDepth > 0; } }
		internal Font Font { get { return grid.Font; } }
		internal DataGridView Grid { get { return grid; } }

		internal void DisposePanel() {
			if(panel.Parent != null) panel.Parent.Controls.Remove(panel);
			panel.Dispose();
		}

		#region Layout
		internal void SyncLayout() {
			grid.RowHeadersVisible = view.HasView(ViewOptionsFlags.ShowIndicator) || view.HasDetailLevels;
			grid.RowHeadersWidth = view.IndicatorWidth > 3 ? view.IndicatorWidth : 24;
			bool horz = view.HasView(ViewOptionsFlags.ShowHorzLines), vert = view.HasView(GridView.VertLinesFlag);
			grid.CellBorderStyle = horz && vert ? DataGridViewCellBorderStyle.Single
				: horz ? DataGridViewCellBorderStyle.SingleHorizontal
				: vert ? DataGridViewCellBorderStyle.SingleVertical : DataGridViewCellBorderStyle.None;
			grid.AllowUserToResizeRows = view.HasBehavior(BehaviorOptionsFlags.AllowRowSizing);
			grid.ScrollBars = view.HorzScrollVisibility == ScrollVisibility.Never ? ScrollBars.Vertical : ScrollBars.Both;
			bool autoHeight = view.HasView(GridView.RowAutoHeightFlag);
			grid.DefaultCellStyle.WrapMode = autoHeight ? DataGridViewTriState.True : DataGridViewTriState.NotSet;
			footer.Visible = view.HasFooter;
			footer.Height = grid.Font.Height + 10;
			filterRow.Visible = view.HasView(ViewOptionsFlags.ShowAutoFilterRow);
			SyncColumns();
			grid.AutoSizeColumnsMode = view.HasView(ViewOptionsFlags.ColumnAutoWidth) ? DataGridViewAutoSizeColumnsMode.Fill : DataGridViewAutoSizeColumnsMode.None;
			SyncRows();
		}

		/// <summary>Shares the width out again among the columns of a view whose columns fill it.</summary>
		void RefillColumns() {
			if(grid.AutoSizeColumnsMode != DataGridViewAutoSizeColumnsMode.Fill || grid.Width <= 0) return;
			grid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None;
			grid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
		}

		/// <summary>One DataGridView column for each shown column, in VisibleIndex order; grouped columns are left out.</summary>
		internal void SyncColumns() {
			List<GridColumn> wanted = new List<GridColumn>();
			foreach(GridColumn c in view.Columns.Shown) if(c.GroupIndex < 0) wanted.Add(c);
			syncing = true;
			try {
				bool same = wanted.Count == shownColumns.Count;
				for(int i = 0; same && i < wanted.Count; i++) same = wanted[i] == shownColumns[i];
				if(!same) {
					if(editor != null) view.HideEditor();
					grid.RowCount = 0;
					grid.Columns.Clear();
					shownColumns.Clear();
					foreach(GridColumn c in wanted) {
						DataGridViewTextBoxColumn dc = new DataGridViewTextBoxColumn();
						dc.Name = c.FieldName;
						dc.SortMode = DataGridViewColumnSortMode.Programmatic;
						dc.Tag = c;
						grid.Columns.Add(dc);
						shownColumns.Add(c);
					}
				}
				for(int i = 0; i < shownColumns.Count; i++) {
					GridColumn c = shownColumns[i];
					DataGridViewColumn dc = grid.Columns[i];
					dc.HeaderText = c.Caption;
					// columns that fill the view share its width by their Width; the others take it as it is
					bool fill = view.HasView(ViewOptionsFlags.ColumnAutoWidth);
					dc.AutoSizeMode = fill ? DataGridViewAutoSizeColumnMode.Fill : DataGridViewAutoSizeColumnMode.None;
					dc.FillWeight = Math.Max(1, c.Width);
					if(!fill && dc.Width != c.Width) dc.Width = c.Width;
					dc.HeaderCell.SortGlyphDirection = c.SortOrder == ColumnSortOrder.Ascending ? SortOrder.Ascending
						: c.SortOrder == ColumnSortOrder.Descending ? SortOrder.Descending : SortOrder.None;
				}
			} finally {
				syncing = false;
			}
			BuildFilterBoxes();
			grid.Invalidate();
		}

		/// <summary>Sets the row count and the row heights from the view, then shows the focus.</summary>
		internal void SyncRows() {
			if(editor != null) view.HideEditor();
			syncing = true;
			try {
				int n = grid.ColumnCount == 0 ? 0 : view.VisualRowCount;
				if(grid.RowCount != n) {
					grid.RowCount = 0;
					grid.RowCount = n;
				}
				bool preview = view.HasView(ViewOptionsFlags.ShowPreview) && view.PreviewFieldName.Length > 0;
				int baseHeight = grid.RowTemplate.Height;
				if(view.HasView(GridView.RowAutoHeightFlag)) {
					grid.AutoResizeRows(DataGridViewAutoSizeRowsMode.AllCells);
				} else if(preview || view.HasCalcRowHeight) {
					for(int i = 0; i < n; i++) {
						GridView.VisualRow vr = view.VisualAt(i);
						int h = baseHeight;
						if(vr.Group == null) {
							if(preview) h += grid.Font.Height + 2;
							// the handler deals in the height of the row's text; a DataGridView cell shows its text only with the frame of its template row around it
							int frame = baseHeight - grid.Font.Height;
							h = view.RaiseCalcRowHeight(vr.Handle, h - frame) + frame;
						}
						if(grid.Rows[i].Height != h) grid.Rows[i].Height = Math.Max(h, 2);
					}
				}
			} finally {
				syncing = false;
			}
			ShowFocus();
			footer.Invalidate();
			grid.Invalidate();
		}

		internal void Invalidate() {
			grid.Invalidate();
			footer.Invalidate();
		}

		internal void InvalidateRow(int handle) {
			int vi = view.VisualIndexOf(handle);
			if(vi >= 0 && vi < grid.RowCount) grid.InvalidateRow(vi);
			footer.Invalidate();
		}

		internal void ClearSelection() { grid.ClearSelection(); }

		/// <summary>Rebuilds the view's rows soon after a change of its list.</summary>
		internal void ScheduleRefresh() {
			if(refreshPosted || !panel.IsHandleCreated) return;
			refreshPosted = true;
			panel.BeginInvoke((MethodInvoker)delegate {
				refreshPosted = false;
				view.EnsureRows();
			});
		}

		/// <summary>Puts the DataGridView's current cell on the view's focused row and column.</summary>
		internal void ShowFocus() {
			if(syncing) return;
			if(inCellChange) {
				if(focusPosted || !panel.IsHandleCreated) return;
				focusPosted = true;
				panel.BeginInvoke((MethodInvoker)delegate { focusPosted = false; ShowFocus(); });
				return;
			}
			int vi = view.VisualIndexOf(view.FocusedRowHandleCore);
			int ci = view.FocusedColumn != null ? shownColumns.IndexOf(view.FocusedColumn) : -1;
			if(ci < 0) ci = grid.CurrentCell != null ? grid.CurrentCell.ColumnIndex : 0;
			syncing = true;
			try {
				if(vi < 0 || vi >= grid.RowCount || grid.ColumnCount == 0) {
					if(grid.CurrentCell != null) grid.CurrentCell = null;
				} else if(grid.CurrentCell == null || grid.CurrentCell.RowIndex != vi || grid.CurrentCell.ColumnIndex != ci) {
					grid.CurrentCell = grid[Math.Min(ci, grid.ColumnCount - 1), vi];
				}
			} catch(InvalidOperationException) {
			} finally {
				syncing = false;
			}
			grid.Invalidate();
		}
		#endregion

		#region Cells
		GridColumn ColumnAt(int index) { return index >= 0 && index < shownColumns.Count ? shownColumns[index] : null; }

		void OnCellValueNeeded(object sender, DataGridViewCellValueEventArgs e) {
			GridView.VisualRow vr = view.VisualAt(e.RowIndex);
			GridColumn col = ColumnAt(e.ColumnIndex);
			e.Value = "";
			if(vr == null || vr.Group != null || col == null) return;
			try { e.Value = view.GetRowCellDisplayText(vr.Handle, col); } catch(Exception) { }
		}

		void OnCellFormatting(object sender, DataGridViewCellFormattingEventArgs e) {
			GridView.VisualRow vr = view.VisualAt(e.RowIndex);
			GridColumn col = ColumnAt(e.ColumnIndex);
			if(vr == null || col == null) return;
			DataGridViewCellStyle cs = e.CellStyle;
			if(vr.Group != null) {
				StyleUtil.Apply(view.ViewStyles["GroupRow"], cs);
				return;
			}
			StyleUtil.Apply(view.ViewStyles["Row"], cs);
			if(view.HasView(ViewOptionsFlags.EnableAppearanceOddRow) && vr.Handle % 2 == 1) StyleUtil.Apply(view.ViewStyles["OddRow"], cs);
			RepositoryItem cellEdit = view.GetCellEdit(vr.Handle, col);
			string listText;
			bool showsNumber = GridView.IsNumeric(col.ColumnType) && (cellEdit == null || !EditorBridge.TryGetListText(cellEdit, null, out listText));
			cs.Alignment = showsNumber ? DataGridViewContentAlignment.MiddleRight : DataGridViewContentAlignment.MiddleLeft;
			if(view.HasView(ViewOptionsFlags.ShowPreview) && view.PreviewFieldName.Length > 0)
				cs.Alignment = cs.Alignment == DataGridViewContentAlignment.MiddleRight ? DataGridViewContentAlignment.TopRight : DataGridViewContentAlignment.TopLeft;
			try {
				StyleUtil.Apply(col.Style, cs);
				foreach(StyleFormatCondition fc in view.FormatConditions) {
					if(fc.Column == null || (!fc.ApplyToRow && fc.Column != col)) continue;
					if(!fc.Matches(view.GetRowCellValue(vr.Handle, fc.Column))) continue;
					StyleUtil.Apply(fc.Style ?? (view.GridControl != null ? view.GridControl.Styles[fc.StyleName] : null), cs);
				}
				StyleUtil.Apply(view.RaiseRowCellStyle(vr.Handle, col), cs);
			} catch(Exception) { }
			// the focused row is drawn with FocusedRow, its focused cell with FocusedCell
			cs.SelectionBackColor = cs.BackColor;
			cs.SelectionForeColor = cs.ForeColor;
			DataGridViewCellStyle sel = new DataGridViewCellStyle { BackColor = cs.BackColor, ForeColor = cs.ForeColor };
			StyleUtil.Apply(view.ViewStyles["FocusedRow"], sel);
			if(col == view.FocusedColumn || (view.FocusedColumn == null && e.ColumnIndex == 0)) StyleUtil.Apply(view.ViewStyles["FocusedCell"], sel);
			cs.SelectionBackColor = sel.BackColor;
			cs.SelectionForeColor = sel.ForeColor;
		}

		void OnCellPainting(object sender, DataGridViewCellPaintingEventArgs e) {
			if(e.RowIndex == -1) {
				GridColumn hc = ColumnAt(e.ColumnIndex);
				if(hc == null || !view.HasCustomDrawColumnHeader || view.HasBehavior(GridView.DefaultHeaderPaintFlag)) return;
				ColumnHeaderCustomDrawEventArgs he = new ColumnHeaderCustomDrawEventArgs(e.Graphics, e.CellBounds, hc, HeaderStyle());
				view.RaiseCustomDrawColumnHeader(he);
				e.Handled = he.Handled;
				return;
			}
			if(e.ColumnIndex < 0 || e.RowIndex < 0) return;
			GridView.VisualRow vr = view.VisualAt(e.RowIndex);
			GridColumn col = ColumnAt(e.ColumnIndex);
			if(vr == null || col == null) return;
			if(vr.Group != null) {
				using(Brush b = new SolidBrush(e.CellStyle.BackColor)) e.Graphics.FillRectangle(b, e.CellBounds);
				e.Graphics.DrawLine(SystemPens.ControlDark, e.CellBounds.Left, e.CellBounds.Bottom - 1, e.CellBounds.Right, e.CellBounds.Bottom - 1);
				e.Handled = true;
				return;
			}
			DataGridViewPaintParts parts = e.PaintParts;
			if(view.FocusRectStyle == DrawFocusRectStyle.None) parts &= ~DataGridViewPaintParts.Focus;
			try {
				if(view.HasCustomDrawCell) {
					RowCellCustomDrawEventArgs ce = new RowCellCustomDrawEventArgs(e.Graphics, Rectangle.Inflate(e.CellBounds, -1, -1), vr.Handle, col, Convert.ToString(e.FormattedValue), view.ViewStyles["Row"]);
					// the handler gets the cell's inside as Bounds and the Graphics clipped to the cell, one pixel around it for its grid lines, as the grid library hands it
					System.Drawing.Drawing2D.GraphicsState state = e.Graphics.Save();
					e.Graphics.SetClip(e.CellBounds);
					try { view.RaiseCustomDrawCell(ce); } finally { e.Graphics.Restore(state); }
					if(ce.Handled) { e.Handled = true; return; }
				}
				RepositoryItem item = view.GetCellEdit(vr.Handle, col);
				object value = view.GetRowCellValue(vr.Handle, col);
				bool selected = (e.State & DataGridViewElementStates.Selected) != 0;
				bool isChecked;
				Image image;
				if(item != null && EditorBridge.TryGetCheckState(item, value, out isChecked)) {
					FillCell(e, selected);
					Size box = new Size(13, 13);
					Rectangle r = new Rectangle(e.CellBounds.X + (e.CellBounds.Width - box.Width) / 2, e.CellBounds.Y + (e.CellBounds.Height - box.Height) / 2, box.Width, box.Height);
					ControlPaint.DrawCheckBox(e.Graphics, r, (isChecked ? ButtonState.Checked : ButtonState.Normal) | ButtonState.Flat);
					e.Paint(e.CellBounds, parts & (DataGridViewPaintParts.Border | DataGridViewPaintParts.Focus));
					e.Handled = true;
				} else if(item != null && EditorBridge.TryGetImage(item, value, out image)) {
					FillCell(e, selected);
					if(image != null) e.Graphics.DrawImage(image, e.CellBounds.X + (e.CellBounds.Width - image.Width) / 2, e.CellBounds.Y + (e.CellBounds.Height - image.Height) / 2, image.Width, image.Height);
					e.Paint(e.CellBounds, parts & (DataGridViewPaintParts.Border | DataGridViewPaintParts.Focus));
					e.Handled = true;
				} else if(parts != e.PaintParts) {
					e.Paint(e.CellBounds, parts);
					e.Handled = true;
				}
			} catch(Exception) { }
		}

		static void FillCell(DataGridViewCellPaintingEventArgs e, bool selected) {
			using(Brush b = new SolidBrush(selected ? e.CellStyle.SelectionBackColor : e.CellStyle.BackColor)) e.Graphics.FillRectangle(b, e.CellBounds);
		}

		ViewStyle HeaderStyle() {
			ViewStyle s = view.ViewStyles["HeaderPanel"];
			if(s.Font == null) s.Font = grid.ColumnHeadersDefaultCellStyle.Font ?? grid.Font;
			return s;
		}

		/// <summary>Draws the text of group rows, the previews and the master-row buttons.</summary>
		void OnRowPostPaint(object sender, DataGridViewRowPostPaintEventArgs e) {
			GridView.VisualRow vr = view.VisualAt(e.RowIndex);
			if(vr == null) return;
			int left = grid.RowHeadersVisible ? grid.RowHeadersWidth : 0;
			try {
				if(vr.Group != null) PaintGroupRow(e.Graphics, e.RowBounds, left, vr.Group);
				else {
					if(view.HasView(ViewOptionsFlags.ShowPreview) && view.PreviewFieldName.Length > 0) {
						object note = view.GetRowCellValue(vr.Handle, view.PreviewFieldName);
						Rectangle r = new Rectangle(left + 4, e.RowBounds.Bottom - grid.Font.Height - 3, e.RowBounds.Width - left - 8, grid.Font.Height + 1);
						ViewStyle ps = view.ViewStyles["Preview"];
						TextRenderer.DrawText(e.Graphics, Convert.ToString(note), ps.Font ?? grid.Font, r, ps.ForeColor, TextFormatFlags.EndEllipsis | TextFormatFlags.Left);
					}
					if(grid.RowHeadersVisible && view.ShowsExpandButton(vr.Handle)) {
						Rectangle b = GlyphBounds(e.RowBounds.X + (grid.RowHeadersWidth - 9) / 2, e.RowBounds);
						DrawGlyph(e.Graphics, b, view.GetMasterRowExpanded(vr.Handle));
					}
				}
			} catch(Exception) { }
		}

		void PaintGroupRow(Graphics g, Rectangle row, int left, GridView.GroupInfo group) {
			int x = left - grid.HorizontalScrollingOffset + group.Level * GroupIndent + 4;
			DrawGlyph(g, GlyphBounds(x, row), group.Expanded);
			string text = group.Column.Caption + ": " + view.FormatCell(group.Value, group.Column, group.Column.ColumnEdit ?? view.DefaultEdit);
			List<GridSummaryItem> items = new List<GridSummaryItem>();
			foreach(GridSummaryItem s in view.GroupSummary) items.Add(s);
			if(view.HasBehavior(BehaviorOptionsFlags.ShowSummariesInGroupRows))
				foreach(GridColumn c in view.Columns) if(c.HasSummary) items.Add(c.SummaryItem);
			foreach(GridSummaryItem s in items) {
				if(s.SummaryType == SummaryItemType.None) continue;
				string st = s.FormatValue(view.CalcSummary(s, group));
				int ci = s.ShowInColumn != null ? shownColumns.IndexOf(s.ShowInColumn) : -1;
				Rectangle cell = ci >= 0 ? grid.GetCellDisplayRectangle(ci, view.VisualIndexOf(-2 - group.Id), false) : Rectangle.Empty;
				if(cell.Width > 0) TextRenderer.DrawText(g, st, grid.Font, cell, SystemColors.ControlText, TextFormatFlags.Right | TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis);
				else text += "  " + st;
			}
			Rectangle tr = new Rectangle(x + 14, row.Y, Math.Max(0, row.Right - x - 14), row.Height);
			using(Font bold = new Font(grid.Font, FontStyle.Bold))
				TextRenderer.DrawText(g, text, bold, tr, SystemColors.ControlText, TextFormatFlags.Left | TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis);
		}

		static Rectangle GlyphBounds(int x, Rectangle row) { return new Rectangle(x, row.Y + (row.Height - 9) / 2, 9, 9); }

		static void DrawGlyph(Graphics g, Rectangle b, bool expanded) {
			g.FillRectangle(SystemBrushes.Window, b);
			g.DrawRectangle(SystemPens.ControlDarkDark, b);
			int my = b.Y + b.Height / 2, mx = b.X + b.Width / 2;
			g.DrawLine(SystemPens.ControlText, b.X + 2, my, b.Right - 2, my);
			if(!expanded) g.DrawLine(SystemPens.ControlText, mx, b.Y + 2, mx, b.Bottom - 2);
		}
		#endregion

		#region Mouse and keys
		void OnCurrentCellChanged(object sender, EventArgs e) {
			if(syncing) return;
			DataGridViewCell cell = grid.CurrentCell;
			if(userInput == 0) {
				// the DataGridView moved its current cell by itself (when shown, when rows change): the view's focus stands
				if(panel.IsHandleCreated && !focusPosted) {
					focusPosted = true;
					panel.BeginInvoke((MethodInvoker)delegate { focusPosted = false; ShowFocus(); });
				}
				return;
			}
			if(cell == null) return;
			GridView.VisualRow vr = view.VisualAt(cell.RowIndex);
			if(vr == null) return;
			inCellChange = true;
			try {
				GridColumn col = ColumnAt(cell.ColumnIndex);
				if(col != null && vr.Group == null) view.FocusedColumn = col;
				view.FocusedRowHandle = vr.Handle;
			} finally {
				inCellChange = false;
			}
		}

		void OnCellMouseDown(object sender, DataGridViewCellMouseEventArgs e) {
			if(e.Button != MouseButtons.Left || e.RowIndex < 0) return;
			GridView.VisualRow vr = view.VisualAt(e.RowIndex);
			if(vr == null) return;
			if(vr.Group != null) {
				Rectangle row = grid.GetRowDisplayRectangle(e.RowIndex, false);
				Rectangle cell = grid.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, false);
				int x = (e.ColumnIndex < 0 ? row.X : cell.X) + e.X;
				int glyph = (grid.RowHeadersVisible ? grid.RowHeadersWidth : 0) - grid.HorizontalScrollingOffset + vr.Group.Level * GroupIndent;
				if(x >= glyph && x < glyph + GroupIndent) view.SetGroupExpanded(vr.Group, !vr.Group.Expanded);
			}
		}

		/// <summary>A click on a master row's indicator opens or closes its detail (Mono raises no CellMouseDown for a row header).</summary>
		void OnMouseDown(object sender, MouseEventArgs e) {
			view.RaiseMouseDown(e);
			DataGridView.HitTestInfo hi = grid.HitTest(e.X, e.Y);
			GridView.VisualRow vr = hi.Type == DataGridViewHitTestType.RowHeader ? view.VisualAt(hi.RowIndex) : null;
			if(e.Button != MouseButtons.Left || vr == null || vr.Group != null || !view.HasDetail(vr.Handle)) return;
			view.FocusedRowHandle = vr.Handle;
			view.SetMasterRowExpanded(vr.Handle, !view.GetMasterRowExpanded(vr.Handle));
		}

		void OnCellClick(object sender, DataGridViewCellEventArgs e) {
			GridView.VisualRow vr = view.VisualAt(e.RowIndex);
			GridColumn col = ColumnAt(e.ColumnIndex);
			if(vr == null || vr.Group != null || col == null || !view.HasBehavior(GridView.EditableFlag)) return;
			RepositoryItem item = view.GetCellEdit(vr.Handle, col);
			bool isChecked;
			if(item != null && EditorBridge.TryGetCheckState(item, view.GetRowCellValue(vr.Handle, col), out isChecked)) {
				if(!EditorBridge.IsReadOnly(item)) view.ToggleCheckCell(vr.Handle, col, item);
				return;
			}
			// a first click focuses the cell, a click on the focused cell opens its editor
			if(clickOnFocusedCell) view.ShowEditor();
		}

		void OnDoubleClick(object sender, EventArgs e) {
			Point p = grid.PointToClient(Control.MousePosition);
			DataGridView.HitTestInfo hi = grid.HitTest(p.X, p.Y);
			GridView.VisualRow vr = hi.RowIndex >= 0 ? view.VisualAt(hi.RowIndex) : null;
			if(vr != null && vr.Group != null) view.SetGroupExpanded(vr.Group, !vr.Group.Expanded);
			view.RaiseDoubleClick();
		}

		void OnMouseUp(object sender, MouseEventArgs e) {
			if(e.Button != MouseButtons.Right) return;
			GridMenuEventArgs me = view.RaiseShowGridMenu(e.Location);
			if(me.Allow && me.Menu != null) me.Menu.Show(grid, e.Location);
		}

		/// <summary>Keys for the open editor, the group rows and opening an editor; returns True when handled.</summary>
		internal bool ProcessKey(Keys keyData) {
			Keys key = keyData & Keys.KeyCode;
			if(editor != null) {
				if(key == Keys.Escape) { view.HideEditor(); return true; }
				if(key == Keys.Enter && !(editor is MemoEdit)) { view.CloseEditor(); return true; }
				return false;
			}
			GridView.VisualRow vr = grid.CurrentCell != null ? view.VisualAt(grid.CurrentCell.RowIndex) : null;
			if(vr != null && vr.Group != null) {
				if(key == Keys.Enter || key == Keys.Add || key == Keys.Right) { view.SetGroupExpanded(vr.Group, key == Keys.Enter ? !vr.Group.Expanded : true); return true; }
				if(key == Keys.Subtract || key == Keys.Left) { view.SetGroupExpanded(vr.Group, false); return true; }
			}
			if((key == Keys.Enter || key == Keys.F2) && keyData == key && view.AllowUserEdit) {
				view.ShowEditor();
				return true;
			}
			return false;
		}

		/// <summary>Incremental search: typed text finds the first row whose focused cell starts with it.</summary>
		void OnKeyPress(object sender, KeyPressEventArgs e) {
			if(editor != null || char.IsControl(e.KeyChar) || !view.HasBehavior(BehaviorOptionsFlags.AllowIncrementalSearch)) return;
			GridColumn col = view.FocusedColumn ?? ColumnAt(0);
			if(col == null) return;
			if((DateTime.Now - searchTime).TotalSeconds > 1.5) searchText = "";
			searchTime = DateTime.Now;
			searchText += e.KeyChar;
			StringComparison cmp = view.HasBehavior(BehaviorOptionsFlags.NoCaseSensitiveSearch) ? StringComparison.CurrentCultureIgnoreCase : StringComparison.CurrentCulture;
			for(int h = 0; h < view.RowCount; h++) {
				if(view.GetRowCellDisplayText(h, col).StartsWith(searchText, cmp)) { view.FocusedRowHandle = h; break; }
			}
			e.Handled = true;
		}

		void OnColumnHeaderMouseClick(object sender, DataGridViewCellMouseEventArgs e) {
			GridColumn col = ColumnAt(e.ColumnIndex);
			if(e.Button != MouseButtons.Left || col == null || !view.HasBehavior(BehaviorOptionsFlags.Columns_AllowSort) || (col.Options & ColumnOptions.CanSorted) == 0) return;
			ColumnSortOrder next = col.SortOrder == ColumnSortOrder.Ascending ? ColumnSortOrder.Descending : ColumnSortOrder.Ascending;
			view.BeginUpdate();
			try {
				// A left click without modifiers sorts by this column alone, and each click flips
				// its order. Shift and Ctrl are not checked here, unlike XtraGrid, where
				// Shift+click adds the column to the existing sort and Ctrl+click clears its sort.
				foreach(GridColumn c in view.Columns) if(c != col && c.GroupIndex < 0) c.SortOrder = ColumnSortOrder.None;
				col.SortIndex = 0;
				col.SortOrder = next;
			} finally {
				view.EndUpdate();
			}
		}

		void OnColumnWidthChanged(object sender, DataGridViewColumnEventArgs e) {
			footer.Invalidate();
			ArrangeFilterBoxes();
			if(syncing || grid.AutoSizeColumnsMode == DataGridViewAutoSizeColumnsMode.Fill) return;
			GridColumn col = e.Column.Tag as GridColumn;
			if(col != null && col.Width != e.Column.Width) {
				syncing = true;
				try { col.Width = e.Column.Width; } finally { syncing = false; }
			}
		}

		void OnScroll(object sender, ScrollEventArgs e) {
			if(editor != null) view.CloseEditor();
			footer.Invalidate();
			ArrangeFilterBoxes();
			if(grid.FirstDisplayedScrollingRowIndex != topRow) {
				topRow = grid.FirstDisplayedScrollingRowIndex;
				view.RaiseTopRowChanged();
			}
		}

		internal GridHitInfo HitTest(Point p) {
			DataGridView.HitTestInfo hi = grid.HitTest(p.X, p.Y);
			GridColumn col = ColumnAt(hi.ColumnIndex);
			GridView.VisualRow vr = hi.RowIndex >= 0 ? view.VisualAt(hi.RowIndex) : null;
			switch(hi.Type) {
				case DataGridViewHitTestType.ColumnHeader:
					return new GridHitInfo(GridHitTest.Column, GridView.InvalidRowHandle, col);
				case DataGridViewHitTestType.Cell:
					if(vr == null) break;
					return new GridHitInfo(vr.Group != null ? GridHitTest.GroupRow : GridHitTest.RowCell, vr.Handle, col);
				case DataGridViewHitTestType.RowHeader:
					if(vr == null) break;
					return new GridHitInfo(vr.Group != null ? GridHitTest.GroupRow : GridHitTest.RowIndicator, vr.Handle, null);
			}
			if(footer.Visible && footer.Bounds.Contains(grid.PointToScreen(p).X - panel.PointToScreen(Point.Empty).X, grid.PointToScreen(p).Y - panel.PointToScreen(Point.Empty).Y))
				return new GridHitInfo(GridHitTest.Footer, GridView.InvalidRowHandle, null);
			return new GridHitInfo(GridHitTest.None, GridView.InvalidRowHandle, null);
		}
		#endregion

		#region Editor
		/// <summary>Puts the editor over its cell and gives it the focus.</summary>
		internal void PlaceEditor(BaseEdit ed, int handle, GridColumn col) {
			editor = ed;
			int vi = view.VisualIndexOf(handle), ci = shownColumns.IndexOf(col);
			Rectangle r = Rectangle.Empty;
			if(vi >= 0 && ci >= 0 && vi < grid.RowCount) {
				r = grid.GetCellDisplayRectangle(ci, vi, false);
				if(r.Width <= 0 || r.Height <= 0) {
					try { grid.FirstDisplayedScrollingRowIndex = vi; } catch(InvalidOperationException) { }
					r = grid.GetCellDisplayRectangle(ci, vi, false);
				}
			}
			ed.Bounds = r;
			ed.Visible = r.Width > 0 && r.Height > 0;
			grid.Controls.Add(ed);
			ed.Leave += OnEditorLeave;
			FocusEditor(ed);
		}

		internal void FocusEditor(BaseEdit ed) {
			if(ed != null && ed.Visible && ed.CanFocus) ed.Focus();
		}

		internal void RemoveEditor(BaseEdit ed) {
			ed.Leave -= OnEditorLeave;
			bool hadFocus = ed.ContainsFocus;
			grid.Controls.Remove(ed);
			if(editor == ed) editor = null;
			if(hadFocus && grid.CanFocus) grid.Focus();
		}

		void OnEditorLeave(object sender, EventArgs e) {
			if(sender == editor && view.ActiveEditor == editor) view.CloseEditor();
		}
		#endregion

		#region Auto filter row
		void BuildFilterBoxes() {
			foreach(TextBox tb in filterBoxes.Values) tb.Dispose();
			filterBoxes.Clear();
			filterRow.Controls.Clear();
			foreach(GridColumn c in shownColumns) {
				TextBox tb = new TextBox();
				tb.BorderStyle = BorderStyle.FixedSingle;
				tb.Tag = c;
				tb.Text = c.FilterInfo != null && c.FilterInfo.Value != null ? Convert.ToString(c.FilterInfo.Value) : "";
				tb.KeyDown += OnFilterKeyDown;
				tb.Leave += (s, e) => ApplyFilter((TextBox)s);
				filterBoxes[c] = tb;
				filterRow.Controls.Add(tb);
			}
			ArrangeFilterBoxes();
		}

		void ArrangeFilterBoxes() {
			if(!filterRow.Visible) return;
			for(int i = 0; i < shownColumns.Count; i++) {
				TextBox tb;
				if(!filterBoxes.TryGetValue(shownColumns[i], out tb)) continue;
				Rectangle r = grid.GetColumnDisplayRectangle(i, false);
				tb.Visible = r.Width > 0;
				tb.SetBounds(r.X, 0, r.Width, filterRow.Height);
			}
		}

		void OnFilterKeyDown(object sender, KeyEventArgs e) {
			if(e.KeyCode != Keys.Enter) return;
			ApplyFilter((TextBox)sender);
			e.SuppressKeyPress = true;
		}

		/// <summary>Text typed under a column filters it: a prefix for text, an equality or comparison for numbers.</summary>
		void ApplyFilter(TextBox tb) {
			GridColumn col = (GridColumn)tb.Tag;
			string text = tb.Text.Trim();
			string current = col.FilterInfo != null ? Convert.ToString(col.FilterInfo.Value) : "";
			if(text == current) return;
			if(text.Length == 0) { col.ClearFilter(); return; }
			string field = "[" + col.FieldName.Replace("]", "\\]") + "]";
			string expr = null;
			if(GridView.IsNumeric(col.ColumnType)) {
				string op = "=", num = text;
				foreach(string o in new[] { ">=", "<=", "<>", ">", "<", "=" }) if(text.StartsWith(o)) { op = o; num = text.Substring(o.Length).Trim(); break; }
				decimal d;
				if(decimal.TryParse(num, NumberStyles.Number, CultureInfo.CurrentCulture, out d)) expr = field + " " + op + " " + d.ToString(CultureInfo.InvariantCulture);
			} else if(col.ColumnType == typeof(string)) {
				expr = field + " LIKE '" + text.Replace("'", "''").Replace("[", "[[]").Replace("*", "[*]").Replace("%", "[%]") + "%'";
			}
			if(expr == null) return;
			col.FilterInfo = new ColumnFilterInfo(ColumnFilterType.Custom, text, expr);
		}
		#endregion

		#region Footer
		internal void PaintFooter(Graphics g, Rectangle bounds) {
			StyleUtil.Fill(g, view.ViewStyles["FooterPanel"], bounds);
			for(int i = 0; i < shownColumns.Count; i++) {
				GridColumn c = shownColumns[i];
				if(!c.HasSummary) continue;
				Rectangle r = grid.GetColumnDisplayRectangle(i, false);
				if(r.Width <= 0) continue;
				Rectangle box = new Rectangle(r.X + 1, 2, r.Width - 3, bounds.Height - 5);
				ControlPaint.DrawBorder3D(g, box, Border3DStyle.SunkenOuter);
				string text = "";
				try { text = c.SummaryItem.FormatValue(view.CalcSummary(c.SummaryItem, null)); } catch(Exception) { }
				TextRenderer.DrawText(g, text, grid.Font, Rectangle.Inflate(box, -2, 0), SystemColors.ControlText, TextFormatFlags.Right | TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis);
			}
		}

		class FooterPanel : Panel {
			readonly GridViewHost host;
			public FooterPanel(GridViewHost host) {
				this.host = host;
				Dock = DockStyle.Bottom;
				DoubleBuffered = true;
				Visible = false;
			}
			protected override void OnPaint(PaintEventArgs e) {
				base.OnPaint(e);
				host.paintDepth++;
				try { host.PaintFooter(e.Graphics, ClientRectangle); } finally { host.paintDepth--; }
			}
		}
		#endregion

		/// <summary>The DataGridView of a view; it asks the view about the keys it would act on.</summary>
		class HostGrid : DataGridView {
			readonly GridViewHost host;
			public HostGrid(GridViewHost host) {
				this.host = host;
				DoubleBuffered = true;
			}
			protected override void OnPaint(PaintEventArgs e) {
				host.paintDepth++;
				try { base.OnPaint(e); } finally { host.paintDepth--; }
			}
			// A double click may close the window that holds the grid (a pick list choosing its row):
			// what DataGridView does after raising the event then finds the grid disposed.
			protected override void OnDoubleClick(EventArgs e) {
				try { base.OnDoubleClick(e); } catch(ObjectDisposedException) when(IsDisposed) { }
			}
			protected override bool ProcessCmdKey(ref Message msg, Keys keyData) {
				if(host.editor != null && host.ProcessKey(keyData)) return true;
				return base.ProcessCmdKey(ref msg, keyData);
			}
			protected override bool ProcessDialogKey(Keys keyData) {
				host.userInput++;
				try {
					if(host.editor == null && (keyData & Keys.KeyCode) == Keys.Enter && host.ProcessKey(keyData)) return true;
					return base.ProcessDialogKey(keyData);
				} finally { host.userInput--; }
			}
			protected override bool ProcessDataGridViewKey(KeyEventArgs e) {
				host.userInput++;
				try {
					if(host.editor == null && host.ProcessKey(e.KeyData)) return true;
					return base.ProcessDataGridViewKey(e);
				} finally { host.userInput--; }
			}
			protected override void OnKeyDown(KeyEventArgs e) {
				host.userInput++;
				try { base.OnKeyDown(e); } finally { host.userInput--; }
			}
			protected override void OnMouseDown(MouseEventArgs e) {
				HitTestInfo hi = HitTest(e.X, e.Y);
				host.clickOnFocusedCell = CurrentCell != null && hi.Type == DataGridViewHitTestType.Cell && hi.RowIndex == CurrentCell.RowIndex && hi.ColumnIndex == CurrentCell.ColumnIndex;
				host.userInput++;
				try { base.OnMouseDown(e); } finally { host.userInput--; }
			}
			protected override void OnMouseUp(MouseEventArgs e) {
				host.userInput++;
				try { base.OnMouseUp(e); } finally { host.userInput--; }
			}
		}
	}
}
