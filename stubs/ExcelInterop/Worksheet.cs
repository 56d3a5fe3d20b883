// Stand-in for Excel automation (Microsoft.Office.Interop.Excel): a worksheet, its ranges of
// cells and their borders, only the members the code calls (012 DataToExcel). Cells are those
// of the NPOI sheet; rows and columns are numbered from 1 as in Excel.
using System;
using NPOI.SS.Formula;
using NPOI.SS.UserModel;
using NPOI.SS.Util;

namespace Microsoft.Office.Interop.Excel
{
    /// <summary>A worksheet of an open workbook.</summary>
    public class Worksheet
    {
        internal readonly WorkbookClass Workbook;
        internal readonly ISheet Sheet;

        internal Worksheet(WorkbookClass workbook, ISheet sheet)
        {
            Workbook = workbook;
            Sheet = sheet;
        }

        public string Name
        {
            get { return Sheet.SheetName; }
            set { Workbook.Book.SetSheetName(Index - 1, value); }
        }

        /// <summary>Position of the sheet in the workbook, from 1.</summary>
        public int Index
        {
            get { return Workbook.Book.GetSheetIndex(Sheet) + 1; }
        }

        /// <summary>All the cells of the sheet; Cells(row, column) is one of them.</summary>
        public Range Cells
        {
            get { return new Range(this, 1, 1, Sheet.Workbook.SpreadsheetVersion.MaxRows, Sheet.Workbook.SpreadsheetVersion.MaxColumns); }
        }

        /// <summary>The rectangle from the first to the last cell that holds a value or a format;
        /// A1 on an empty sheet.</summary>
        public Range UsedRange
        {
            get
            {
                int firstRow = int.MaxValue, lastRow = -1, firstColumn = int.MaxValue, lastColumn = -1;
                for (int r = Sheet.FirstRowNum; r <= Sheet.LastRowNum; r++)
                {
                    IRow row = Sheet.GetRow(r);
                    if (row == null || row.FirstCellNum < 0)
                        continue;
                    firstRow = Math.Min(firstRow, r);
                    lastRow = r;
                    firstColumn = Math.Min(firstColumn, row.FirstCellNum);
                    lastColumn = Math.Max(lastColumn, row.LastCellNum - 1);
                }
                if (lastRow < 0)
                    return new Range(this, 1, 1, 1, 1);
                return new Range(this, firstRow + 1, firstColumn + 1, lastRow + 1, lastColumn + 1);
            }
        }
    }

    /// <summary>A rectangle of cells, rows and columns from 1.</summary>
    public class Range
    {
        private enum Counting { Cells, Rows, Columns }

        private readonly Worksheet sheet;
        private readonly int firstRow, firstColumn, lastRow, lastColumn;
        private readonly Counting counting;

        internal Range(Worksheet sheet, int firstRow, int firstColumn, int lastRow, int lastColumn)
            : this(sheet, firstRow, firstColumn, lastRow, lastColumn, Counting.Cells)
        {
        }

        private Range(Worksheet sheet, int firstRow, int firstColumn, int lastRow, int lastColumn, Counting counting)
        {
            this.sheet = sheet;
            this.firstRow = firstRow;
            this.firstColumn = firstColumn;
            this.lastRow = lastRow;
            this.lastColumn = lastColumn;
            this.counting = counting;
        }

        /// <summary>The cell at the given row and column, counted from the range's first cell;
        /// assigning a range or a value to it sets that cell's value.</summary>
        public Range this[object RowIndex, object ColumnIndex]
        {
            get
            {
                int row = firstRow + Convert.ToInt32(RowIndex) - 1, column = firstColumn + Convert.ToInt32(ColumnIndex) - 1;
                return new Range(sheet, row, column, row, column);
            }
            set
            {
                this[RowIndex, ColumnIndex].Value = value == null ? null : value.Value;
            }
        }

        /// <summary>The rows of the range (Count is their number).</summary>
        public Range Rows
        {
            get { return new Range(sheet, firstRow, firstColumn, lastRow, lastColumn, Counting.Rows); }
        }

        /// <summary>The columns of the range (Count is their number).</summary>
        public Range Columns
        {
            get { return new Range(sheet, firstRow, firstColumn, lastRow, lastColumn, Counting.Columns); }
        }

        public int Count
        {
            get
            {
                int rows = lastRow - firstRow + 1, columns = lastColumn - firstColumn + 1;
                return counting == Counting.Rows ? rows : counting == Counting.Columns ? columns : rows * columns;
            }
        }

        private ICell Existing(int row, int column)
        {
            IRow r = sheet.Sheet.GetRow(row - 1);
            return r == null ? null : r.GetCell(column - 1);
        }

        private ICell Cell(int row, int column)
        {
            return CellUtil.GetCell(CellUtil.GetRow(row - 1, sheet.Sheet), column - 1);
        }

        /// <summary>The value of the first cell: text, a number (Double), a date, a boolean or
        /// Nothing. Setting it sets every cell of the range; text starting with "=" is a formula.</summary>
        public object Value
        {
            get
            {
                // Only the first cell is read here, unlike Excel, which gives a two-dimensional
                // array of values for a range of more than one cell. An error cell gives null
                // here, where Excel gives an Int32 error code.
                ICell cell = Existing(firstRow, firstColumn);
                if (cell == null)
                    return null;
                CellType type = cell.CellType == CellType.Formula ? cell.CachedFormulaResultType : cell.CellType;
                switch (type)
                {
                    case CellType.String: return cell.StringCellValue;
                    case CellType.Boolean: return cell.BooleanCellValue;
                    case CellType.Numeric: return DateUtil.IsCellDateFormatted(cell) ? (object)cell.DateCellValue : cell.NumericCellValue;
                    default: return null;
                }
            }
            set
            {
                for (int r = firstRow; r <= lastRow; r++)
                    for (int c = firstColumn; c <= lastColumn; c++)
                        SetValue(Cell(r, c), value);
            }
        }

        private static void SetValue(ICell cell, object value)
        {
            string text = value as string;
            if (value == null || value is DBNull || text == "")
                cell.SetBlank();
            else if (text != null && text.StartsWith("="))
            {
                try
                {
                    cell.SetCellFormula(text.Substring(1));
                }
                catch (FormulaParseException)
                {
                    // A formula this workbook cannot read (such as a function name of another
                    // language) stays in the cell as the text that was written.
                    cell.SetCellValue(text);
                }
            }
            else if (text != null)
                cell.SetCellValue(text);
            else if (value is bool)
                cell.SetCellValue((bool)value);
            else if (value is DateTime)
            {
                cell.SetCellValue((DateTime)value);
                if (cell.CellStyle.DataFormat == 0)
                    CellUtil.SetCellStyleProperty(cell, CellUtil.DATA_FORMAT, (short)0xE);
            }
            else
                cell.SetCellValue(Convert.ToDouble(value));
        }

        /// <summary>Puts the range on the application's clipboard.</summary>
        public object Copy(object Destination = null)
        {
            // Destination is ignored in this stub, unlike Excel, which copies straight into that
            // range when one is given. The copy goes to a field of the application object, not to
            // the system clipboard.
            sheet.Workbook.Application.Clipboard = this;
            return true;
        }

        /// <summary>Pastes the clipboard's cells, values and formats, from this range's first
        /// cell on.</summary>
        public object PasteSpecial(XlPasteType Paste = XlPasteType.xlPasteAll, object Operation = null, object SkipBlanks = null, object Transpose = null)
        {
            // Paste, Operation, SkipBlanks and Transpose are ignored in this stub, which always
            // pastes values and formats unchanged, unlike Excel, which honours them.
            Range source = sheet.Workbook.Application.Clipboard;
            if (source == null)
                throw new InvalidOperationException("Nothing was copied.");
            for (int r = 0; r <= source.lastRow - source.firstRow; r++)
                for (int c = 0; c <= source.lastColumn - source.firstColumn; c++)
                    PasteCell(source.sheet, source.Existing(source.firstRow + r, source.firstColumn + c), firstRow + r, firstColumn + c);
            return true;
        }

        private void PasteCell(Worksheet fromSheet, ICell from, int row, int column)
        {
            if (from == null)
            {
                ICell old = Existing(row, column);
                if (old != null)
                    old.Row.RemoveCell(old);
                return;
            }
            ICell to = Cell(row, column);
            switch (from.CellType)
            {
                case CellType.String: to.SetCellValue(from.StringCellValue); break;
                case CellType.Numeric: to.SetCellValue(from.NumericCellValue); break;
                case CellType.Boolean: to.SetCellValue(from.BooleanCellValue); break;
                case CellType.Formula: to.SetCellFormula(from.CellFormula); break;
                default: to.SetBlank(); break;
            }
            if (fromSheet.Workbook == sheet.Workbook)
                to.CellStyle = from.CellStyle;
            else
            {
                var key = Tuple.Create(fromSheet.Workbook.Book, from.CellStyle.Index);
                ICellStyle style;
                if (!sheet.Workbook.PastedStyles.TryGetValue(key, out style))
                {
                    style = sheet.Workbook.Book.CreateCellStyle();
                    style.CloneStyleFrom(from.CellStyle);
                    sheet.Workbook.PastedStyles[key] = style;
                }
                to.CellStyle = style;
            }
        }

        /// <summary>The four edges of the range: 1 left, 2 top, 3 bottom, 4 right.</summary>
        public Borders Borders
        {
            get { return new Borders(this); }
        }

        internal void ForEachCell(Action<ICell> action)
        {
            for (int r = firstRow; r <= lastRow; r++)
                for (int c = firstColumn; c <= lastColumn; c++)
                    action(Cell(r, c));
        }

        internal ICell FirstCell
        {
            get { return Cell(firstRow, firstColumn); }
        }

        internal IWorkbook Book
        {
            get { return sheet.Workbook.Book; }
        }
    }

    /// <summary>The edges of a range.</summary>
    public class Borders
    {
        private readonly Range range;

        internal Borders(Range range)
        {
            this.range = range;
        }

        public int Count
        {
            get { return 4; }
        }

        public Border this[object Index]
        {
            get
            {
                switch (Convert.ToInt32(Index))
                {
                    case 1: return new Border(range, CellUtil.BORDER_LEFT, CellUtil.LEFT_BORDER_COLOR, s => s.BorderLeft, s => s.LeftBorderColor);
                    case 2: return new Border(range, CellUtil.BORDER_TOP, CellUtil.TOP_BORDER_COLOR, s => s.BorderTop, s => s.TopBorderColor);
                    case 3: return new Border(range, CellUtil.BORDER_BOTTOM, CellUtil.BOTTOM_BORDER_COLOR, s => s.BorderBottom, s => s.BottomBorderColor);
                    case 4: return new Border(range, CellUtil.BORDER_RIGHT, CellUtil.RIGHT_BORDER_COLOR, s => s.BorderRight, s => s.RightBorderColor);
                    default: throw new ArgumentOutOfRangeException("Index");
                }
            }
        }
    }

    /// <summary>One edge of a range. LineStyle 1 is a continuous line and -4142 none; Weight 1
    /// hairline, 2 thin, -4138 medium, 4 thick; Color is red + green * 256 + blue * 65536;
    /// ColorIndex is the place in the workbook's palette, from 1.</summary>
    public class Border
    {
        private const int xlContinuous = 1, xlLineStyleNone = -4142;
        private const int xlHairline = 1, xlThin = 2, xlMedium = -4138, xlThick = 4;

        private readonly Range range;
        private readonly string lineProperty, colorProperty;
        private readonly Func<ICellStyle, BorderStyle> line;
        private readonly Func<ICellStyle, short> color;

        internal Border(Range range, string lineProperty, string colorProperty, Func<ICellStyle, BorderStyle> line, Func<ICellStyle, short> color)
        {
            this.range = range;
            this.lineProperty = lineProperty;
            this.colorProperty = colorProperty;
            this.line = line;
            this.color = color;
        }

        private BorderStyle Line
        {
            // Only the first cell is read here, where Excel gives null when the cells of the range
            // differ.
            get { return line(range.FirstCell.CellStyle); }
        }

        private void Set(string property, object value)
        {
            range.ForEachCell(cell => CellUtil.SetCellStyleProperty(cell, property, value));
        }

        public object LineStyle
        {
            // Only continuous or none is reported here, where Excel also gives dashed, dotted,
            // double and other line styles.
            get { return Line == BorderStyle.None ? xlLineStyleNone : xlContinuous; }
            set
            {
                // Any value but none counts as continuous here. It only draws a thin line where
                // there was none and keeps an existing line as it is, unlike Excel, which sets the
                // style given.
                if (Convert.ToInt32(value) == xlLineStyleNone)
                    Set(lineProperty, BorderStyle.None);
                else if (Line == BorderStyle.None)
                    Set(lineProperty, BorderStyle.Thin);
            }
        }

        public object Weight
        {
            get
            {
                switch (Line)
                {
                    case BorderStyle.Hair: return xlHairline;
                    case BorderStyle.Medium: return xlMedium;
                    case BorderStyle.Thick: return xlThick;
                    default: return xlThin;
                }
            }
            set
            {
                int weight = Convert.ToInt32(value);
                Set(lineProperty, weight == xlHairline ? BorderStyle.Hair : weight == xlMedium ? BorderStyle.Medium : weight == xlThick ? BorderStyle.Thick : BorderStyle.Thin);
            }
        }

        public object ColorIndex
        {
            // Excel's special values for an automatic colour and for no colour get no special case
            // here and are shifted by 7 like any other.
            get { return color(range.FirstCell.CellStyle) - 7; }
            set { Set(colorProperty, (short)(Convert.ToInt32(value) + 7)); }
        }

        public object Color
        {
            get
            {
                // In a workbook that is not HSSF, the colour reads as 0 here and setting it does
                // nothing, unlike Excel.
                var book = range.Book as NPOI.HSSF.UserModel.HSSFWorkbook;
                var found = book == null ? null : book.GetCustomPalette().GetColor(color(range.FirstCell.CellStyle));
                byte[] rgb = found == null ? new byte[3] : found.RGB;
                return rgb[0] + rgb[1] * 256 + rgb[2] * 65536;
            }
            set
            {
                var book = range.Book as NPOI.HSSF.UserModel.HSSFWorkbook;
                if (book == null)
                    return;
                int rgb = Convert.ToInt32(value);
                var found = book.GetCustomPalette().FindSimilarColor((byte)(rgb & 0xFF), (byte)((rgb >> 8) & 0xFF), (byte)((rgb >> 16) & 0xFF));
                Set(colorProperty, found.Indexed);
            }
        }
    }
}
