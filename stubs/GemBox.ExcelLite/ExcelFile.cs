// Stand-in for the outside spreadsheet library GemBox.ExcelLite (ExcelLite, ExcelFile, the
// worksheet collection, ExcelWorksheet, CellRange, ExcelCell, ExcelColumn): only the members the
// code calls (012 ToExcelFile and ExportTableToExcel, 001 VistaTabella). The workbook is a real
// NPOI HSSF workbook, so SaveXls writes a real .xls file.
using System;
using System.Collections.Generic;
using System.IO;
using NPOI.HSSF.UserModel;
using NPOI.SS.UserModel;
using NPOI.SS.Util;

namespace GemBox.ExcelLite
{
    /// <summary>Library-wide settings.</summary>
    public static class ExcelLite
    {
        /// <summary>The code hands the library its licence string here; the stand-in takes the
        /// call and keeps nothing.</summary>
        public static void SetLicense(string licenseKey)
        {
        }
    }

    /// <summary>A workbook.</summary>
    public class ExcelFile
    {
        internal readonly HSSFWorkbook Workbook = new HSSFWorkbook();
        private readonly ExcelWorksheetCollection worksheets;
        private short nextCustomColor = 0x3F;

        public ExcelFile()
        {
            worksheets = new ExcelWorksheetCollection(this);
        }

        public ExcelWorksheetCollection Worksheets
        {
            get { return worksheets; }
        }

        /// <summary>Writes the workbook as an Excel 97-2003 file.</summary>
        public void SaveXls(string fileName)
        {
            using (var stream = new FileStream(fileName, FileMode.Create, FileAccess.Write))
                Workbook.Write(stream);
        }

        /// <summary>Palette index of a colour: an .xls file holds colours in a palette of 56, so a
        /// colour the palette lacks takes the place of a palette entry, from the last one down.</summary>
        internal short ColorIndex(System.Drawing.Color color)
        {
            HSSFPalette palette = Workbook.GetCustomPalette();
            var found = palette.FindColor(color.R, color.G, color.B);
            if (found != null)
                return found.Indexed;
            if (nextCustomColor < 0x08)
                return palette.FindSimilarColor(color.R, color.G, color.B).Indexed;
            palette.SetColorAtIndex(nextCustomColor, color.R, color.G, color.B);
            return nextCustomColor--;
        }
    }

    /// <summary>The worksheets of a workbook, by name.</summary>
    public class ExcelWorksheetCollection
    {
        private readonly ExcelFile file;
        private readonly List<ExcelWorksheet> sheets = new List<ExcelWorksheet>();

        internal ExcelWorksheetCollection(ExcelFile file)
        {
            this.file = file;
        }

        public ExcelWorksheet Add(string name)
        {
            var sheet = new ExcelWorksheet(file, file.Workbook.CreateSheet(name));
            sheets.Add(sheet);
            return sheet;
        }

        public ExcelWorksheet this[string name]
        {
            get { return sheets.Find(s => s.Name == name); }
        }
    }

    /// <summary>A worksheet; rows and columns are numbered from 0.</summary>
    public class ExcelWorksheet
    {
        internal readonly ExcelFile File;
        internal readonly ISheet Sheet;
        private readonly CellRange cells;

        internal ExcelWorksheet(ExcelFile file, ISheet sheet)
        {
            File = file;
            Sheet = sheet;
            cells = new CellRange(this, 0, 0, NPOI.SS.SpreadsheetVersion.EXCEL97.LastRowIndex, NPOI.SS.SpreadsheetVersion.EXCEL97.LastColumnIndex);
        }

        public string Name
        {
            get { return Sheet.SheetName; }
        }

        public CellRange Cells
        {
            get { return cells; }
        }

        public ExcelColumnCollection Columns
        {
            get { return new ExcelColumnCollection(this); }
        }
    }

    /// <summary>The columns of a worksheet.</summary>
    public class ExcelColumnCollection
    {
        private readonly ExcelWorksheet sheet;

        internal ExcelColumnCollection(ExcelWorksheet sheet)
        {
            this.sheet = sheet;
        }

        public ExcelColumn this[int index]
        {
            get { return new ExcelColumn(sheet, index); }
        }
    }

    /// <summary>A column; Width is in 1/256 of a character.</summary>
    public class ExcelColumn
    {
        private readonly ExcelWorksheet sheet;
        private readonly int index;

        internal ExcelColumn(ExcelWorksheet sheet, int index)
        {
            this.sheet = sheet;
            this.index = index;
        }

        public int Width
        {
            get { return (int)sheet.Sheet.GetColumnWidth(index); }
            set { sheet.Sheet.SetColumnWidth(index, value); }
        }
    }

    /// <summary>A rectangle of cells, from (FirstRow, FirstColumn) to (LastRow, LastColumn).</summary>
    public class CellRange
    {
        private readonly ExcelWorksheet sheet;
        internal readonly int FirstRow, FirstColumn, LastRow, LastColumn;

        internal CellRange(ExcelWorksheet sheet, int firstRow, int firstColumn, int lastRow, int lastColumn)
        {
            this.sheet = sheet;
            FirstRow = firstRow;
            FirstColumn = firstColumn;
            LastRow = lastRow;
            LastColumn = lastColumn;
        }

        /// <summary>The cell at the given row and column, counted from the range's first cell.</summary>
        public ExcelCell this[int row, int column]
        {
            get { return new ExcelCell(sheet, FirstRow + row, FirstColumn + column); }
        }

        /// <summary>The range from (firstRow, firstColumn) to (lastRow, lastColumn) of the sheet.</summary>
        public CellRange GetSubrangeAbsolute(int firstRow, int firstColumn, int lastRow, int lastColumn)
        {
            return new CellRange(sheet, firstRow, firstColumn, lastRow, lastColumn);
        }

        /// <summary>Whether the range is one merged region; setting it merges or splits it.</summary>
        public bool Merged
        {
            get { return MergedIndex() >= 0; }
            set
            {
                int index = MergedIndex();
                if (value && index < 0)
                    sheet.Sheet.AddMergedRegion(new CellRangeAddress(FirstRow, LastRow, FirstColumn, LastColumn));
                else if (!value && index >= 0)
                    sheet.Sheet.RemoveMergedRegion(index);
            }
        }

        private int MergedIndex()
        {
            for (int i = 0; i < sheet.Sheet.NumMergedRegions; i++)
            {
                var region = sheet.Sheet.GetMergedRegion(i);
                if (region.FirstRow == FirstRow && region.LastRow == LastRow && region.FirstColumn == FirstColumn && region.LastColumn == LastColumn)
                    return i;
            }
            return -1;
        }
    }

    /// <summary>One cell.</summary>
    public class ExcelCell
    {
        private readonly ExcelWorksheet sheet;
        private readonly int row, column;

        internal ExcelCell(ExcelWorksheet sheet, int row, int column)
        {
            this.sheet = sheet;
            this.row = row;
            this.column = column;
        }

        internal ExcelFile File
        {
            get { return sheet.File; }
        }

        internal ICell Cell
        {
            get { return CellUtil.GetCell(CellUtil.GetRow(row, sheet.Sheet), column); }
        }

        /// <summary>Text, a number, a date or a boolean; Nothing or DBNull empties the cell.</summary>
        public object Value
        {
            get
            {
                IRow r = sheet.Sheet.GetRow(row);
                ICell c = r == null ? null : r.GetCell(column);
                if (c == null)
                    return null;
                switch (c.CellType)
                {
                    case CellType.String: return c.StringCellValue;
                    case CellType.Boolean: return c.BooleanCellValue;
                    case CellType.Numeric: return DateUtil.IsCellDateFormatted(c) ? (object)c.DateCellValue : c.NumericCellValue;
                    default: return null;
                }
            }
            set
            {
                ICell c = Cell;
                if (value == null || value is DBNull)
                    c.SetBlank();
                else if (value is string)
                    c.SetCellValue((string)value);
                else if (value is bool)
                    c.SetCellValue((bool)value);
                else if (value is DateTime)
                {
                    c.SetCellValue((DateTime)value);
                    if (c.CellStyle.DataFormat == 0)
                        CellUtil.SetCellStyleProperty(c, CellUtil.DATA_FORMAT, (short)0xE);
                }
                else if (value is IConvertible && !(value is char))
                    c.SetCellValue(Convert.ToDouble(value));
                else
                    c.SetCellValue(value.ToString());
            }
        }

        /// <summary>The merged region the cell lies in, or Nothing.</summary>
        public CellRange MergedRange
        {
            get
            {
                for (int i = 0; i < sheet.Sheet.NumMergedRegions; i++)
                {
                    var region = sheet.Sheet.GetMergedRegion(i);
                    if (region.IsInRange(row, column))
                        return new CellRange(sheet, region.FirstRow, region.FirstColumn, region.LastRow, region.LastColumn);
                }
                return null;
            }
        }

        public CellStyle Style
        {
            get { return new CellStyle(this); }
        }

        public void SetBorders(MultipleBorders multipleBorders, System.Drawing.Color lineColor, LineStyle lineStyle)
        {
            Style.Borders.SetBorders(multipleBorders, lineColor, lineStyle);
        }
    }
}
