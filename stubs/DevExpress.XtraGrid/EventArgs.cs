// Stand-in for the outside grid library DevExpress.XtraGrid (not available): the event arguments
// and handlers of the grid control and its views.
using System;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Base;
using DorleMex.Utils;
using DorleMex.XtraEditors.Repository;

namespace DevExpress.XtraGrid {
	public delegate void ViewOperationEventHandler(object sender, ViewOperationEventArgs e);
	/// <summary>A view that the grid has just registered (a detail view being shown).</summary>
	public class ViewOperationEventArgs : EventArgs {
		public ViewOperationEventArgs(BaseView view) { View = view; }
		public BaseView View { get; }
	}

	public delegate void ViewFocusEventHandler(object sender, ViewFocusEventArgs e);
	/// <summary>Keyboard focus moved from PreviousView to View.</summary>
	public class ViewFocusEventArgs : EventArgs {
		public ViewFocusEventArgs(BaseView view, BaseView previousView) { View = view; PreviousView = previousView; }
		public BaseView View { get; }
		public BaseView PreviousView { get; }
	}
}

namespace DevExpress.XtraGrid.Views.Base {
	public delegate void FocusedRowChangedEventHandler(object sender, FocusedRowChangedEventArgs e);
	public class FocusedRowChangedEventArgs : EventArgs {
		public FocusedRowChangedEventArgs(int prevFocusedRowHandle, int focusedRowHandle) {
			PrevFocusedRowHandle = prevFocusedRowHandle;
			FocusedRowHandle = focusedRowHandle;
		}
		public int PrevFocusedRowHandle { get; }
		public int FocusedRowHandle { get; }
	}

	public delegate void FocusedColumnChangedEventHandler(object sender, FocusedColumnChangedEventArgs e);
	public class FocusedColumnChangedEventArgs : EventArgs {
		public FocusedColumnChangedEventArgs(GridColumn prevFocusedColumn, GridColumn focusedColumn) {
			PrevFocusedColumn = prevFocusedColumn;
			FocusedColumn = focusedColumn;
		}
		public GridColumn PrevFocusedColumn { get; }
		public GridColumn FocusedColumn { get; }
	}

	public delegate void CellValueChangedEventHandler(object sender, CellValueChangedEventArgs e);
	/// <summary>A cell value written by the view: Value is the new value.</summary>
	public class CellValueChangedEventArgs : EventArgs {
		public CellValueChangedEventArgs(int rowHandle, GridColumn column, object value) {
			RowHandle = rowHandle;
			Column = column;
			Value = value;
		}
		public int RowHandle { get; }
		public GridColumn Column { get; }
		public object Value { get; }
	}

	public delegate void ValidatingEditorEventHandler(object sender, ValidatingEditorEventArgs e);
	/// <summary>The value of the active editor about to be written; a handler may change or refuse it.</summary>
	public class ValidatingEditorEventArgs : EventArgs {
		public ValidatingEditorEventArgs(object value) { Value = value; Valid = true; ErrorText = ""; }
		public object Value { get; set; }
		public bool Valid { get; set; }
		public string ErrorText { get; set; }
	}

	public delegate void InvalidValueExceptionEventHandler(object sender, InvalidValueExceptionEventArgs e);
	/// <summary>
	/// An editor value that was refused or does not fit the column. With DisplayError the message
	/// is shown and the editor stays open; without it Value is written in its place.
	/// </summary>
	public class InvalidValueExceptionEventArgs : EventArgs {
		public InvalidValueExceptionEventArgs(Exception exception, string errorText, object value) {
			Exception = exception;
			ErrorText = errorText;
			Value = value;
			DisplayError = true;
		}
		public Exception Exception { get; }
		public string ErrorText { get; set; }
		public object Value { get; set; }
		public bool DisplayError { get; set; }
	}

	public delegate void InvalidRowExceptionEventHandler(object sender, InvalidRowExceptionEventArgs e);
	/// <summary>
	/// Ending the edit of a row failed. With DisplayError the message is shown; CancelRowUpdate
	/// drops the row's changes.
	/// </summary>
	public class InvalidRowExceptionEventArgs : EventArgs {
		public InvalidRowExceptionEventArgs(Exception exception, int rowHandle) {
			Exception = exception;
			RowHandle = rowHandle;
			DisplayError = true;
		}
		public Exception Exception { get; }
		public int RowHandle { get; }
		public bool DisplayError { get; set; }
		public bool CancelRowUpdate { get; set; }
	}

	public delegate void RowCellCustomDrawEventHandler(object sender, RowCellCustomDrawEventArgs e);
	/// <summary>A cell about to be drawn; a handler that draws it itself sets Handled.</summary>
	public class RowCellCustomDrawEventArgs : EventArgs {
		public RowCellCustomDrawEventArgs(Graphics graphics, Rectangle bounds, int rowHandle, GridColumn column, string displayText, ViewStyle style) {
			Graphics = graphics;
			Bounds = bounds;
			RowHandle = rowHandle;
			Column = column;
			DisplayText = displayText;
			Style = style;
		}
		public Graphics Graphics { get; }
		public Rectangle Bounds { get; }
		public int RowHandle { get; }
		public GridColumn Column { get; }
		public string DisplayText { get; set; }
		public ViewStyle Style { get; }
		public bool Handled { get; set; }
	}
}

namespace DevExpress.XtraGrid.Views.Grid {
	public delegate void RowCellStyleEventHandler(object sender, RowCellStyleEventArgs e);
	/// <summary>Lets a handler give a cell its own style.</summary>
	public class RowCellStyleEventArgs : EventArgs {
		public RowCellStyleEventArgs(int rowHandle, GridColumn column) { RowHandle = rowHandle; Column = column; }
		public int RowHandle { get; }
		public GridColumn Column { get; }
		public ViewStyle CellStyle { get; set; }
	}

	public delegate void RowHeightEventHandler(object sender, RowHeightEventArgs e);
	public class RowHeightEventArgs : EventArgs {
		public RowHeightEventArgs(int rowHandle, int rowHeight) { RowHandle = rowHandle; RowHeight = rowHeight; }
		public int RowHandle { get; }
		public int RowHeight { get; set; }
	}

	public delegate void MasterRowEmptyEventHandler(object sender, MasterRowEmptyEventArgs e);
	/// <summary>Whether a master row has detail rows; a handler may say otherwise.</summary>
	public class MasterRowEmptyEventArgs : EventArgs {
		public MasterRowEmptyEventArgs(int rowHandle, int relationIndex, bool isEmpty) {
			RowHandle = rowHandle;
			RelationIndex = relationIndex;
			IsEmpty = isEmpty;
		}
		public int RowHandle { get; }
		public int RelationIndex { get; }
		public bool IsEmpty { get; set; }
	}

	public delegate void MasterRowCanExpandEventHandler(object sender, MasterRowCanExpandEventArgs e);
	/// <summary>A master row about to be expanded; clearing Allow keeps it collapsed.</summary>
	public class MasterRowCanExpandEventArgs : EventArgs {
		public MasterRowCanExpandEventArgs(int rowHandle, int relationIndex) {
			RowHandle = rowHandle;
			RelationIndex = relationIndex;
			Allow = true;
		}
		public int RowHandle { get; }
		public int RelationIndex { get; }
		public bool Allow { get; set; }
	}

	public delegate void CustomMasterRowEventHandler(object sender, CustomMasterRowEventArgs e);
	public class CustomMasterRowEventArgs : EventArgs {
		public CustomMasterRowEventArgs(int rowHandle, int relationIndex) { RowHandle = rowHandle; RelationIndex = relationIndex; }
		public int RowHandle { get; }
		public int RelationIndex { get; }
	}

	public delegate void GridMenuEventHandler(object sender, GridMenuEventArgs e);
	/// <summary>The context menu about to be shown; a handler may replace it or refuse it.</summary>
	public class GridMenuEventArgs : EventArgs {
		public GridMenuEventArgs(ContextMenu menu, Point point) { Menu = menu; Point = point; Allow = true; }
		public ContextMenu Menu { get; set; }
		public Point Point { get; }
		public bool Allow { get; set; }
	}

	public delegate void ColumnHeaderCustomDrawEventHandler(object sender, ColumnHeaderCustomDrawEventArgs e);
	/// <summary>A column header about to be drawn; a handler that draws it itself sets Handled.</summary>
	public class ColumnHeaderCustomDrawEventArgs : EventArgs {
		public ColumnHeaderCustomDrawEventArgs(Graphics graphics, Rectangle bounds, GridColumn column, ViewStyle style) {
			Graphics = graphics;
			Bounds = bounds;
			Column = column;
			Style = style;
		}
		public Graphics Graphics { get; }
		public Rectangle Bounds { get; }
		public GridColumn Column { get; }
		public ViewStyle Style { get; }
		public bool Handled { get; set; }
	}

	public delegate void CustomRowCellEditEventHandler(object sender, CustomRowCellEditEventArgs e);
	/// <summary>Lets a handler choose the editor of one cell.</summary>
	public class CustomRowCellEditEventArgs : EventArgs {
		public CustomRowCellEditEventArgs(int rowHandle, GridColumn column, RepositoryItem repositoryItem) {
			RowHandle = rowHandle;
			Column = column;
			RepositoryItem = repositoryItem;
		}
		public int RowHandle { get; }
		public GridColumn Column { get; }
		public RepositoryItem RepositoryItem { get; set; }
	}
}

namespace DevExpress.XtraGrid.Views.Grid.ViewInfo {
	/// <summary>What lies under a point of a view.</summary>
	public class GridHitInfo {
		internal GridHitInfo(GridHitTest hitTest, int rowHandle, GridColumn column) {
			HitTest = hitTest;
			RowHandle = rowHandle;
			Column = column;
		}
		public GridHitTest HitTest { get; }
		public int RowHandle { get; }
		public GridColumn Column { get; }
		public bool InColumn { get { return HitTest == GridHitTest.Column; } }
		public bool InRowCell { get { return HitTest == GridHitTest.RowCell; } }
		public bool InRow { get { return HitTest == GridHitTest.RowCell || HitTest == GridHitTest.RowIndicator || HitTest == GridHitTest.GroupRow; } }
	}
}
