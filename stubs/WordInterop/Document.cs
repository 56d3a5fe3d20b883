// Stand-in for Word automation (Microsoft.Office.Interop.Word): a document, and the work on its
// document model (the DevExpress.XtraRichEdit stand-in's) that ranges, the selection and tables
// share. Positions are those of the model: each paragraph counts its characters and one for its
// mark, and table cells count in row order.
using System;
using System.Collections.Generic;
using System.Linq;
using DevExpress.XtraRichEdit;
using DevExpress.XtraRichEdit.Internal;
using RE = DevExpress.XtraRichEdit.API.Native;
using Entry = DevExpress.XtraRichEdit.API.Native.Document.ParaEntry;

namespace Microsoft.Office.Interop.Word
{
    /// <summary>What a range or the selection covers: the characters From to To, or a block of table cells.</summary>
    internal interface ISpan
    {
        Document Owner { get; }
        int From { get; }
        int To { get; }
        CellBlock Block { get; }
    }

    /// <summary>Rows R1 to R2 and grid columns G1 to G2 of a table (indexes from 0).</summary>
    internal sealed class CellBlock
    {
        internal readonly RE.Table Table;
        internal int R1, R2, G1, G2;

        internal CellBlock(RE.Table table, int r1, int r2, int g1, int g2)
        {
            Table = table;
            R1 = r1;
            R2 = r2;
            G1 = g1;
            G2 = g2;
        }

        internal static CellBlock Of(RE.TableCell cell)
        {
            int r = cell.Row.Table.Rows.List.IndexOf(cell.Row), g = cell.GridColumn;
            return new CellBlock(cell.Row.Table, r, r, g, g + cell.ColumnSpan - 1);
        }

        internal static CellBlock Whole(RE.Table table)
        {
            return new CellBlock(table, 0, table.Rows.Count - 1, 0, table.GridCount - 1);
        }

        internal IEnumerable<RE.TableCell> Cells
        {
            get
            {
                return Table.Rows.List.Skip(R1).Take(R2 - R1 + 1)
                    .SelectMany(r => r.CellList.Where(c => c.GridColumn <= G2 && c.GridColumn + c.ColumnSpan - 1 >= G1));
            }
        }

        /// <summary>The cell of row that covers grid column g, or its last cell.</summary>
        internal static RE.TableCell At(RE.TableRow row, int g)
        {
            return row.CellList.FirstOrDefault(c => c.GridColumn <= g && g < c.GridColumn + c.ColumnSpan) ?? row.CellList.LastOrDefault();
        }

        /// <summary>The cells of a row that Word's cell numbering counts: those not continuing a merge from the row above.</summary>
        internal static List<RE.TableCell> Numbered(RE.TableRow row)
        {
            return row.CellList.Where(c => c.VMerge != RE.VerticalMerge.Continue).ToList();
        }
    }

    public class Document
    {
        internal readonly ApplicationClass App;
        internal readonly RE.Document Model;
        internal string FileName;
        internal DocumentFormat Format = DocumentFormat.Undefined;
        // The selection of this document while it is active.
        internal int SelStart, SelEnd;
        internal CellBlock SelBlock;

        internal Document(ApplicationClass app, RE.Document model, string fileName)
        {
            App = app;
            Model = model;
            FileName = fileName;
        }

        /// <summary>Characters Start to End; a missing Start or End is the start or the end of the document.</summary>
        public Range Range(object Start = null, object End = null)
        {
            int end = Given(End) ? Clamp(Convert.ToInt32(End)) : Length;
            return new Range(this, Given(Start) ? Math.Min(Clamp(Convert.ToInt32(Start)), end) : 0, end);
        }

        public Range Content
        {
            get { return Range(); }
        }

        public PageSetup PageSetup
        {
            get { return new PageSetup(Range(), false); }
        }

        public void Activate()
        {
            App.Active = this;
        }

        public void Save()
        {
            if (FileName == null) throw new InvalidOperationException("The document has never been saved: use SaveAs.");
            DocumentIO.Save(Model, FileName, Format);
        }

        /// <summary>Saves under FileName in FileFormat (by the file's extension when missing); the other arguments the callers pass are all Missing.</summary>
        public void SaveAs(object FileName, object FileFormat = null, params object[] Options)
        {
            DocumentFormat format = DocumentFormat.Undefined;
            if (Given(FileFormat))
            {
                switch ((WdSaveFormat)Convert.ToInt32(FileFormat))
                {
                    case WdSaveFormat.wdFormatDocument:
                        format = DocumentFormat.Doc;
                        break;
                    case WdSaveFormat.wdFormatRTF:
                        format = DocumentFormat.Rtf;
                        break;
                    case WdSaveFormat.wdFormatDocumentDefault:
                        format = DocumentFormat.OpenXml;
                        break;
                    default:
                        throw new NotSupportedException("Save format " + FileFormat + " is not supported.");
                }
            }
            string name = Convert.ToString(FileName);
            DocumentIO.Save(Model, name, format);
            this.FileName = name;
            Format = format;
        }

        /// <summary>Closes the document without saving it; the arguments the callers pass are all Missing.</summary>
        public void Close(params object[] Options)
        {
            App.Documents.Remove(this);
        }

        // ---- work shared by ranges, the selection and tables ----

        internal static bool Given(object value)
        {
            return value != null && !(value is System.Reflection.Missing);
        }

        internal static bool IsOn(object value)
        {
            return value is bool ? (bool)value : Given(value) && Convert.ToInt32(value) != 0;
        }

        internal int Length
        {
            get { return Model.Range.End.Pos; }
        }

        internal int Clamp(int pos)
        {
            return Math.Max(0, Math.Min(pos, Length));
        }

        internal void Select(int start, int end)
        {
            SelStart = Clamp(start);
            SelEnd = Math.Max(SelStart, Clamp(end));
            SelBlock = null;
        }

        internal void Select(CellBlock block)
        {
            SelBlock = block;
            SelStart = SpanStart(block);
            SelEnd = SpanEnd(block);
        }

        internal int SpanStart(CellBlock block)
        {
            return block.Cells.Select(c => c.Range.Start.Pos).DefaultIfEmpty(SelStart).Min();
        }

        internal int SpanEnd(CellBlock block)
        {
            return block.Cells.Select(c => c.Range.End.Pos).DefaultIfEmpty(SelEnd).Max();
        }

        /// <summary>The block still stands in the document (clamped), or null.</summary>
        internal CellBlock Live(CellBlock block)
        {
            if (block == null || block.Table.Rows.Count == 0 || !Model.Walk().Any(e => e.Cell != null && e.Cell.Row.Table == block.Table))
                return null;
            block.R1 = Math.Min(block.R1, block.Table.Rows.Count - 1);
            block.R2 = Math.Max(block.R1, Math.Min(block.R2, block.Table.Rows.Count - 1));
            return block;
        }

        /// <summary>Keeps the selection on its text after pos changed length by delta. A selection end
        /// at pos itself moves only when caretFollows (the text went in before it).</summary>
        internal void Edited(int pos, int delta, bool caretFollows)
        {
            if (delta >= 0)
            {
                if (SelStart > pos || (SelStart == pos && caretFollows)) SelStart += delta;
                if (SelEnd > pos || (SelEnd == pos && caretFollows)) SelEnd += delta;
            }
            else
            {
                SelStart = SelStart > pos - delta ? SelStart + delta : Math.Min(SelStart, pos);
                SelEnd = SelEnd > pos - delta ? SelEnd + delta : Math.Min(SelEnd, pos);
            }
        }

        /// <summary>Removes the characters from a to b, which lie in one paragraph.</summary>
        internal void Delete(int a, int b)
        {
            if (b <= a) return;
            Model.Replace(new RE.DocumentRange(a, b), "");
            Edited(a, a - b, false);
        }

        /// <summary>Inserts plain text at pos (CR or LF starts a paragraph); returns how much the document grew.</summary>
        internal int InsertText(int pos, string text, bool caretFollows)
        {
            int before = Length;
            Model.InsertText(new RE.DocumentPosition(pos), text ?? "");
            int delta = Length - before;
            Edited(pos, delta, caretFollows);
            return delta;
        }

        /// <summary>Inserts the blocks of another document at pos, joining its first and (when openEnd) last
        /// paragraph to the text around pos; returns how much the document grew.</summary>
        internal int InsertBlocks(int pos, List<RE.IBlock> blocks, bool openEnd, bool caretFollows)
        {
            int before = Length;
            Model.InsertFragment(pos, blocks, openEnd);
            int delta = Length - before;
            Edited(pos, delta, caretFollows);
            return delta;
        }

        /// <summary>Inserts the whole of src at pos. Its sections come in with their page settings: the text
        /// before pos joins the first of them, the text after pos the last.</summary>
        internal void InsertDocument(int pos, RE.Document src)
        {
            List<RE.Section> parts = src.SectionList.Where(s => s.Blocks.Count > 0).ToList();
            if (parts.Count == 0) return;
            Entry e = Model.Locate(pos);
            RE.Section target = e.Section;
            RE.IBlock first = parts[0].Blocks[0];
            // The block that ends each inserted section but the last; a first paragraph joins the paragraph at pos.
            List<RE.IBlock> ends = parts.Take(parts.Count - 1)
                .Select(s => s.Blocks[s.Blocks.Count - 1] == first && first is RE.Paragraph ? (RE.IBlock)e.Para : s.Blocks[s.Blocks.Count - 1])
                .ToList();
            InsertBlocks(pos, parts.SelectMany(s => s.Blocks).ToList(), true, false);
            if (e.Cell != null) return;
            CopySettings(parts[0], target);
            RE.Section current = target;
            for (int i = 1; i < parts.Count; i++)
            {
                int k = current.Blocks.IndexOf(ends[i - 1]);
                if (k < 0) break;
                RE.Section next = parts[i].CloneSettings(Model);
                next.Blocks.AddRange(current.Blocks.Skip(k + 1));
                current.Blocks.RemoveRange(k + 1, current.Blocks.Count - k - 1);
                Model.SectionList.Insert(Model.SectionList.IndexOf(current) + 1, next);
                current = next;
            }
        }

        private static void CopySettings(RE.Section from, RE.Section to)
        {
            to.Page.PaperWidth = from.Page.PaperWidth;
            to.Page.PaperHeight = from.Page.PaperHeight;
            to.Page.Landscape = from.Page.Landscape;
            to.Margins.Left = from.Margins.Left;
            to.Margins.Right = from.Margins.Right;
            to.Margins.Top = from.Margins.Top;
            to.Margins.Bottom = from.Margins.Bottom;
            to.Columns.Count = from.Columns.Count;
            to.Columns.Spacing = from.Columns.Spacing;
        }

        /// <summary>A section break at pos: the paragraph there is cut and the new section, with the same page
        /// settings, starts with the part after pos. Returns how much the document grew (one mark).</summary>
        internal int BreakSection(int pos, bool caretFollows)
        {
            int before = Length;
            Model.InsertSection(new RE.DocumentPosition(pos));
            int delta = Length - before;
            Edited(pos, delta, caretFollows);
            return delta;
        }

        /// <summary>Makes pos the start of a section, cutting the paragraph there when pos is inside it; a
        /// selection at pos goes with the text after it. Nothing is done at or before the start of a section,
        /// nor, when atEnd, at or past its end. Returns how much the document grew.</summary>
        internal int StartSectionAt(int pos, bool atEnd)
        {
            List<Entry> all = Model.Walk();
            Entry e = Model.Locate(pos);
            List<Entry> mine = all.Where(x => x.Section == e.Section).ToList();
            if (pos <= mine[0].Start || (atEnd && pos >= mine[mine.Count - 1].End)) return 0;
            if (e.Cell != null) throw new NotSupportedException("A section cannot start inside a table.");
            List<RE.IBlock> blocks = e.Section.Blocks;
            int k = blocks.IndexOf(e.Para), delta = 0;
            if (pos > e.Start)
            {
                blocks.Insert(k + 1, e.Para.SplitAt(pos - e.Start));
                k++;
                delta = 1;
                Edited(pos, 1, true);
            }
            RE.Section next = e.Section.CloneSettings(Model);
            next.Blocks.AddRange(blocks.Skip(k));
            blocks.RemoveRange(k, blocks.Count - k);
            Model.SectionList.Insert(Model.SectionList.IndexOf(e.Section) + 1, next);
            return delta;
        }

        /// <summary>The sections that characters a to b touch (a section starting at b counts only when a equals b).</summary>
        internal List<RE.Section> SectionsIn(int a, int b)
        {
            List<Entry> all = Model.Walk();
            return Model.SectionList.Where(s =>
            {
                List<Entry> mine = all.Where(x => x.Section == s).ToList();
                if (mine.Count == 0) return false;
                int start = mine[0].Start, end = mine[mine.Count - 1].End;
                return (start < b || start == a) && end >= a;
            }).ToList();
        }

        /// <summary>The paragraphs that a span touches.</summary>
        internal List<Entry> EntriesOf(ISpan span)
        {
            List<Entry> all = Model.Walk();
            CellBlock block = Live(span.Block);
            if (block != null)
            {
                HashSet<RE.TableCell> cells = new HashSet<RE.TableCell>(block.Cells);
                return all.Where(x => x.Cell != null && cells.Contains(x.Cell)).ToList();
            }
            int a = span.From, b = span.To;
            return all.Where(x => a == b ? a >= x.Start && a <= x.End : x.Start < b && x.End + 1 > a).ToList();
        }

        /// <summary>The model ranges of a span: one per cell of a block, else its characters.</summary>
        internal List<RE.DocumentRange> RangesOf(ISpan span)
        {
            CellBlock block = Live(span.Block);
            if (block != null) return block.Cells.Select(c => c.Range).ToList();
            return new List<RE.DocumentRange> { new RE.DocumentRange(span.From, span.To) };
        }

        /// <summary>The cells a span selects, as a block of the first table it touches; null outside tables.</summary>
        internal CellBlock BlockOf(ISpan span)
        {
            CellBlock block = Live(span.Block);
            if (block != null) return block;
            List<RE.TableCell> cells = EntriesOf(span).Where(x => x.Cell != null).Select(x => x.Cell).Distinct().ToList();
            if (cells.Count == 0) return null;
            RE.Table t = cells[0].Row.Table;
            cells = cells.Where(c => c.Row.Table == t).ToList();
            List<int> rows = cells.Select(c => t.Rows.List.IndexOf(c.Row)).ToList();
            return new CellBlock(t, rows.Min(), rows.Max(), cells.Min(c => c.GridColumn), cells.Max(c => c.GridColumn + c.ColumnSpan - 1));
        }

        internal CellBlock TableBlockOf(ISpan span)
        {
            CellBlock block = BlockOf(span);
            if (block == null) throw new NotSupportedException("The selection is not in a table.");
            return block;
        }

        /// <summary>The tables a span touches, in document order.</summary>
        internal List<RE.Table> TablesOf(ISpan span)
        {
            CellBlock block = Live(span.Block);
            if (block != null) return new List<RE.Table> { block.Table };
            return EntriesOf(span).Where(x => x.Cell != null).Select(x => x.Cell.Row.Table).Distinct().ToList();
        }

        /// <summary>Width between the margins of the section holding a table, in document units.</summary>
        internal float TextWidthOf(RE.Table table)
        {
            foreach (Entry x in Model.Walk())
                if (x.Cell != null && x.Cell.Row.Table == table) return x.Section.TextWidth;
            return Model.SectionList[0].TextWidth;
        }

        /// <summary>Turns the paragraphs that characters a to b touch into the rows of a table, cutting each at
        /// separator into at most columns cells (as many as the longest row needs when columns is 0). The cells
        /// keep the text and its formatting; the positions of the text do not change.</summary>
        internal RE.Table ConvertToTable(int a, int b, char separator, int columns, bool borders)
        {
            List<Entry> rows = Model.Walk().Where(x => a == b ? a >= x.Start && a <= x.End : x.Start < b && x.End + 1 > a).ToList();
            if (rows.Any(x => x.Cell != null)) throw new NotSupportedException("A table cannot be made inside a table.");
            List<List<RE.Paragraph>> cells = rows.Select(x => Cut(x.Para, separator, columns > 0 ? columns : int.MaxValue)).ToList();
            int width = columns > 0 ? columns : cells.Max(c => c.Count);
            List<RE.IBlock> container = rows[0].Container;
            int k = container.IndexOf(rows[0].Para);
            RE.Table table = RE.Table.Create(Model, rows.Count, width, RE.AutoFitBehaviorType.FixedColumnWidth, rows[0].Section.TextWidth);
            for (int r = 0; r < rows.Count; r++)
            {
                for (int c = 0; c < cells[r].Count; c++)
                {
                    RE.TableCell cell = table.Rows[r][c];
                    cell.Blocks.Clear();
                    cell.Blocks.Add(cells[r][c]);
                }
                container.Remove(rows[r].Para);
            }
            if (!borders)
            {
                foreach (RE.TableCell cell in table.Rows.SelectMany(r => r.Cells))
                    cell.Borders.Top.LineStyle = cell.Borders.Bottom.LineStyle = cell.Borders.Left.LineStyle = cell.Borders.Right.LineStyle = RE.TableBorderLineStyle.None;
            }
            container.Insert(k, table);
            // A table is always followed by a paragraph.
            if (k + 1 == container.Count) container.Add(Model.NewParagraph());
            return table;
        }

        /// <summary>Cuts a paragraph at its first max - 1 separators, dropping them.</summary>
        private static List<RE.Paragraph> Cut(RE.Paragraph p, char separator, int max)
        {
            List<RE.Paragraph> parts = new List<RE.Paragraph>();
            RE.Paragraph rest = p;
            int i;
            while (parts.Count < max - 1 && (i = rest.Text.IndexOf(separator)) >= 0)
            {
                RE.Paragraph tail = rest.SplitAt(i + 1);
                rest.Delete(i, i + 1);
                parts.Add(rest);
                rest = tail;
            }
            parts.Add(rest);
            return parts;
        }
    }
}
