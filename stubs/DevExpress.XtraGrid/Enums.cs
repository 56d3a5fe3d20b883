// Stand-in for the outside grid library DevExpress.XtraGrid (not available): the enumerations the
// suite's VB code names. The flag values are this stand-in's own; the numeric values that the VB
// code casts (BehaviorOptions 16 and 131072, ViewOptions 8, 128, 256 and 2048) keep the meaning
// the calling code gives them in its comments.
using System;

namespace DevExpress.XtraGrid {
	/// <summary>Sort direction of a column.</summary>
	public enum ColumnSortOrder { None = 0, Ascending = 1, Descending = 2 }

	/// <summary>Comparison a StyleFormatCondition applies between a cell value and Value1.</summary>
	public enum FormatConditionEnum { Equal = 0, Greater = 1 }

	/// <summary>Aggregate a summary item computes over the rows of a view or group.</summary>
	public enum SummaryItemType { None = 0, Sum = 1 }
}

namespace DevExpress.XtraGrid.Columns {
	/// <summary>How the column's values are read before FormatString formats them: Numeric and eCurrency read text as a number.</summary>
	public enum FormatTypeEnum { None = 0, Numeric = 1, eCurrency = 2 }

	/// <summary>What the user may do with a column.</summary>
	[Flags]
	public enum ColumnOptions {
		CanSorted = 1,
		CanGrouped = 2,
		ShowInCustomizationForm = 4
	}

	/// <summary>Kind of a ColumnFilterInfo; 1 is a filter string in DataView RowFilter syntax.</summary>
	public enum ColumnFilterType { None = 0, Custom = 1 }
}

namespace DevExpress.XtraGrid.Views.Grid {
	/// <summary>Behaviour switches of a GridView.</summary>
	[Flags]
	public enum BehaviorOptionsFlags {
		/// <summary>Enter and F2 open the editor of the focused cell.</summary>
		AllowEnterEditor = 1,
		Columns_AllowGroup = 2,
		/// <summary>A click on a column header sorts by that column.</summary>
		Columns_AllowSort = 4,
		/// <summary>Group rows can be collapsed and expanded by the user.</summary>
		Rows_AllowGroupCollapse = 8,
		// 16: cells are edited in place, with the column's editor drawn in the cell (GridView.EditableFlag).
		/// <summary>Typing in a browsing view moves to the first row whose focused cell starts with the typed text.</summary>
		AllowIncrementalSearch = 32,
		/// <summary>The user may resize rows.</summary>
		AllowRowSizing = 64,
		/// <summary>Groups are created expanded.</summary>
		AutoExpandAllGroups = 128,
		Setup = 256,
		GroupCollapse = 512,
		/// <summary>Group rows show the column summaries of their rows as well.</summary>
		ShowSummariesInGroupRows = 1024,
		FieldsCaseInsensitive = 2048,
		/// <summary>Incremental search ignores case.</summary>
		NoCaseSensitiveSearch = 4096,
		AutoGroupProgressive = 8192,
		EnableGroupOptions = 16384,
		AllowFixedGroups = 32768,
		CopyToClipboardWithColumnHeaders = 65536,
		// 131072: the grid paints the column headers itself (GridView.DefaultHeaderPaintFlag).
		Rows_AllowMoveData = 262144,
		AutoTabChangeMaster = 524288,
		SetNewOnClick = 2097152,
		SetNewOnEnterTimeout = 4194304,
		SetNewOnTyping = 16777216,
		SetNewOnCalcEditEnter = 33554432,
		SetNewOnEnter = 67108864
	}

	/// <summary>Display switches of a GridView.</summary>
	[Flags]
	public enum ViewOptionsFlags {
		/// <summary>Shows the row indicator column.</summary>
		ShowIndicator = 1,
		/// <summary>Shows the footer with the column summaries.</summary>
		ShowFooter = 4,
		// 8: AppGrid's own search bar is on (the grid itself ignores it).
		/// <summary>Shows a row under the headers where a filter can be typed for each column.</summary>
		ShowAutoFilterRow = 16,
		CalcSummaries = 32,
		/// <summary>Shows the text of PreviewFieldName under each row.</summary>
		ShowPreview = 64,
		// 128: vertical cell lines (GridView.VertLinesFlag); 256: row height follows the wrapped text (GridView.RowAutoHeightFlag).
		GroupDrawMode = 512,
		FooterInFixedColumn = 1024,
		/// <summary>Horizontal cell lines.</summary>
		ShowHorzLines = 2048,
		/// <summary>Columns share the width of the view.</summary>
		ColumnAutoWidth = 4096,
		/// <summary>Odd rows are drawn with the OddRow style.</summary>
		EnableAppearanceOddRow = 8192,
		AllowChangeColumnParent = 16384,
		ShowPreviewLineNumbers = 32768,
		AutoCalcPreviewLineFlags = 65536,
		BeyondEndShowsFocusedRow = 131072
	}

	/// <summary>How the focused cell is framed.</summary>
	public enum DrawFocusRectStyle { None = 0, CellFocus = 1 }

	/// <summary>Scrolling switches (kept as set).</summary>
	[Flags]
	public enum ScrollStyleFlags { None = 0 }

	/// <summary>When the horizontal scroll bar is shown.</summary>
	public enum ScrollVisibility { Auto = 0, Always = 1, Never = 2 }
}

namespace DevExpress.XtraGrid.Views.Grid.ViewInfo {
	/// <summary>Part of a view under a point.</summary>
	public enum GridHitTest {
		None = 0,
		RowCell = 2,
		RowIndicator = 3,
		GroupRow = 4,
		Footer = 5,
		Column = 7
	}
}
