// Stand-in for the outside grid library DevExpress.XtraGrid (not available): the grid view. It
// keeps the rows of its data list in display order (filtered, grouped, sorted), addresses them by
// row handle (0.. RowCount-1 for data rows, -1 for none, below -1 for group rows), keeps the
// focused row in step with the CurrencyManager of the main view, edits cells through the DorleMex
// repository editors, computes summaries, expands master rows into detail views and raises the
// events of each of these steps. GridViewHost draws it on a DataGridView.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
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
	public class GridView : BaseView {
		/// <summary>BehaviorOptions bit 16: cells are edited in place, the column's editor drawn in the cell.</summary>
		internal const BehaviorOptionsFlags EditableFlag = (BehaviorOptionsFlags)16;
		/// <summary>BehaviorOptions bit 131072: the grid paints the headers itself, without CustomDrawColumnHeader.</summary>
		internal const BehaviorOptionsFlags DefaultHeaderPaintFlag = (BehaviorOptionsFlags)131072;
		/// <summary>ViewOptions bit 128: vertical lines between cells.</summary>
		internal const ViewOptionsFlags VertLinesFlag = (ViewOptionsFlags)128;
		/// <summary>ViewOptions bit 256: rows grow to the height of their wrapped text.</summary>
		internal const ViewOptionsFlags RowAutoHeightFlag = (ViewOptionsFlags)256;
		internal const int InvalidRowHandle = -1;

		readonly GridColumnCollection columns;
		readonly GridSummaryItems groupSummary;
		readonly ViewStyleCollection viewStyles;
		BehaviorOptionsFlags behaviorOptions = (BehaviorOptionsFlags)1179972;
		ViewOptionsFlags viewOptions = (ViewOptionsFlags)14470;
		DrawFocusRectStyle focusRectStyle = DrawFocusRectStyle.CellFocus;
		RepositoryItem defaultEdit;
		int indicatorWidth = -1;
		ScrollStyleFlags scrollStyle;
		ScrollVisibility horzScrollVisibility;
		string previewFieldName = "", vertScrollTipFieldName;

		// the bound list
		IList list;
		PropertyDescriptorCollection props;
		CurrencyManager currency;
		IBindingList bindingList;
		bool settingCurrency, dataDirty, rebuilding;

		// display order
		readonly List<int> dataRows = new List<int>();
		object[] itemAtIndex = new object[0];
		int[] handleOfIndex = new int[0];
		List<VisualRow> visualRows;
		Dictionary<int, int> visualOfHandle;
		readonly List<GroupInfo> groups = new List<GroupInfo>();
		readonly Dictionary<string, bool> groupExpanded = new Dictionary<string, bool>();

		int focusedHandle = InvalidRowHandle;
		GridColumn focusedColumn;

		// master-detail
		object expandedItem;
		GridView expandedDetail;

		// editing
		BaseEdit activeEditor;
		RepositoryItem activeItem;
		int editorHandle = InvalidRowHandle;
		GridColumn editorColumn;
		object pendingEditItem;

		GridViewHost host;

		public GridView() {
			columns = new GridColumnCollection(this);
			groupSummary = new GridSummaryItems(this);
			viewStyles = new ViewStyleCollection(this);
		}

		#region Events
		public event FocusedRowChangedEventHandler FocusedRowChanged;
		public event FocusedColumnChangedEventHandler FocusedColumnChanged;
		public event CellValueChangedEventHandler CellValueChanging;
		public event CellValueChangedEventHandler CellValueChanged;
		public event ValidatingEditorEventHandler ValidatingEditor;
		public event InvalidValueExceptionEventHandler InvalidValueException;
		public event InvalidRowExceptionEventHandler InvalidRowException;
		public event RowCellCustomDrawEventHandler CustomDrawCell;
		public event ColumnHeaderCustomDrawEventHandler CustomDrawColumnHeader;
		public event CustomRowCellEditEventHandler CustomRowCellEdit;
		public event RowCellStyleEventHandler RowCellStyle;
		public event RowHeightEventHandler CalcRowHeight;
		public event EventHandler ShownEditor;
		public event EventHandler HiddenEditor;
		public event MasterRowEmptyEventHandler MasterRowEmpty;
		public event MasterRowCanExpandEventHandler MasterRowExpanding;
		public event CustomMasterRowEventHandler MasterRowExpanded;
		public event CustomMasterRowEventHandler MasterRowCollapsed;
		public event GridMenuEventHandler ShowGridMenu;
		public event EventHandler ColumnFilterChanged;
		public event EventHandler TopRowChanged;
		public event EventHandler DoubleClick;
		public event KeyEventHandler KeyDown;
		public event MouseEventHandler MouseDown;
		#endregion

		#region Options
		public GridColumnCollection Columns { get { return columns; } }
		/// <summary>Summaries shown in each group row.</summary>
		public GridSummaryItems GroupSummary { get { return groupSummary; } }
		/// <summary>Styles of the parts of the view: "Row", "FocusedRow", "FocusedCell", "SelectedRow", "OddRow", ...</summary>
		public ViewStyleCollection ViewStyles { get { return viewStyles; } }
		public BehaviorOptionsFlags BehaviorOptions {
			get { return behaviorOptions; }
			set {
				bool regroup = (value & BehaviorOptionsFlags.AutoExpandAllGroups) != (behaviorOptions & BehaviorOptionsFlags.AutoExpandAllGroups);
				behaviorOptions = value;
				if(regroup) RefreshData();
				LayoutChanged();
			}
		}
		public ViewOptionsFlags ViewOptions {
			get { return viewOptions; }
			set { viewOptions = value; LayoutChanged(); }
		}
		public DrawFocusRectStyle FocusRectStyle {
			get { return focusRectStyle; }
			set { focusRectStyle = value; Invalidate(); }
		}
		/// <summary>Editor of the columns that have no ColumnEdit.</summary>
		public RepositoryItem DefaultEdit {
			get { return defaultEdit; }
			set { defaultEdit = value; Invalidate(); }
		}
		/// <summary>Width of the row indicator; -1 for the default.</summary>
		public int IndicatorWidth {
			get { return indicatorWidth; }
			set { indicatorWidth = value; LayoutChanged(); }
		}
		public ScrollStyleFlags ScrollStyle {
			get { return scrollStyle; }
			set { scrollStyle = value; }
		}
		public ScrollVisibility HorzScrollVisibility {
			get { return horzScrollVisibility; }
			set { horzScrollVisibility = value; LayoutChanged(); }
		}
		/// <summary>Field whose value is shown as a tip while scrolling vertically (kept as set).</summary>
		public string VertScrollTipFieldName {
			get { return vertScrollTipFieldName; }
			set { vertScrollTipFieldName = value; }
		}
		/// <summary>Field shown under each row when ShowPreview is on.</summary>
		public string PreviewFieldName {
			get { return previewFieldName; }
			set { previewFieldName = value ?? ""; LayoutChanged(); }
		}
		internal bool HasBehavior(BehaviorOptionsFlags f) { return (behaviorOptions & f) == f; }
		internal bool HasView(ViewOptionsFlags f) { return (viewOptions & f) == f; }
		#endregion

		#region Binding
		internal GridView ParentView { get; private set; }

		/// <summary>Joins the view to a grid as its main view (level 0) or as the detail view of a relation.</summary>
		internal void Attach(GridControl grid, GridView parent, string levelName, int level) {
			GridControl = grid;
			ParentView = parent;
			LevelName = levelName;
			DetailLevel = level;
		}

		internal void Detach() {
			HideEditor();
			SetDataList(null, null, null);
			if(host != null) host.DisposePanel();
			host = null;
		}

		/// <summary>The panel that shows the view, created on first use.</summary>
		internal Control Panel {
			get {
				if(host == null) host = new GridViewHost(this);
				return host.Panel;
			}
		}
		internal GridViewHost Host { get { return host; } }

		/// <summary>Binds the view to a list; cm is the CurrencyManager the focus follows (main view only).</summary>
		internal void SetDataList(IList newList, PropertyDescriptorCollection newProps, CurrencyManager cm) {
			HideEditor();
			if(bindingList != null) bindingList.ListChanged -= OnListChanged;
			if(currency != null) currency.PositionChanged -= OnCurrencyPositionChanged;
			if(expandedItem != null) CollapseMasterRow();
			list = newList;
			props = newProps;
			currency = cm;
			bindingList = newList as IBindingList;
			pendingEditItem = null;
			if(bindingList != null) bindingList.ListChanged += OnListChanged;
			if(currency != null) currency.PositionChanged += OnCurrencyPositionChanged;
			if(props != null) {
				if(columns.Count == 0) PopulateColumnsCore();
				else foreach(GridColumn c in columns) c.DataType = FieldType(c.FieldName);
			}
			if(host != null) host.SyncColumns();
			dataDirty = true;
			EnsureRows();
		}

		/// <summary>Creates one column for each field of the bound rows, replacing the columns there were.</summary>
		public override void PopulateColumns() {
			HideEditor();
			PopulateColumnsCore();
			focusedColumn = null;
			LayoutChanged();
			RefreshData();
		}

		void PopulateColumnsCore() {
			columns.ClearCore();
			if(props == null) return;
			foreach(PropertyDescriptor pd in props) {
				// relations of a DataRowView appear as list-valued properties; they are detail levels, not columns
				if(typeof(IList).IsAssignableFrom(pd.PropertyType) || typeof(IBindingList).IsAssignableFrom(pd.PropertyType)) continue;
				GridColumn c = new GridColumn();
				c.FieldName = pd.Name;
				c.DataType = pd.PropertyType;
				columns.AddCore(c);
			}
		}

		Type FieldType(string fieldName) {
			PropertyDescriptor pd = FindProp(fieldName);
			return pd == null ? null : pd.PropertyType;
		}

		PropertyDescriptor FindProp(string fieldName) {
			if(props == null || fieldName == null) return null;
			return props.Find(fieldName, true);
		}

		void OnListChanged(object sender, ListChangedEventArgs e) {
			if(rebuilding) return;
			dataDirty = true;
			if(host != null) host.ScheduleRefresh();
		}

		void OnCurrencyPositionChanged(object sender, EventArgs e) {
			if(settingCurrency) return;
			int pos = currency.Position;
			// a position the row map does not know yet means the list changed: rebuild first
			if(dataDirty || pos >= itemAtIndex.Length || (pos >= 0 && !ReferenceEquals(itemAtIndex[pos], SafeItem(pos)))) {
				dataDirty = true;
				EnsureRows();
				return;
			}
			int h = pos >= 0 ? handleOfIndex[pos] : InvalidRowHandle;
			if(h != focusedHandle) SetFocusedHandle(h, false);
		}

		object SafeItem(int index) {
			return list != null && index >= 0 && index < list.Count ? list[index] : null;
		}

		/// <summary>Rebuilds the display order now if the data or the sort, filter or grouping changed.</summary>
		internal void EnsureRows() {
			// while the grid paints, the rows it was given stay as they are until the posted refresh
			if(dataDirty && !IsUpdating && !rebuilding && (host == null || !host.InPaint)) RebuildRows();
		}

		/// <summary>Marks the rows for rebuilding after a change of sort, filter or grouping.</summary>
		internal void RefreshData() {
			dataDirty = true;
			if(host != null) host.ScheduleRefresh();
		}

		protected override void OnEndUpdate() {
			EnsureRows();
			LayoutChanged();
		}

		/// <summary>Filters, sorts and groups the list into the display order, then puts the focus back.</summary>
		void RebuildRows() {
			rebuilding = true;
			try {
				dataDirty = false;
				object focusedItem = focusedHandle >= 0 && focusedHandle < dataRows.Count ? itemAtIndex[dataRows[focusedHandle]] : null;
				int count = list == null ? 0 : list.Count;
				itemAtIndex = new object[count];
				for(int i = 0; i < count; i++) itemAtIndex[i] = list[i];

				HashSet<object> passing = FilteredItems();
				dataRows.Clear();
				for(int i = 0; i < count; i++) {
					if(passing == null || passing.Contains(itemAtIndex[i]) || IsNewItem(itemAtIndex[i])) dataRows.Add(i);
				}
				List<GridColumn> groupCols = GroupColumns();
				List<GridColumn> sortCols = SortColumns();
				if(groupCols.Count > 0 || sortCols.Count > 0) {
					List<KeyValuePair<GridColumn, bool>> keys = new List<KeyValuePair<GridColumn, bool>>();
					foreach(GridColumn c in groupCols) keys.Add(new KeyValuePair<GridColumn, bool>(c, c.SortOrder == ColumnSortOrder.Descending));
					foreach(GridColumn c in sortCols) if(!groupCols.Contains(c)) keys.Add(new KeyValuePair<GridColumn, bool>(c, c.SortOrder == ColumnSortOrder.Descending));
					Dictionary<GridColumn, object[]> values = new Dictionary<GridColumn, object[]>();
					foreach(KeyValuePair<GridColumn, bool> k in keys) {
						object[] v = new object[count];
						PropertyDescriptor pd = FindProp(k.Key.FieldName);
						if(pd != null) foreach(int i in dataRows) v[i] = pd.GetValue(itemAtIndex[i]);
						values[k.Key] = v;
					}
					dataRows.Sort((a, b) => {
						foreach(KeyValuePair<GridColumn, bool> k in keys) {
							object[] v = values[k.Key];
							int r = ValueCompare.Compare(v[a], v[b]);
							if(r != 0) return k.Value ? -r : r;
						}
						return a.CompareTo(b);
					});
				}
				handleOfIndex = new int[count];
				for(int i = 0; i < count; i++) handleOfIndex[i] = InvalidRowHandle;
				for(int h = 0; h < dataRows.Count; h++) handleOfIndex[dataRows[h]] = h;
				BuildGroups(groupCols);

				if(expandedItem != null && HandleOfItem(expandedItem) < 0) CollapseMasterRow();
				if(pendingEditItem != null && HandleOfItem(pendingEditItem) < 0) pendingEditItem = null;

				int newFocus;
				if(currency != null) {
					newFocus = currency.Count > 0 && currency.Position >= 0 && currency.Position < count ? handleOfIndex[currency.Position] : InvalidRowHandle;
				} else {
					newFocus = focusedItem != null ? HandleOfItem(focusedItem) : InvalidRowHandle;
				}
				if(newFocus < 0 && !IsGroupHandle(focusedHandle) && dataRows.Count > 0) newFocus = 0;
				if(IsGroupHandle(focusedHandle) && GroupOf(focusedHandle) != null) newFocus = focusedHandle;
				if(host != null) host.SyncRows();
				rebuilding = false;
				// the focused row that the sort only moved keeps the focus without FocusedRowChanged: the
				// handle the event would give as the previous one is another row's now (ValidateRow sent
				// the focus there)
				if(newFocus != focusedHandle && focusedItem != null && newFocus >= 0 && itemAtIndex[dataRows[newFocus]] == focusedItem) { focusedHandle = newFocus; RevealRow(newFocus); }
				if(newFocus != focusedHandle) SetFocusedHandle(newFocus, currency != null && newFocus >= 0);
				else if(host != null) host.ShowFocus();
			} finally {
				rebuilding = false;
			}
		}

		static bool IsNewItem(object item) {
			DataRowView drv = item as DataRowView;
			return drv != null && drv.IsNew;
		}

		/// <summary>The items that pass the column filters, or Nothing when no filter is set.</summary>
		HashSet<object> FilteredItems() {
			List<string> parts = new List<string>();
			foreach(GridColumn c in columns) {
				if(c.FilterInfo != null && !string.IsNullOrEmpty(c.FilterInfo.FilterString)) parts.Add("(" + c.FilterInfo.FilterString + ")");
			}
			if(parts.Count == 0) return null;
			DataView dv = list as DataView;
			if(dv == null || dv.Table == null) return null;
			HashSet<DataRow> rows = new HashSet<DataRow>();
			try {
				DataView f = new DataView(dv.Table, string.Join(" AND ", parts.ToArray()), "", dv.RowStateFilter);
				foreach(DataRowView r in f) rows.Add(r.Row);
			} catch(Exception) {
				// an expression the data cannot evaluate filters nothing out
				return null;
			}
			HashSet<object> result = new HashSet<object>();
			foreach(object item in itemAtIndex) {
				DataRowView drv = item as DataRowView;
				if(drv != null && rows.Contains(drv.Row)) result.Add(item);
			}
			return result;
		}

		List<GridColumn> GroupColumns() {
			List<GridColumn> r = new List<GridColumn>();
			foreach(GridColumn c in columns) if(c.GroupIndex >= 0) r.Add(c);
			r.Sort((a, b) => a.GroupIndex.CompareTo(b.GroupIndex));
			return r;
		}

		List<GridColumn> SortColumns() {
			List<GridColumn> r = new List<GridColumn>();
			foreach(GridColumn c in columns) if(c.SortOrder != ColumnSortOrder.None) r.Add(c);
			r.Sort((a, b) => a.SortIndex.CompareTo(b.SortIndex));
			return r;
		}

		internal void OnColumnFilterChanged() {
			RefreshData();
			if(ColumnFilterChanged != null) ColumnFilterChanged(this, EventArgs.Empty);
		}
		#endregion

		#region Groups
		internal class GroupInfo {
			public int Id;
			public int Level;
			public GridColumn Column;
			public object Value;
			public string Key;
			public GroupInfo Parent;
			public readonly List<GroupInfo> Children = new List<GroupInfo>();
			public readonly List<int> Handles = new List<int>();
			public bool Expanded;
		}

		internal class VisualRow {
			public int Handle;
			public GroupInfo Group;
		}

		void BuildGroups(List<GridColumn> groupCols) {
			groups.Clear();
			if(groupCols.Count == 0) { visualRows = null; visualOfHandle = null; return; }
			List<GroupInfo> top = new List<GroupInfo>();
			GroupInfo[] open = new GroupInfo[groupCols.Count];
			PropertyDescriptor[] pds = new PropertyDescriptor[groupCols.Count];
			for(int l = 0; l < groupCols.Count; l++) pds[l] = FindProp(groupCols[l].FieldName);
			bool autoExpand = HasBehavior(BehaviorOptionsFlags.AutoExpandAllGroups);
			for(int h = 0; h < dataRows.Count; h++) {
				object item = itemAtIndex[dataRows[h]];
				for(int l = 0; l < groupCols.Count; l++) {
					object v = pds[l] == null ? null : pds[l].GetValue(item);
					if(open[l] == null || ValueCompare.Compare(open[l].Value, v) != 0) {
						GroupInfo g = new GroupInfo();
						g.Id = groups.Count;
						g.Level = l;
						g.Column = groupCols[l];
						g.Value = v;
						g.Parent = l > 0 ? open[l - 1] : null;
						g.Key = (g.Parent != null ? g.Parent.Key + "\u0001" : "") + Convert.ToString(v, CultureInfo.InvariantCulture);
						bool e;
						g.Expanded = groupExpanded.TryGetValue(g.Key, out e) ? e : autoExpand;
						groups.Add(g);
						if(g.Parent != null) g.Parent.Children.Add(g); else top.Add(g);
						open[l] = g;
						for(int k = l + 1; k < open.Length; k++) open[k] = null;
					}
					open[l].Handles.Add(h);
				}
			}
			BuildVisualRows(top);
		}

		void BuildVisualRows(List<GroupInfo> top) {
			visualRows = new List<VisualRow>();
			visualOfHandle = new Dictionary<int, int>();
			foreach(GroupInfo g in top) AddVisual(g);
		}

		void AddVisual(GroupInfo g) {
			visualRows.Add(new VisualRow { Handle = -2 - g.Id, Group = g });
			if(!g.Expanded) return;
			if(g.Children.Count > 0) {
				foreach(GroupInfo c in g.Children) AddVisual(c);
			} else {
				foreach(int h in g.Handles) {
					visualOfHandle[h] = visualRows.Count;
					visualRows.Add(new VisualRow { Handle = h });
				}
			}
		}

		void RebuildVisual() {
			List<GroupInfo> top = new List<GroupInfo>();
			foreach(GroupInfo g in groups) if(g.Parent == null) top.Add(g);
			BuildVisualRows(top);
			if(host != null) host.SyncRows();
		}

		internal static bool IsGroupHandle(int handle) { return handle < InvalidRowHandle; }

		internal GroupInfo GroupOf(int handle) {
			int id = -2 - handle;
			return IsGroupHandle(handle) && id < groups.Count ? groups[id] : null;
		}

		/// <summary>Expands or collapses a group row.</summary>
		internal void SetGroupExpanded(GroupInfo g, bool expanded) {
			if(g.Expanded == expanded) return;
			g.Expanded = expanded;
			groupExpanded[g.Key] = expanded;
			RebuildVisual();
			if(host != null) host.ShowFocus();
		}

		/// <summary>Expands every group row.</summary>
		public void ExpandAllGroups() {
			EnsureRows();
			foreach(GroupInfo g in groups) { g.Expanded = true; groupExpanded[g.Key] = true; }
			if(groups.Count > 0) RebuildVisual();
		}

		internal int VisualRowCount { get { return visualRows != null ? visualRows.Count : dataRows.Count; } }

		internal VisualRow VisualAt(int index) {
			if(visualRows != null) return index >= 0 && index < visualRows.Count ? visualRows[index] : null;
			return index >= 0 && index < dataRows.Count ? new VisualRow { Handle = index } : null;
		}

		internal int VisualIndexOf(int handle) {
			if(visualRows == null) return handle >= 0 && handle < dataRows.Count ? handle : -1;
			if(IsGroupHandle(handle)) {
				for(int i = 0; i < visualRows.Count; i++) if(visualRows[i].Handle == handle) return i;
				return -1;
			}
			int v;
			return visualOfHandle.TryGetValue(handle, out v) ? v : -1;
		}

		/// <summary>Expands the groups around a data row so that it is shown.</summary>
		void RevealRow(int handle) {
			if(visualRows == null || handle < 0 || VisualIndexOf(handle) >= 0) return;
			bool changed = false;
			foreach(GroupInfo g in groups) {
				if(!g.Expanded && g.Handles.Contains(handle)) { g.Expanded = true; groupExpanded[g.Key] = true; changed = true; }
			}
			if(changed) RebuildVisual();
		}
		#endregion

		#region Rows and cells
		/// <summary>Number of data rows shown (after filtering).</summary>
		public int RowCount { get { EnsureRows(); return dataRows.Count; } }

		public int VisibleColumnCount { get { return columns.Shown.Count; } }

		internal object GetRowItem(int handle) {
			EnsureRows();
			return handle >= 0 && handle < dataRows.Count ? itemAtIndex[dataRows[handle]] : null;
		}

		internal int HandleOfItem(object item) {
			if(item == null) return InvalidRowHandle;
			for(int i = 0; i < itemAtIndex.Length; i++) if(ReferenceEquals(itemAtIndex[i], item)) return handleOfIndex[i];
			return InvalidRowHandle;
		}

		/// <summary>The DataRow of a data row, or Nothing.</summary>
		public DataRow GetDataRow(int rowHandle) {
			DataRowView drv = GetRowItem(rowHandle) as DataRowView;
			return drv == null ? null : drv.Row;
		}

		public object GetRowCellValue(int rowHandle, GridColumn column) {
			if(column == null) return null;
			return GetRowCellValue(rowHandle, column.FieldName);
		}

		public object GetRowCellValue(int rowHandle, string fieldName) {
			if(IsGroupHandle(rowHandle)) {
				GroupInfo g = GroupOf(rowHandle);
				return g != null && g.Column.FieldName == fieldName ? g.Value : null;
			}
			object item = GetRowItem(rowHandle);
			PropertyDescriptor pd = FindProp(fieldName);
			if(item == null || pd == null) return null;
			return pd.GetValue(item);
		}

		/// <summary>Writes a value into a row, raising CellValueChanging before and CellValueChanged after.</summary>
		public void SetRowCellValue(int rowHandle, GridColumn column, object value) {
			object item = GetRowItem(rowHandle);
			PropertyDescriptor pd = column == null ? null : FindProp(column.FieldName);
			if(item == null || pd == null) return;
			if(value == null) value = DBNull.Value;
			if(CellValueChanging != null) CellValueChanging(this, new CellValueChangedEventArgs(rowHandle, column, value));
			pd.SetValue(item, value);
			if(item is IEditableObject) pendingEditItem = item;
			if(CellValueChanged != null) CellValueChanged(this, new CellValueChangedEventArgs(rowHandle, column, value));
			// the editor open on the cell (a button editor whose picker wrote the value) shows it
			if(activeEditor != null && rowHandle == editorHandle && column == editorColumn) EditorBridge.SetValue(activeEditor, value);
			if(host != null) host.InvalidateRow(rowHandle);
		}

		/// <summary>The text the cell shows.</summary>
		public string GetRowCellDisplayText(int rowHandle, GridColumn column) {
			if(column == null) return "";
			return FormatCell(GetRowCellValue(rowHandle, column), column, GetCellEdit(rowHandle, column));
		}

		/// <summary>True for a row added to the list and not yet ended.</summary>
		public bool IsNewItemRow(int rowHandle) { return IsNewItem(GetRowItem(rowHandle)); }

		/// <summary>The editor of a cell: the column's ColumnEdit or DefaultEdit, as CustomRowCellEdit decides.</summary>
		internal RepositoryItem GetCellEdit(int rowHandle, GridColumn column) {
			RepositoryItem item = column.ColumnEdit ?? defaultEdit;
			if(CustomRowCellEdit != null && rowHandle >= 0) {
				CustomRowCellEditEventArgs e = new CustomRowCellEditEventArgs(rowHandle, column, item);
				CustomRowCellEdit(this, e);
				item = e.RepositoryItem;
			}
			return item;
		}

		internal string FormatCell(object value, GridColumn column, RepositoryItem item) {
			string text;
			if(item != null && EditorBridge.TryGetListText(item, value, out text)) return text;
			if(ValueCompare.IsNull(value)) return item != null ? EditorBridge.NullText(item) : "";
			if(column.FormatType != FormatTypeEnum.None && value is string) {
				decimal d;
				if(decimal.TryParse((string)value, NumberStyles.Number, CultureInfo.CurrentCulture, out d)) value = d;
			}
			if(column.FormatString.Length > 0 && value is IFormattable) {
				try {
					if(column.FormatString.IndexOf("{0", StringComparison.Ordinal) >= 0) return string.Format(column.FormatString, value);
					return ((IFormattable)value).ToString(column.FormatString, CultureInfo.CurrentCulture);
				} catch(FormatException) { }
			}
			if(item != null) return EditorBridge.GetDisplayText(item, value);
			return Convert.ToString(value, CultureInfo.CurrentCulture);
		}

		internal static bool IsNumeric(Type t) {
			if(t == null) return false;
			t = Nullable.GetUnderlyingType(t) ?? t;
			switch(Type.GetTypeCode(t)) {
				case TypeCode.Byte: case TypeCode.SByte: case TypeCode.Int16: case TypeCode.UInt16:
				case TypeCode.Int32: case TypeCode.UInt32: case TypeCode.Int64: case TypeCode.UInt64:
				case TypeCode.Single: case TypeCode.Double: case TypeCode.Decimal:
					return true;
			}
			return false;
		}

		/// <summary>Converts an editor value to the type of the column; "" and Nothing become DBNull.</summary>
		static object ConvertToColumn(object value, GridColumn column) {
			Type t = column.ColumnType;
			if(value == null || value is DBNull) return DBNull.Value;
			if(t == typeof(object) || t.IsInstanceOfType(value)) return value;
			Type u = Nullable.GetUnderlyingType(t) ?? t;
			if(value is string && ((string)value).Trim().Length == 0) return DBNull.Value;
			return Convert.ChangeType(value, u, CultureInfo.CurrentCulture);
		}
		#endregion

		#region Focus
		internal int FocusedRowHandleCore { get { return focusedHandle; } }

		public int FocusedRowHandle {
			get { EnsureRows(); return focusedHandle; }
			set {
				EnsureRows();
				if(value >= dataRows.Count) value = dataRows.Count - 1;
				if(value < InvalidRowHandle && GroupOf(value) == null) value = InvalidRowHandle;
				if(value == focusedHandle) return;
				SetFocusedHandle(value, true);
			}
		}

		/// <summary>Moves the focus, moving the CurrencyManager along when updateCurrency.</summary>
		internal void SetFocusedHandle(int handle, bool updateCurrency) {
			int prev = focusedHandle;
			if(activeEditor != null) CloseEditor();
			if(activeEditor != null) HideEditor();
			EndRowEdit();
			focusedHandle = handle;
			if(updateCurrency && currency != null && handle >= 0 && handle < dataRows.Count) {
				int index = dataRows[handle];
				if(currency.Position != index) {
					settingCurrency = true;
					try { currency.Position = index; } finally { settingCurrency = false; }
				}
			}
			RevealRow(handle);
			if(host != null) host.ShowFocus();
			// the row the list's AddNew is adding is focused without the event: the form fills it in, and
			// a handler that sends the focus back to the previous row (ValidateRow) would end it blank
			if(FocusedRowChanged != null && !IsNewItem(GetRowItem(handle))) FocusedRowChanged(this, new FocusedRowChangedEventArgs(prev, handle));
		}

		/// <summary>Ends the edit of the row the view wrote into, raising InvalidRowException when the row refuses it.</summary>
		void EndRowEdit() {
			IEditableObject eo = pendingEditItem as IEditableObject;
			pendingEditItem = null;
			if(eo == null) return;
			try {
				eo.EndEdit();
			} catch(Exception ex) {
				InvalidRowExceptionEventArgs e = new InvalidRowExceptionEventArgs(ex, HandleOfItem(eo));
				if(InvalidRowException != null) InvalidRowException(this, e);
				if(e.DisplayError) MessageBox.Show(ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error);
				if(e.CancelRowUpdate) eo.CancelEdit();
			}
		}

		/// <summary>Until a column is focused, the first shown column has the focus.</summary>
		public GridColumn FocusedColumn {
			get { return focusedColumn ?? (columns.Shown.Count > 0 ? columns.Shown[0] : null); }
			set {
				if(value == focusedColumn) return;
				if(activeEditor != null) CloseEditor();
				if(activeEditor != null) HideEditor();
				GridColumn prev = focusedColumn;
				focusedColumn = value;
				if(host != null) host.ShowFocus();
				if(FocusedColumnChanged != null) FocusedColumnChanged(this, new FocusedColumnChangedEventArgs(prev, value));
			}
		}

		/// <summary>Clears the highlighted selection; the focused row stays.</summary>
		public void CancelSelection() {
			if(host != null) host.ClearSelection();
		}
		#endregion

		#region Editing
		/// <summary>The editor open in the focused cell, or Nothing.</summary>
		public BaseEdit ActiveEditor { get { return activeEditor; } }

		internal bool AllowUserEdit { get { return HasBehavior(EditableFlag) || HasBehavior(BehaviorOptionsFlags.AllowEnterEditor); } }

		/// <summary>Opens the editor of the focused cell; a read-only item's editor keeps the cell's value (PostEditor).</summary>
		public void ShowEditor() {
			EnsureRows();
			if(activeEditor != null) return;
			GridColumn column = focusedColumn;
			if(column == null && columns.Shown.Count > 0) column = columns.Shown[0];
			if(focusedHandle < 0 || focusedHandle >= dataRows.Count || column == null) return;
			RepositoryItem item = GetCellEdit(focusedHandle, column) ?? EditorBridge.DefaultItem;
			BaseEdit editor = EditorBridge.CreateEditor(item);
			if(editor == null) return;
			EditorBridge.SetValue(editor, GetRowCellValue(focusedHandle, column));
			activeEditor = editor;
			activeItem = item;
			editorHandle = focusedHandle;
			editorColumn = column;
			if(focusedColumn != column) focusedColumn = column;
			if(host != null) host.PlaceEditor(editor, editorHandle, column);
			if(ShownEditor != null) ShownEditor(this, EventArgs.Empty);
		}

		/// <summary>Writes the editor's value into the cell and closes the editor.</summary>
		public void CloseEditor() {
			if(activeEditor == null) return;
			if(PostEditor()) HideEditor();
		}

		/// <summary>Closes the editor without writing its value.</summary>
		public void HideEditor() {
			if(activeEditor == null) return;
			BaseEdit editor = activeEditor;
			activeEditor = null;
			activeItem = null;
			editorHandle = InvalidRowHandle;
			editorColumn = null;
			if(host != null) host.RemoveEditor(editor);
			editor.Dispose();
			if(HiddenEditor != null) HiddenEditor(this, EventArgs.Empty);
		}

		/// <summary>
		/// Validates the editor's value (ValidatingEditor, then conversion to the column's type) and
		/// writes it; False when the value is refused and the editor stays open.
		/// </summary>
		bool PostEditor() {
			if(EditorBridge.IsReadOnly(activeItem)) return true;
			object value = EditorBridge.GetValue(activeEditor);
			ValidatingEditorEventArgs ve = new ValidatingEditorEventArgs(value);
			if(ValidatingEditor != null) ValidatingEditor(this, ve);
			object newValue = null;
			Exception error = null;
			string errorText = null;
			if(!ve.Valid) {
				errorText = string.IsNullOrEmpty(ve.ErrorText) ? "Valore non valido" : ve.ErrorText;
			} else {
				try { newValue = ConvertToColumn(ve.Value, editorColumn); } catch(Exception ex) { error = ex; errorText = ex.Message; }
			}
			if(errorText != null) {
				InvalidValueExceptionEventArgs ie = new InvalidValueExceptionEventArgs(error, errorText, ve.Value);
				if(InvalidValueException != null) InvalidValueException(this, ie);
				if(ie.DisplayError) {
					MessageBox.Show(ie.ErrorText, "", MessageBoxButtons.OK, MessageBoxIcon.Error);
					if(host != null) host.FocusEditor(activeEditor);
					return false;
				}
				try { newValue = ConvertToColumn(ie.Value, editorColumn); } catch(Exception) { return true; }
			}
			object old = GetRowCellValue(editorHandle, editorColumn);
			if(!Equals(old, newValue)) SetRowCellValue(editorHandle, editorColumn, newValue);
			return true;
		}

		/// <summary>Turns a check cell over (a click on it in an editable view).</summary>
		internal void ToggleCheckCell(int handle, GridColumn column, RepositoryItem item) {
			object v = GetRowCellValue(handle, column);
			object next = EditorBridge.NextCheckValue(item, v);
			ValidatingEditorEventArgs ve = new ValidatingEditorEventArgs(next);
			if(ValidatingEditor != null) ValidatingEditor(this, ve);
			if(!ve.Valid) return;
			try { SetRowCellValue(handle, column, ConvertToColumn(ve.Value, column)); } catch(FormatException) { } catch(InvalidCastException) { }
		}
		#endregion

		#region Master-detail
		/// <summary>The first relation of the row's table that the grid has a detail view for.</summary>
		DataRelation DetailRelation(int rowHandle) {
			DataRowView drv = GetRowItem(rowHandle) as DataRowView;
			if(drv == null || GridControl == null || GridControl.LevelDefaults.Count == 0) return null;
			foreach(DataRelation r in drv.Row.Table.ChildRelations) {
				if(GridControl.LevelDefaults.Contains(r.RelationName) && GridControl.LevelDefaults[r.RelationName] is GridView) return r;
			}
			return null;
		}

		/// <summary>True when the row has a relation the grid shows details for (no event raised).</summary>
		internal bool HasDetail(int rowHandle) { return DetailRelation(rowHandle) != null; }

		/// <summary>
		/// Whether a master row gets its expand button: an expanded row always, another one when it
		/// has detail rows (as MasterRowEmpty decides).
		/// </summary>
		internal bool ShowsExpandButton(int rowHandle) {
			if(GetMasterRowExpanded(rowHandle)) return true;
			return HasDetail(rowHandle) && CanExpandMasterRow(rowHandle);
		}

		internal bool HasDetailLevels {
			get {
				DataView dv = list as DataView;
				if(dv == null || dv.Table == null || GridControl == null) return false;
				foreach(DataRelation r in dv.Table.ChildRelations) if(GridControl.LevelDefaults.Contains(r.RelationName)) return true;
				return false;
			}
		}

		/// <summary>True when the row has detail rows (MasterRowEmpty may say otherwise).</summary>
		public bool CanExpandMasterRow(int rowHandle) {
			DataRelation rel = DetailRelation(rowHandle);
			if(rel == null) return false;
			DataRow row = GetDataRow(rowHandle);
			bool empty = row.RowState == DataRowState.Detached || row.RowState == DataRowState.Deleted || row.GetChildRows(rel).Length == 0;
			MasterRowEmptyEventArgs e = new MasterRowEmptyEventArgs(rowHandle, 0, empty);
			if(MasterRowEmpty != null) MasterRowEmpty(this, e);
			return !e.IsEmpty;
		}

		public bool GetMasterRowExpanded(int rowHandle) {
			object item = GetRowItem(rowHandle);
			return item != null && ReferenceEquals(item, expandedItem);
		}

		/// <summary>Shows (or hides) the detail view of a master row under this view.</summary>
		public void SetMasterRowExpanded(int rowHandle, bool expanded) {
			if(!expanded) {
				if(GetMasterRowExpanded(rowHandle)) CollapseMasterRow();
				return;
			}
			if(GetMasterRowExpanded(rowHandle)) return;
			DataRelation rel = DetailRelation(rowHandle);
			if(rel == null) return;
			MasterRowCanExpandEventArgs ce = new MasterRowCanExpandEventArgs(rowHandle, 0);
			if(MasterRowExpanding != null) MasterRowExpanding(this, ce);
			if(!ce.Allow || !CanExpandMasterRow(rowHandle)) return;
			if(expandedItem != null) CollapseMasterRow();
			GridView detail = (GridView)GridControl.LevelDefaults[rel.RelationName];
			DataRowView drv = (DataRowView)GetRowItem(rowHandle);
			DataView child = drv.CreateChildView(rel);
			expandedItem = drv;
			expandedDetail = detail;
			detail.Attach(GridControl, this, rel.RelationName, DetailLevel + 1);
			detail.SetDataList(child, ((ITypedList)child).GetItemProperties(null), null);
			GridControl.ShowDetail(this, detail);
			GridControl.RaiseViewRegistered(detail);
			if(host != null) host.InvalidateRow(rowHandle);
			if(MasterRowExpanded != null) MasterRowExpanded(this, new CustomMasterRowEventArgs(rowHandle, 0));
		}

		/// <summary>The detail view shown under a master row, or Nothing when the row is not expanded.</summary>
		public BaseView GetDetailView(int rowHandle, int relationIndex) {
			return GetMasterRowExpanded(rowHandle) ? expandedDetail : null;
		}

		/// <summary>The handle of the row whose detail view is shown, or InvalidRowHandle.</summary>
		internal int ExpandedRowHandle { get { return expandedItem == null ? InvalidRowHandle : HandleOfItem(expandedItem); } }

		/// <summary>Gives this view the keyboard focus of its grid.</summary>
		public void Focus() {
			if(GridControl != null) GridControl.OnViewEntered(this);
		}

		/// <summary>Hides the detail view of the expanded master row, if any.</summary>
		internal void CollapseMasterRow() {
			if(expandedItem == null) return;
			int handle = HandleOfItem(expandedItem);
			GridView detail = expandedDetail;
			expandedItem = null;
			expandedDetail = null;
			if(detail != null) {
				detail.HideEditor();
				detail.CollapseMasterRow();
				detail.SetDataList(null, null, null);
			}
			if(GridControl != null) GridControl.CollapseDetails(this);
			if(host != null) host.Invalidate();
			if(MasterRowCollapsed != null) MasterRowCollapsed(this, new CustomMasterRowEventArgs(handle, 0));
		}
		#endregion

		#region Summaries
		/// <summary>
		/// Sum of a field over the rows of a group (all rows when group is Nothing), from their
		/// committed values: a row being added counts once it is ended.
		/// </summary>
		internal object CalcSummary(GridSummaryItem item, GroupInfo group) {
			EnsureRows();
			PropertyDescriptor pd = FindProp(item.FieldName);
			if(pd == null || item.SummaryType != SummaryItemType.Sum) return null;
			IEnumerable<int> handles = group != null ? (IEnumerable<int>)group.Handles : AllHandles();
			decimal sum = 0;
			foreach(int h in handles) {
				object v = CommittedValue(itemAtIndex[dataRows[h]], pd);
				if(ValueCompare.IsNull(v)) continue;
				try { sum += Convert.ToDecimal(v, CultureInfo.InvariantCulture); } catch(FormatException) { } catch(InvalidCastException) { }
			}
			return sum;
		}

		IEnumerable<int> AllHandles() {
			for(int h = 0; h < dataRows.Count; h++) yield return h;
		}

		static object CommittedValue(object item, PropertyDescriptor pd) {
			DataRowView drv = item as DataRowView;
			if(drv == null) return item == null ? null : pd.GetValue(item);
			DataRow row = drv.Row;
			DataColumn c = row.Table.Columns[pd.Name];
			if(c == null) return pd.GetValue(item);
			if(row.RowState == DataRowState.Detached || !row.HasVersion(DataRowVersion.Current)) return null;
			return row[c, DataRowVersion.Current];
		}

		internal bool HasFooter {
			get {
				if(!HasView(ViewOptionsFlags.ShowFooter) && !HasView(ViewOptionsFlags.CalcSummaries)) return false;
				foreach(GridColumn c in columns) if(c.HasSummary) return true;
				return false;
			}
		}
		#endregion

		#region Layout
		public override void Invalidate() {
			if(host != null && !IsUpdating) host.Invalidate();
		}

		/// <summary>Invalidates the data rows so that they are drawn again.</summary>
		public void InvalidateRows() { Invalidate(); }

		public override void LayoutChanged() {
			if(host != null && !IsUpdating) host.SyncLayout();
		}

		/// <summary>Widens each shown column to its caption and longest cell text.</summary>
		public void BestFitColumns() {
			EnsureRows();
			Font font = host != null ? host.Font : Control.DefaultFont;
			BeginUpdate();
			try {
				foreach(GridColumn c in columns.Shown) {
					int w = TextRenderer.MeasureText(c.Caption ?? "", font).Width + 16;
					int n = Math.Min(dataRows.Count, 1000);
					for(int h = 0; h < n; h++) w = Math.Max(w, TextRenderer.MeasureText(GetRowCellDisplayText(h, c), font).Width + 8);
					c.Width = w;
				}
			} finally {
				EndUpdate();
			}
		}

		/// <summary>What lies at a point of the view (client coordinates of the view's grid).</summary>
		public GridHitInfo CalcHitInfo(Point point) {
			if(host == null) return new GridHitInfo(GridHitTest.None, InvalidRowHandle, null);
			return host.HitTest(point);
		}
		#endregion

		#region Raised by the host
		internal void RaiseCustomDrawCell(RowCellCustomDrawEventArgs e) { if(CustomDrawCell != null) CustomDrawCell(this, e); }
		internal bool HasCustomDrawCell { get { return CustomDrawCell != null; } }
		internal void RaiseCustomDrawColumnHeader(ColumnHeaderCustomDrawEventArgs e) { if(CustomDrawColumnHeader != null) CustomDrawColumnHeader(this, e); }
		internal bool HasCustomDrawColumnHeader { get { return CustomDrawColumnHeader != null; } }
		internal ViewStyle RaiseRowCellStyle(int rowHandle, GridColumn column) {
			if(RowCellStyle == null) return null;
			RowCellStyleEventArgs e = new RowCellStyleEventArgs(rowHandle, column);
			RowCellStyle(this, e);
			return e.CellStyle;
		}
		internal bool HasCalcRowHeight { get { return CalcRowHeight != null; } }
		internal int RaiseCalcRowHeight(int rowHandle, int height) {
			if(CalcRowHeight == null) return height;
			RowHeightEventArgs e = new RowHeightEventArgs(rowHandle, height);
			CalcRowHeight(this, e);
			return e.RowHeight;
		}
		internal GridMenuEventArgs RaiseShowGridMenu(Point p) {
			GridMenuEventArgs e = new GridMenuEventArgs(null, p);
			if(ShowGridMenu != null) ShowGridMenu(this, e);
			return e;
		}
		internal void RaiseTopRowChanged() { if(TopRowChanged != null) TopRowChanged(this, EventArgs.Empty); }
		internal void RaiseDoubleClick() { if(DoubleClick != null) DoubleClick(this, EventArgs.Empty); }
		internal void RaiseKeyDown(KeyEventArgs e) { if(KeyDown != null) KeyDown(this, e); }
		internal void RaiseMouseDown(MouseEventArgs e) { if(MouseDown != null) MouseDown(this, e); }
		#endregion

		protected override void Dispose(bool disposing) {
			if(disposing) Detach();
			base.Dispose(disposing);
		}
	}

	/// <summary>Styles of the parts of a view by name; an unset part takes the grid's style of that name or a default.</summary>
	public class ViewStyleCollection {
		readonly Dictionary<string, ViewStyle> items = new Dictionary<string, ViewStyle>();
		readonly GridView view;
		internal ViewStyleCollection(GridView view) { this.view = view; }

		public ViewStyle this[string name] {
			get {
				ViewStyle s;
				if(items.TryGetValue(name, out s)) return s;
				if(view.GridControl != null && view.GridControl.Styles.Contains(name)) return view.GridControl.Styles[name];
				s = StyleUtil.DefaultStyle(name);
				items[name] = s;
				return s;
			}
			set {
				items[name] = value;
				view.Invalidate();
			}
		}
	}
}
