// Stand-in for the outside grid library DevExpress.XtraGrid (not available): summary items, the
// totals a view computes over its rows (column footers and group rows).
using System;
using System.Collections;
using System.Collections.Generic;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Grid;

namespace DevExpress.XtraGrid {
	/// <summary>
	/// One summary: the aggregate SummaryType of the field FieldName, shown with DisplayFormat
	/// (a composite format such as "Totale {0:n0}") under or in the column ShowInColumn.
	/// </summary>
	public class GridSummaryItem {
		SummaryItemType summaryType;
		string fieldName, displayFormat = "";
		GridColumn showInColumn;
		readonly GridColumn column;
		internal GridView Owner;

		public GridSummaryItem() { }
		public GridSummaryItem(SummaryItemType summaryType, string fieldName, GridColumn showInColumn) {
			this.summaryType = summaryType;
			this.fieldName = fieldName;
			this.showInColumn = showInColumn;
		}
		/// <summary>The footer item of a column.</summary>
		internal GridSummaryItem(GridColumn column) { this.column = column; }

		public SummaryItemType SummaryType {
			get { return summaryType; }
			set { summaryType = value; Changed(); }
		}
		public string FieldName {
			get { return column != null ? column.FieldName : fieldName; }
			set { fieldName = value; Changed(); }
		}
		public GridColumn ShowInColumn {
			get { return column ?? showInColumn; }
			set { showInColumn = value; Changed(); }
		}
		public string DisplayFormat {
			get { return displayFormat; }
			set { displayFormat = value ?? ""; Changed(); }
		}
		/// <summary>The aggregate over all the rows the view shows, computed when read.</summary>
		public object SummaryValue {
			get {
				GridView view = column != null ? column.View : Owner;
				if(view == null || summaryType == SummaryItemType.None) return null;
				return view.CalcSummary(this, null);
			}
		}
		/// <summary>The text shown for a computed value.</summary>
		internal string FormatValue(object value) {
			GridColumn c = ShowInColumn;
			if(displayFormat.Length > 0) {
				try { return string.Format(displayFormat, value); } catch(FormatException) { return displayFormat; }
			}
			if(c != null && c.FormatString.Length > 0 && value is IFormattable)
				return ((IFormattable)value).ToString(c.FormatString, null);
			return Convert.ToString(value);
		}
		void Changed() {
			GridView view = column != null ? column.View : Owner;
			if(view != null) view.LayoutChanged();
		}
	}

	/// <summary>A list of summary items, such as the group summary of a view.</summary>
	public class GridSummaryItems : IEnumerable {
		readonly List<GridSummaryItem> items = new List<GridSummaryItem>();
		readonly GridView view;

		/// <summary>A free-standing list; owner is only the object that keeps it.</summary>
		public GridSummaryItems(object owner) { view = owner as GridView; }

		public int Count { get { return items.Count; } }
		public GridSummaryItem this[int index] { get { return items[index]; } }
		public GridSummaryItem Add(SummaryItemType summaryType, string fieldName, GridColumn showInColumn) {
			GridSummaryItem item = new GridSummaryItem(summaryType, fieldName, showInColumn);
			item.Owner = view;
			items.Add(item);
			if(view != null) view.LayoutChanged();
			return item;
		}
		public void Clear() {
			items.Clear();
			if(view != null) view.LayoutChanged();
		}
		public IEnumerator GetEnumerator() { return items.GetEnumerator(); }
	}
}
