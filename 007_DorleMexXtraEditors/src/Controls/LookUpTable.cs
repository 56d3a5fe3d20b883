using System;
using System.Collections;
using System.Drawing;
using DorleMex.Utils;

namespace DorleMex.XtraEditors.Controls {
	/// <summary>
	/// Columns shown in a lookup popup. The indexer gives null outside the list.
	/// </summary>
	internal class LookUpColumnCollection : ArrayList {
		public new LookUpColumnInfo this[int index] {
			get { return index >= 0 && index < Count ? base[index] as LookUpColumnInfo : null; }
			set { base[index] = value; }
		}
	}
	/// <summary>
	/// Incremental search state of a lookup popup: the column searched and the text typed.
	/// </summary>
	internal class LookUpSearchInfo {
		internal int columnIndex = 0;
		internal string searchValue = string.Empty;
		internal void Reset() {
			columnIndex = 0;
			searchValue = string.Empty;
		}
	}
	/// <summary>
	/// What a lookup editor and its popup know of the rows: the visible columns, the position of
	/// every field of the data source, the row of the current value, the row height and how many
	/// rows fit.
	/// </summary>
	internal class TableInfo {
		internal LookUpColumnCollection Columns = new LookUpColumnCollection();
		internal ArrayList Indexes = new ArrayList();
		internal LookUpSearchInfo SearchInfo = new LookUpSearchInfo();
		internal int RowHeight = 16;
		internal int ValueIndex = -1;
		internal int VisibleRowCount = 0;
		internal int DisplayColumnIndex = 0;
		internal void Clear() {
			Columns.Clear();
			Indexes.Clear();
			ValueIndex = -1;
			VisibleRowCount = 0;
			DisplayColumnIndex = 0;
		}
	}
	/// <summary>
	/// The texts of one row as the popup shows them.
	/// </summary>
	internal class RowInfo {
		internal int RowIndex = -1;
		internal ArrayList Cells = new ArrayList();
	}

	/// <summary>
	/// Text height and widest day number of the date popup for its style.
	/// </summary>
	public class DateTextSizes {
		internal int textHeight = 0;
		internal int dayWidth = 0;
		public void Recalc(Graphics g, AppearanceObject style) {
			if(g == null || style == null) return;
			SizeF s = style.CalcTextSize(g, "00", 0);
			textHeight = (int)Math.Ceiling(s.Height);
			dayWidth = (int)Math.Ceiling(s.Width);
		}
	}

	/// <summary>
	/// Trace output of the controls, seen in a debugger's output window.
	/// </summary>
	internal class DBG {
		internal static readonly DBG dbg = new DBG();
		internal void WriteString(string s) {
			System.Diagnostics.Debug.WriteLine(s);
		}
	}
}
