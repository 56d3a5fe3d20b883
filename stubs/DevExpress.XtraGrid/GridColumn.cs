// Stand-in for the outside grid library DevExpress.XtraGrid (not available): the columns of a
// GridView, their filters and their footer summary.
using System;
using System.Collections;
using System.Collections.Generic;
using DevExpress.XtraGrid.Views.Grid;
using DorleMex.Utils;
using DorleMex.XtraEditors.Repository;

namespace DevExpress.XtraGrid.Columns {
	/// <summary>
	/// A filter on one column. FilterString is a DataView RowFilter expression, such as
	/// "Codice Like 'AB%'" or "Importo>=10".
	/// </summary>
	public class ColumnFilterInfo {
		public ColumnFilterInfo(ColumnFilterType type, object value, string filterString) {
			Type = type;
			Value = value;
			FilterString = filterString;
		}
		public ColumnFilterType Type { get; }
		public object Value { get; }
		public string FilterString { get; }
	}

	/// <summary>One column of a GridView, bound to the field FieldName of the rows.</summary>
	public class GridColumn {
		string caption, fieldName, formatString = "", styleName;
		int width = 75, groupIndex = -1, sortIndex = -1;
		ColumnSortOrder sortOrder = ColumnSortOrder.None;
		RepositoryItem columnEdit;
		FormatTypeEnum formatType = FormatTypeEnum.None;
		ColumnFilterInfo filterInfo;
		ColumnOptions options = ColumnOptions.CanSorted | ColumnOptions.CanGrouped | ColumnOptions.ShowInCustomizationForm;
		GridSummaryItem summaryItem;

		public GridColumn() { }

		internal GridView View { get; set; }
		internal Type DataType { get; set; }

		public string FieldName {
			get { return fieldName; }
			set { fieldName = value; Changed(); }
		}
		public string Caption {
			get { return caption ?? fieldName; }
			set { caption = value; Changed(); }
		}
		/// <summary>Position among the shown columns; -1 hides the column.</summary>
		public int VisibleIndex {
			get { return View == null ? -1 : View.Columns.VisibleIndexOf(this); }
			set { if(View != null) View.Columns.SetVisibleIndex(this, value); }
		}
		/// <summary>Index of the column in its collection.</summary>
		public int AbsoluteIndex { get { return View == null ? -1 : View.Columns.IndexOf(this); } }
		public int ColumnHandle { get { return AbsoluteIndex; } }
		/// <summary>Type of the bound field.</summary>
		public Type ColumnType { get { return DataType ?? typeof(object); } }
		public int Width {
			get { return width; }
			set { width = Math.Max(value, 1); Changed(); }
		}
		/// <summary>Editor that shows and edits the cells; the view's DefaultEdit when Nothing.</summary>
		public RepositoryItem ColumnEdit {
			get { return columnEdit; }
			set { columnEdit = value; Changed(); }
		}
		public FormatTypeEnum FormatType {
			get { return formatType; }
			set { formatType = value; Changed(); }
		}
		/// <summary>.NET format string for the values, e.g. "#,##0.00".</summary>
		public string FormatString {
			get { return formatString; }
			set { formatString = value ?? ""; Changed(); }
		}
		/// <summary>Grouping level of the column; -1 when the rows are not grouped by it.</summary>
		public int GroupIndex {
			get { return groupIndex; }
			set { groupIndex = value; DataChanged(); }
		}
		public ColumnSortOrder SortOrder {
			get { return sortOrder; }
			set {
				sortOrder = value;
				// A column sorted without an explicit position sorts after those already sorted.
				if(value != ColumnSortOrder.None && sortIndex < 0 && View != null) sortIndex = View.Columns.NextSortIndex(this);
				if(value == ColumnSortOrder.None) sortIndex = -1;
				DataChanged();
			}
		}
		/// <summary>Position of the column among the sort keys.</summary>
		public int SortIndex {
			get { return sortIndex; }
			set { sortIndex = value; DataChanged(); }
		}
		public ColumnOptions Options {
			get { return options; }
			set { options = value; }
		}
		/// <summary>Name of a style of the grid's Styles applied to the column's cells.</summary>
		public string StyleName {
			get { return styleName; }
			set { styleName = value; Changed(); }
		}
		/// <summary>The style named by StyleName, or Nothing.</summary>
		public ViewStyle Style {
			get {
				if(string.IsNullOrEmpty(styleName) || View == null || View.GridControl == null) return null;
				return View.GridControl.Styles[styleName];
			}
		}
		public ColumnFilterInfo FilterInfo {
			get { return filterInfo; }
			set { filterInfo = value; if(View != null) View.OnColumnFilterChanged(); }
		}
		public void ClearFilter() {
			if(filterInfo == null) return;
			FilterInfo = null;
		}
		/// <summary>Footer summary of the column.</summary>
		public GridSummaryItem SummaryItem {
			get {
				if(summaryItem == null) summaryItem = new GridSummaryItem(this);
				return summaryItem;
			}
		}
		internal bool HasSummary { get { return summaryItem != null && summaryItem.SummaryType != SummaryItemType.None; } }

		void Changed() { if(View != null) View.LayoutChanged(); }
		void DataChanged() { if(View != null) View.RefreshData(); }

		public override string ToString() { return Caption; }
	}

	/// <summary>The columns of a view, looked up by position or by field name.</summary>
	public class GridColumnCollection : IEnumerable {
		readonly List<GridColumn> items = new List<GridColumn>();
		readonly List<GridColumn> shown = new List<GridColumn>();
		readonly GridView view;

		internal GridColumnCollection(GridView view) { this.view = view; }

		public int Count { get { return items.Count; } }
		public GridColumn this[int index] { get { return index >= 0 && index < items.Count ? items[index] : null; } }
		/// <summary>The column bound to a field (case-insensitive), or Nothing.</summary>
		public GridColumn this[string fieldName] {
			get {
				foreach(GridColumn c in items) if(string.Equals(c.FieldName, fieldName, StringComparison.Ordinal)) return c;
				foreach(GridColumn c in items) if(string.Equals(c.FieldName, fieldName, StringComparison.OrdinalIgnoreCase)) return c;
				return null;
			}
		}
		public GridColumn Add(GridColumn column) {
			column.View = view;
			items.Add(column);
			shown.Add(column);
			view.LayoutChanged();
			return column;
		}
		public void Remove(GridColumn column) {
			items.Remove(column);
			shown.Remove(column);
			column.View = null;
			view.LayoutChanged();
		}
		public bool Contains(GridColumn column) { return items.Contains(column); }
		public void Clear() {
			foreach(GridColumn c in items) c.View = null;
			items.Clear();
			shown.Clear();
			view.LayoutChanged();
		}
		public int IndexOf(GridColumn column) { return items.IndexOf(column); }
		public IEnumerator GetEnumerator() { return items.GetEnumerator(); }

		internal IList<GridColumn> Shown { get { return shown; } }
		internal int VisibleIndexOf(GridColumn column) { return shown.IndexOf(column); }
		internal void SetVisibleIndex(GridColumn column, int index) {
			shown.Remove(column);
			if(index >= 0) shown.Insert(Math.Min(index, shown.Count), column);
			view.LayoutChanged();
		}
		internal int NextSortIndex(GridColumn except) {
			int n = 0;
			foreach(GridColumn c in items) if(c != except && c.SortOrder != ColumnSortOrder.None) n++;
			return n;
		}
		internal void AddCore(GridColumn column) {
			column.View = view;
			items.Add(column);
			shown.Add(column);
		}
		internal void ClearCore() {
			foreach(GridColumn c in items) c.View = null;
			items.Clear();
			shown.Clear();
		}
	}
}
