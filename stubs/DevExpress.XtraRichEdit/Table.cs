// Stand-in for DevExpress.XtraRichEdit: tables. A horizontally merged cell is one cell spanning
// several grid columns; a vertical merge keeps one cell per row, the first marked Restart and
// those below it Continue.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;

namespace DevExpress.XtraRichEdit.API.Native
{
    public delegate void TableCellProcessorDelegate(TableCell cell, int rowIndex, int cellIndex);

    public delegate void TableRowProcessorDelegate(TableRow row, int rowIndex);

    internal enum VerticalMerge
    {
        None,
        Restart,
        Continue
    }

    public class TableBorder
    {
        public TableBorder()
        {
            LineStyle = TableBorderLineStyle.Single;
            LineThickness = 0.5f;
            LineColor = Color.Black;
        }

        public TableBorderLineStyle LineStyle { get; set; }
        /// <summary>Thickness in points.</summary>
        public float LineThickness { get; set; }
        public Color LineColor { get; set; }

        internal void CopyFrom(TableBorder b)
        {
            LineStyle = b.LineStyle;
            LineThickness = b.LineThickness;
            LineColor = b.LineColor;
        }
    }

    public class TableCellBorder : TableBorder
    {
    }

    public class TableBorders
    {
        private readonly TableBorder top = new TableBorder(), bottom = new TableBorder(), left = new TableBorder(), right = new TableBorder();
        private readonly TableBorder insideHorizontal = new TableBorder(), insideVertical = new TableBorder();

        public TableBorder Top { get { return top; } }
        public TableBorder Bottom { get { return bottom; } }
        public TableBorder Left { get { return left; } }
        public TableBorder Right { get { return right; } }
        public TableBorder InsideHorizontalBorder { get { return insideHorizontal; } }
        public TableBorder InsideVerticalBorder { get { return insideVertical; } }
    }

    public class TableCellBorders
    {
        private readonly TableCellBorder top = new TableCellBorder(), bottom = new TableCellBorder(), left = new TableCellBorder(), right = new TableCellBorder();

        public TableCellBorder Top { get { return top; } }
        public TableCellBorder Bottom { get { return bottom; } }
        public TableCellBorder Left { get { return left; } }
        public TableCellBorder Right { get { return right; } }
    }

    public class Table : IBlock
    {
        internal Document Doc;
        internal AutoFitBehaviorType Fit;
        private readonly TableRowCollection rows;
        private readonly TableBorders borders = new TableBorders();

        internal Table(Document doc, AutoFitBehaviorType fit)
        {
            Doc = doc;
            Fit = fit;
            rows = new TableRowCollection(this);
        }

        /// <summary>A new table of empty cells, sized as fit asks within textWidth (document units).</summary>
        internal static Table Create(Document doc, int rowCount, int columnCount, AutoFitBehaviorType fit, float textWidth)
        {
            Table t = new Table(doc, fit);
            for (int r = 0; r < rowCount; r++)
            {
                TableRow row = new TableRow(t);
                for (int c = 0; c < columnCount; c++)
                {
                    TableCell cell = new TableCell(row);
                    cell.Blocks.Add(doc.NewParagraph());
                    if (fit == AutoFitBehaviorType.FixedColumnWidth)
                    {
                        cell.PreferredWidthType = WidthType.Fixed;
                        cell.PreferredWidth = textWidth / columnCount;
                    }
                    else
                    {
                        cell.PreferredWidthType = WidthType.Auto;
                    }
                    row.CellList.Add(cell);
                }
                t.rows.List.Add(row);
            }
            return t;
        }

        public TableRowCollection Rows
        {
            get { return rows; }
        }

        public TableBorders Borders
        {
            get { return borders; }
        }

        public TableRowAlignment TableAlignment { get; set; }

        public DocumentRange Range
        {
            get { return Doc.RangeOf(this); }
        }

        public void ForEachCell(TableCellProcessorDelegate cellProcessor)
        {
            for (int r = 0; r < rows.Count; r++)
            {
                List<TableCell> cells = rows[r].CellList.ToList();
                for (int c = 0; c < cells.Count; c++)
                    cellProcessor(cells[c], r, c);
            }
        }

        public void ForEachRow(TableRowProcessorDelegate rowProcessor)
        {
            List<TableRow> list = rows.List.ToList();
            for (int r = 0; r < list.Count; r++)
                rowProcessor(list[r], r);
        }

        /// <summary>Merges the rectangle from firstCell (top left) to lastCell (bottom right) into firstCell.
        /// Cells taken into another one leave their row, and their text goes into the merged cell.</summary>
        public void MergeCells(TableCell firstCell, TableCell lastCell)
        {
            int r1 = rows.List.IndexOf(firstCell.Row), r2 = rows.List.IndexOf(lastCell.Row);
            int g1 = firstCell.GridColumn, g2 = lastCell.GridColumn + lastCell.ColumnSpan - 1;
            if (r1 < 0 || r2 < r1 || g2 < g1) throw new ArgumentException("The cells do not bound a range of this table.");
            TableCell top = null;
            for (int r = r1; r <= r2; r++)
            {
                List<TableCell> inside = rows[r].CellList.Where(c => c.GridColumn >= g1 && c.GridColumn <= g2).ToList();
                if (inside.Count == 0) continue;
                TableCell keep = inside[0];
                foreach (TableCell other in inside.Skip(1))
                {
                    keep.ColumnSpan += other.ColumnSpan;
                    if (keep.PreferredWidthType == WidthType.Fixed && other.PreferredWidthType == WidthType.Fixed)
                        keep.PreferredWidth += other.PreferredWidth;
                    keep.TakeContent(other);
                    rows[r].CellList.Remove(other);
                }
                if (top == null)
                {
                    top = keep;
                    if (r2 > r1) keep.VMerge = VerticalMerge.Restart;
                }
                else
                {
                    keep.VMerge = VerticalMerge.Continue;
                    top.TakeContent(keep);
                }
            }
        }

        /// <summary>Number of grid columns: the widest row.</summary>
        internal int GridCount
        {
            get { return rows.List.Count == 0 ? 0 : rows.List.Max(r => r.CellList.Sum(c => c.ColumnSpan)); }
        }

        /// <summary>Width of each grid column in document units: the fixed width of a one-column cell
        /// where one is set, the rest of textWidth shared out elsewhere.</summary>
        internal float[] GridWidths(float textWidth)
        {
            int n = GridCount;
            float[] w = new float[n];
            bool[] known = new bool[n];
            foreach (TableRow row in rows.List)
            {
                foreach (TableCell cell in row.CellList)
                {
                    int g = cell.GridColumn;
                    if (g >= n || known[g] || cell.PreferredWidthType != WidthType.Fixed || cell.PreferredWidth <= 0) continue;
                    if (cell.ColumnSpan == 1)
                    {
                        w[g] = cell.PreferredWidth;
                        known[g] = true;
                    }
                }
            }
            int unknown = known.Count(k => !k);
            if (unknown > 0)
            {
                float rest = Math.Max(textWidth - w.Sum(), unknown * 150f);
                for (int g = 0; g < n; g++)
                    if (!known[g]) w[g] = rest / unknown;
            }
            return w;
        }
    }

    public class TableRow
    {
        internal readonly Table Table;
        internal readonly List<TableCell> CellList = new List<TableCell>();
        private readonly TableCellCollection cells;

        internal TableRow(Table table)
        {
            Table = table;
            cells = new TableCellCollection(CellList);
        }

        public TableCellCollection Cells
        {
            get { return cells; }
        }

        public TableCell this[int column]
        {
            get { return CellList[column]; }
        }
    }

    public class TableCell
    {
        internal readonly TableRow Row;
        internal readonly List<IBlock> Blocks = new List<IBlock>();
        internal int ColumnSpan = 1;
        internal VerticalMerge VMerge;
        private readonly TableCellBorders borders = new TableCellBorders();

        internal TableCell(TableRow row)
        {
            Row = row;
            BackgroundColor = Color.Empty;
        }

        public DocumentRange Range
        {
            get { return Row.Table.Doc.RangeOf(this); }
        }

        public TableCellVerticalAlignment VerticalAlignment { get; set; }

        public TableCellBorders Borders
        {
            get { return borders; }
        }

        public WidthType PreferredWidthType { get; set; }

        /// <summary>Document units for Fixed, fiftieths of a percent for FiftiethsOfPercent.</summary>
        public float PreferredWidth { get; set; }

        public Color BackgroundColor { get; set; }

        /// <summary>Removes the cell from its row; the cells to its right move left.</summary>
        public void Delete()
        {
            Row.CellList.Remove(this);
        }

        /// <summary>Index of the first grid column that the cell covers.</summary>
        internal int GridColumn
        {
            get
            {
                int g = 0;
                foreach (TableCell c in Row.CellList)
                {
                    if (c == this) return g;
                    g += c.ColumnSpan;
                }
                return -1;
            }
        }

        internal IEnumerable<Paragraph> Paragraphs
        {
            get { return Blocks.OfType<Paragraph>(); }
        }

        /// <summary>Moves the text of other after this cell's text; empty cells bring nothing.</summary>
        internal void TakeContent(TableCell other)
        {
            if (other.Paragraphs.All(p => p.Length == 0)) return;
            if (Paragraphs.All(p => p.Length == 0)) Blocks.Clear();
            Blocks.AddRange(other.Blocks);
            other.Blocks.Clear();
            other.Blocks.Add(new Paragraph(((Paragraph)Blocks[Blocks.Count - 1]).Format.Clone(), ((Paragraph)Blocks[Blocks.Count - 1]).MarkFormat.Clone()));
        }
    }

    public class TableRowCollection : IEnumerable<TableRow>
    {
        private readonly Table table;
        internal readonly List<TableRow> List = new List<TableRow>();

        internal TableRowCollection(Table table)
        {
            this.table = table;
        }

        public int Count
        {
            get { return List.Count; }
        }

        public TableRow this[int index]
        {
            get { return List[index]; }
        }

        public void RemoveAt(int index)
        {
            List.RemoveAt(index);
        }

        public IEnumerator<TableRow> GetEnumerator()
        {
            return List.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return List.GetEnumerator();
        }
    }

    public class TableCellCollection : IEnumerable<TableCell>
    {
        private readonly List<TableCell> list;

        internal TableCellCollection(List<TableCell> list)
        {
            this.list = list;
        }

        public int Count
        {
            get { return list.Count; }
        }

        public TableCell this[int index]
        {
            get { return list[index]; }
        }

        public IEnumerator<TableCell> GetEnumerator()
        {
            return list.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return list.GetEnumerator();
        }
    }

    public class TableCollection : IEnumerable<Table>
    {
        private readonly Document doc;

        internal TableCollection(Document doc)
        {
            this.doc = doc;
        }

        private List<Table> All
        {
            get { return doc.SectionList.SelectMany(s => s.Blocks).OfType<Table>().ToList(); }
        }

        public int Count
        {
            get { return All.Count; }
        }

        public Table this[int index]
        {
            get { return All[index]; }
        }

        /// <summary>Adds a table at pos: before the paragraph when pos is at its start, else after the paragraph cut at pos.</summary>
        public Table Add(DocumentPosition pos, int rowCount, int columnCount, AutoFitBehaviorType autoFitBehavior)
        {
            return doc.AddTable(pos, rowCount, columnCount, autoFitBehavior);
        }

        public void Remove(Table table)
        {
            foreach (Section s in doc.SectionList)
                s.Blocks.Remove(table);
        }

        public IEnumerator<Table> GetEnumerator()
        {
            return All.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return All.GetEnumerator();
        }
    }
}
