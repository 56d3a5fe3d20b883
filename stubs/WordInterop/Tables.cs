// Stand-in for Word automation (Microsoft.Office.Interop.Word): tables and their cells, rows,
// columns, borders and shading, on the tables of the DevExpress.XtraRichEdit stand-in's model.
// Cells are numbered from 1 along a row, skipping those that continue a merge from the row above.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using RE = DevExpress.XtraRichEdit.API.Native;

namespace Microsoft.Office.Interop.Word
{
    /// <summary>
    /// Wraps the tables of the rich-edit model in the Word-style objects that the callers use.
    /// Tables, Table, Cell and Column hold model tables or cells themselves. Cells, Shading,
    /// Borders, Rows and Columns hold only a span: a selection, a range, or a TableSpan for a whole
    /// table. They ask the span's Document for its block of cells each time a member runs, so they
    /// act on wherever the span stands at that moment. Changes are written straight onto the
    /// model's tables, rows and cells, and moves of the insertion point go through Document.Select.
    /// </summary>
    public class Tables : IEnumerable<Table>
    {
        private readonly List<Table> list;

        internal Tables(Document owner, List<RE.Table> tables)
        {
            list = tables.Select(t => new Table(owner, t)).ToList();
        }

        public int Count
        {
            get { return list.Count; }
        }

        /// <summary>From 1.</summary>
        public Table this[int Index]
        {
            get { return list[Index - 1]; }
        }

        public IEnumerator<Table> GetEnumerator()
        {
            return list.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return list.GetEnumerator();
        }
    }

    /// <summary>The whole of a table, as a span.</summary>
    internal sealed class TableSpan : ISpan
    {
        private readonly Document owner;
        private readonly RE.Table table;

        internal TableSpan(Document owner, RE.Table table)
        {
            this.owner = owner;
            this.table = table;
        }

        public Document Owner
        {
            get { return owner; }
        }

        public int From
        {
            get { return table.Range.Start.Pos; }
        }

        public int To
        {
            get { return table.Range.End.Pos; }
        }

        public CellBlock Block
        {
            get { return CellBlock.Whole(table); }
        }
    }

    public class Table
    {
        private readonly Document owner;
        internal readonly RE.Table Model;

        internal Table(Document owner, RE.Table model)
        {
            this.owner = owner;
            Model = model;
        }

        public void Select()
        {
            owner.Select(CellBlock.Whole(Model));
        }

        /// <summary>Row and Column from 1.</summary>
        public Cell Cell(int Row, int Column)
        {
            return new Cell(owner, CellBlock.Numbered(Model.Rows[Row - 1])[Column - 1]);
        }

        public Columns Columns
        {
            get { return new Columns(new TableSpan(owner, Model)); }
        }

        public Rows Rows
        {
            get { return new Rows(new TableSpan(owner, Model)); }
        }

        /// <summary>Applies this stand-in's plain table format: single borders (ApplyBorders), bold heading row,
        /// first column, last row and last column as asked when ApplyFont, and widths fitted to the content
        /// (AutoFit). There are no format colours, so ApplyShading and ApplyColor change nothing.</summary>
        public void AutoFormat(object Format = null, object ApplyBorders = null, object ApplyShading = null, object ApplyFont = null,
            object ApplyColor = null, object ApplyHeadingRows = null, object ApplyLastRow = null, object ApplyFirstColumn = null,
            object ApplyLastColumn = null, object AutoFit = null)
        {
            List<RE.TableCell> cells = Model.Rows.SelectMany(r => r.Cells).ToList();
            if (Document.IsOn(ApplyBorders))
            {
                foreach (RE.TableCell c in cells)
                    c.Borders.Top.LineStyle = c.Borders.Bottom.LineStyle = c.Borders.Left.LineStyle = c.Borders.Right.LineStyle = RE.TableBorderLineStyle.Single;
            }
            if (Document.IsOn(ApplyFont))
            {
                int lastRow = Model.Rows.Count - 1, lastColumn = Model.GridCount - 1;
                foreach (RE.TableCell c in cells)
                {
                    int row = Model.Rows.List.IndexOf(c.Row);
                    bool bold = (Document.IsOn(ApplyHeadingRows) && row == 0) || (Document.IsOn(ApplyLastRow) && row == lastRow)
                        || (Document.IsOn(ApplyFirstColumn) && c.GridColumn == 0) || (Document.IsOn(ApplyLastColumn) && c.GridColumn + c.ColumnSpan - 1 == lastColumn);
                    if (!bold) continue;
                    RE.CharacterProperties p = owner.Model.BeginUpdateCharacters(c.Range);
                    p.Bold = true;
                    owner.Model.EndUpdateCharacters(p);
                }
            }
            if (Document.IsOn(AutoFit))
            {
                Model.Fit = RE.AutoFitBehaviorType.AutoFitToContents;
                foreach (RE.TableCell c in cells)
                    c.PreferredWidthType = RE.WidthType.Auto;
            }
        }

        /// <summary>wdAutoFitWindow: the table takes the width between the margins.</summary>
        public void AutoFitBehavior(WdAutoFitBehavior Behavior)
        {
            // Behavior is not read, so any value gives fit-to-window here. In Word,
            // wdAutoFitContent fits the columns to their text and wdAutoFitFixed keeps fixed
            // widths.
            Model.Fit = RE.AutoFitBehaviorType.AutoFitToWindow;
        }
    }

    public class Cell
    {
        private readonly Document owner;
        private readonly RE.TableCell model;

        internal Cell(Document owner, RE.TableCell model)
        {
            this.owner = owner;
            this.model = model;
        }

        public void Select()
        {
            owner.Select(CellBlock.Of(model));
        }
    }

    /// <summary>The cells of a span, as they are when each member is used.</summary>
    public class Cells
    {
        private readonly ISpan span;

        internal Cells(ISpan span)
        {
            this.span = span;
        }

        /// <summary>Merges the selected block of cells into its top left cell.</summary>
        public void Merge()
        {
            Document d = span.Owner;
            CellBlock b = d.TableBlockOf(span);
            RE.TableCell first = CellBlock.At(b.Table.Rows[b.R1], b.G1);
            RE.TableCell last = CellBlock.At(b.Table.Rows[b.R2], b.G2);
            b.Table.MergeCells(first, last);
            d.Select(new CellBlock(b.Table, b.R1, b.R2, b.G1, b.G2));
        }

        /// <summary>0 top, 1 centre, anything else bottom.</summary>
        public int VerticalAlignment
        {
            set
            {
                RE.TableCellVerticalAlignment a = value == 0 ? RE.TableCellVerticalAlignment.Top
                    : value == 1 ? RE.TableCellVerticalAlignment.Center : RE.TableCellVerticalAlignment.Bottom;
                foreach (RE.TableCell c in span.Owner.TableBlockOf(span).Cells)
                    c.VerticalAlignment = a;
            }
        }

        public Shading Shading
        {
            get { return new Shading(span); }
        }

        public Borders Borders
        {
            get { return new Borders(span); }
        }
    }

    public class Shading
    {
        private readonly ISpan span;

        internal Shading(ISpan span)
        {
            this.span = span;
        }

        /// <summary>An RGB value: red + green * 256 + blue * 65536.</summary>
        public int BackgroundPatternColor
        {
            set
            {
                foreach (RE.TableCell c in span.Owner.TableBlockOf(span).Cells)
                    c.BackgroundColor = Colors.FromRgb(value);
            }
        }
    }

    public class Borders
    {
        private readonly ISpan span;

        internal Borders(ISpan span)
        {
            this.span = span;
        }

        public Border this[WdBorderType Index]
        {
            get { return new Border(span, Index); }
        }
    }

    /// <summary>One border of the selected block of cells: its outer top, left, bottom or right edge, or the
    /// lines between its rows (horizontal) or columns (vertical).</summary>
    public class Border
    {
        private readonly ISpan span;
        private readonly WdBorderType type;

        internal Border(ISpan span, WdBorderType type)
        {
            this.span = span;
            this.type = type;
        }

        private IEnumerable<RE.TableBorder> Lines()
        {
            CellBlock b = span.Owner.TableBlockOf(span);
            foreach (RE.TableCell c in b.Cells)
            {
                int row = b.Table.Rows.List.IndexOf(c.Row);
                bool first = c.GridColumn <= b.G1, last = c.GridColumn + c.ColumnSpan - 1 >= b.G2;
                switch (type)
                {
                    case WdBorderType.wdBorderTop:
                        if (row == b.R1) yield return c.Borders.Top;
                        break;
                    case WdBorderType.wdBorderBottom:
                        if (row == b.R2) yield return c.Borders.Bottom;
                        break;
                    case WdBorderType.wdBorderLeft:
                        if (first) yield return c.Borders.Left;
                        break;
                    case WdBorderType.wdBorderRight:
                        if (last) yield return c.Borders.Right;
                        break;
                    case WdBorderType.wdBorderHorizontal:
                        if (row > b.R1) yield return c.Borders.Top;
                        if (row < b.R2) yield return c.Borders.Bottom;
                        break;
                    case WdBorderType.wdBorderVertical:
                        if (!first) yield return c.Borders.Left;
                        if (!last) yield return c.Borders.Right;
                        break;
                }
            }
        }

        /// <summary>0 none, 1 a single line.</summary>
        public int LineStyle
        {
            get { return Lines().Any(l => l.LineStyle != RE.TableBorderLineStyle.None) ? 1 : 0; }
            // Any nonzero value draws a single line here. In Word, other line-style values, such
            // as 7 for a double line, draw other kinds of line, and its getter reports the style
            // itself rather than only 0 or 1.
            set
            {
                foreach (RE.TableBorder l in Lines().ToList())
                    l.LineStyle = value == 0 ? RE.TableBorderLineStyle.None : RE.TableBorderLineStyle.Single;
            }
        }
    }

    /// <summary>The rows of a span's block of cells.</summary>
    public class Rows
    {
        private readonly ISpan span;

        internal Rows(ISpan span)
        {
            this.span = span;
        }

        /// <summary>Removes the rows, and the table when none is left; the insertion point goes to the row after them.</summary>
        public void Delete()
        {
            Document d = span.Owner;
            CellBlock b = d.TableBlockOf(span);
            int at = b.Table.Range.Start.Pos;
            for (int r = b.R2; r >= b.R1; r--)
                b.Table.Rows.RemoveAt(r);
            if (b.Table.Rows.Count == 0)
            {
                d.Model.Tables.Remove(b.Table);
                d.Select(at, at);
                return;
            }
            RE.TableRow next = b.Table.Rows[Math.Min(b.R1, b.Table.Rows.Count - 1)];
            int pos = next.Cells[0].Range.Start.Pos;
            d.Select(pos, pos);
        }

        /// <summary>Where the table stands between the margins.</summary>
        public WdRowAlignment Alignment
        {
            set
            {
                span.Owner.TableBlockOf(span).Table.TableAlignment = value == WdRowAlignment.wdAlignRowCenter ? RE.TableRowAlignment.Center
                    : value == WdRowAlignment.wdAlignRowRight ? RE.TableRowAlignment.Right : RE.TableRowAlignment.Left;
            }
        }
    }

    /// <summary>The grid columns of a span's block of cells.</summary>
    public class Columns
    {
        private readonly ISpan span;

        internal Columns(ISpan span)
        {
            this.span = span;
        }

        /// <summary>From 1.</summary>
        public Column this[int Index]
        {
            get
            {
                CellBlock b = span.Owner.TableBlockOf(span);
                return new Column(span.Owner, b.Table, b.G1 + Index - 1);
            }
        }
    }

    public class Column
    {
        private readonly Document owner;
        private readonly RE.Table table;
        private readonly int grid;

        internal Column(Document owner, RE.Table table, int grid)
        {
            this.owner = owner;
            this.table = table;
            this.grid = grid;
        }

        /// <summary>In points.</summary>
        public float Width
        {
            get { return table.GridWidths(owner.TextWidthOf(table))[grid] * 72f / 300f; }
            set
            {
                foreach (RE.TableCell c in table.Rows.SelectMany(r => r.Cells).Where(c => c.GridColumn == grid && c.ColumnSpan == 1).ToList())
                {
                    c.PreferredWidthType = RE.WidthType.Fixed;
                    c.PreferredWidth = value * 300f / 72f;
                }
            }
        }

        /// <summary>Removes the column: a cell that spans it gets narrower, the others go.</summary>
        public void Delete()
        {
            foreach (RE.TableRow row in table.Rows.ToList())
            {
                RE.TableCell c = row.CellList.FirstOrDefault(x => x.GridColumn <= grid && grid < x.GridColumn + x.ColumnSpan);
                if (c == null) continue;
                if (c.ColumnSpan > 1) c.ColumnSpan--;
                else c.Delete();
            }
            if (table.Rows.All(r => r.Cells.Count == 0)) owner.Model.Tables.Remove(table);
        }

        public void Select()
        {
            owner.Select(new CellBlock(table, 0, table.Rows.Count - 1, grid, grid));
        }
    }
}
