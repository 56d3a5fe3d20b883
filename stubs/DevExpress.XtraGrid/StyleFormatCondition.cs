// Stand-in for the outside grid library DevExpress.XtraGrid (not available): conditional
// formatting, a style applied to the cells or rows whose value meets a condition.
using System;
using System.Collections;
using System.Collections.Generic;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Base;
using DorleMex.Utils;

namespace DevExpress.XtraGrid {
	/// <summary>
	/// Applies a style where the value of Column meets Condition against Value1: to the whole row
	/// when ApplyToRow, else to the cell of Column only. The style is the one given, or else the
	/// style named StyleName in the grid's Styles.
	/// </summary>
	public class StyleFormatCondition {
		public StyleFormatCondition(FormatConditionEnum condition, ViewStyle style, string styleName, object value1, object value2, GridColumn column, bool applyToRow) {
			Condition = condition;
			Style = style;
			StyleName = styleName;
			Value1 = value1;
			Value2 = value2;
			Column = column;
			ApplyToRow = applyToRow;
		}
		public FormatConditionEnum Condition { get; set; }
		public ViewStyle Style { get; set; }
		public string StyleName { get; set; }
		public object Value1 { get; set; }
		public object Value2 { get; set; }
		public GridColumn Column { get; set; }
		public bool ApplyToRow { get; set; }

		internal bool Matches(object value) {
			int cmp;
			if(!ValueCompare.TryCompare(value, Value1, out cmp)) return false;
			switch(Condition) {
				case FormatConditionEnum.Equal: return cmp == 0;
				case FormatConditionEnum.Greater: return cmp > 0;
			}
			return false;
		}
	}

	/// <summary>The format conditions of a view, applied in the order they were added.</summary>
	public class StyleFormatConditionCollection : IEnumerable {
		readonly List<StyleFormatCondition> items = new List<StyleFormatCondition>();
		readonly BaseView view;
		internal StyleFormatConditionCollection(BaseView view) { this.view = view; }

		public int Count { get { return items.Count; } }
		public StyleFormatCondition this[int index] { get { return items[index]; } }
		public int Add(StyleFormatCondition condition) {
			items.Add(condition);
			view.Invalidate();
			return items.Count - 1;
		}
		public void AddRange(StyleFormatCondition[] conditions) {
			items.AddRange(conditions);
			view.Invalidate();
		}
		public void Clear() {
			items.Clear();
			view.Invalidate();
		}
		public IEnumerator GetEnumerator() { return items.GetEnumerator(); }
	}

	/// <summary>Compares cell values with values given in code (numbers of any type, text, dates).</summary>
	internal static class ValueCompare {
		internal static bool IsNull(object v) { return v == null || v is DBNull; }

		internal static bool TryCompare(object a, object b, out int result) {
			result = 0;
			if(IsNull(a) || IsNull(b)) {
				result = IsNull(a) == IsNull(b) ? 0 : (IsNull(a) ? -1 : 1);
				return IsNull(a) && IsNull(b);
			}
			if(a is string && b is string) { result = string.Compare((string)a, (string)b, StringComparison.CurrentCulture); return true; }
			decimal da, db;
			if(ToDecimal(a, out da) && ToDecimal(b, out db)) { result = da.CompareTo(db); return true; }
			if(a is DateTime && b is DateTime) { result = ((DateTime)a).CompareTo((DateTime)b); return true; }
			result = string.Compare(Convert.ToString(a), Convert.ToString(b), StringComparison.CurrentCulture);
			return true;
		}

		/// <summary>Sort order of two cell values; nulls come first.</summary>
		internal static int Compare(object a, object b) {
			if(IsNull(a) || IsNull(b)) return IsNull(a) == IsNull(b) ? 0 : (IsNull(a) ? -1 : 1);
			int r;
			TryCompare(a, b, out r);
			return r;
		}

		static bool ToDecimal(object v, out decimal d) {
			d = 0;
			if(v is string || v is bool || v is DateTime || v is char) {
				string s = v as string;
				return s != null && decimal.TryParse(s, System.Globalization.NumberStyles.Number, System.Globalization.CultureInfo.InvariantCulture, out d);
			}
			if(v is IConvertible) {
				try { d = Convert.ToDecimal(v); return true; } catch(Exception) { return false; }
			}
			return false;
		}
	}
}
