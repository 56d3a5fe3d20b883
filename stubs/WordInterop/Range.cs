// Stand-in for Word automation (Microsoft.Office.Interop.Word): ranges of a document and the
// selection (insertion point) of the active document, working on the document model of the
// DevExpress.XtraRichEdit stand-in.
using System;
using System.Collections.Generic;
using System.Linq;
using DevExpress.XtraRichEdit;
using DevExpress.XtraRichEdit.Internal;
using RE = DevExpress.XtraRichEdit.API.Native;

namespace Microsoft.Office.Interop.Word
{
    public class Range : ISpan
    {
        private readonly Document owner;
        private int start, end;

        internal Range(Document owner, int start, int end)
        {
            this.owner = owner;
            this.start = start;
            this.end = end;
        }

        Document ISpan.Owner
        {
            get { return owner; }
        }

        int ISpan.From
        {
            get { return owner.Clamp(start); }
        }

        int ISpan.To
        {
            get { return owner.Clamp(end); }
        }

        CellBlock ISpan.Block
        {
            get { return null; }
        }

        public int Start
        {
            get { return start; }
            set
            {
                start = owner.Clamp(value);
                if (end < start) end = start;
            }
        }

        public int End
        {
            get { return end; }
            set
            {
                end = owner.Clamp(value);
                if (start > end) start = end;
            }
        }

        /// <summary>Replaces the text of the range (within one paragraph) with value; CR starts a new paragraph.
        /// The range then covers the new text.</summary>
        public string Text
        {
            set
            {
                owner.Delete(start, end);
                end = start + owner.InsertText(start, value, false);
            }
        }

        /// <summary>Page settings of the sections in the range; setting them makes the range sections of its own.</summary>
        public PageSetup PageSetup
        {
            get { return new PageSetup(this, true); }
        }

        public Tables Tables
        {
            get { return new Tables(owner, owner.TablesOf(this)); }
        }

        /// <summary>Inserts the content of a file (RTF, .docx, or a .doc holding RTF) at the end of the range,
        /// keeping the page settings of its sections; at the end of the document it starts a paragraph of its
        /// own. The other arguments the callers pass are all Missing.</summary>
        public void InsertFile(string FileName, params object[] Options)
        {
            RE.Document file = DocumentIO.Load(FileName, DocumentFormat.Undefined);
            int pos = owner.Clamp(end);
            if (pos == owner.Length && owner.Model.Locate(pos).Para.Length > 0)
                pos += owner.InsertText(pos, "\r", false);
            owner.InsertDocument(pos, file);
        }

        /// <summary>Inserts a page, column or section break at the start of the range.</summary>
        public void InsertBreak(object Type = null)
        {
            WdBreakType type = Document.Given(Type) ? (WdBreakType)Convert.ToInt32(Type) : WdBreakType.wdPageBreak;
            if (type == WdBreakType.wdSectionBreakNextPage)
                owner.BreakSection(start, false);
            else
                owner.InsertText(start, Selection.BreakText(type), false);
        }

        /// <summary>Turns the paragraphs of the range into a table: one row per paragraph, cut into NumColumns
        /// cells at Separator (the application's DefaultTableSeparator when missing). NumRows is the row count the
        /// caller expects; the paragraphs decide it. InitialColumnWidth and Format are not used; with ApplyBorders
        /// false the cells get no borders.</summary>
        public Table ConvertToTable(object Separator = null, object NumRows = null, object NumColumns = null,
            object InitialColumnWidth = null, object Format = null, object ApplyBorders = null)
        {
            string separator = Document.Given(Separator) ? Convert.ToString(Separator) : owner.App.DefaultTableSeparator;
            int columns = Document.Given(NumColumns) ? Convert.ToInt32(NumColumns) : 0;
            bool borders = !Document.Given(ApplyBorders) || Document.IsOn(ApplyBorders);
            return new Table(owner, owner.ConvertToTable(start, end, separator[0], columns, borders));
        }
    }

    /// <summary>The insertion point or selected text or cells of the active document. Its Font,
    /// ParagraphFormat, Cells and Borders follow the selection as it moves.</summary>
    public class Selection : ISpan
    {
        private readonly ApplicationClass app;

        internal Selection(ApplicationClass app)
        {
            this.app = app;
        }

        private Document Doc
        {
            get { return app.ActiveDocument; }
        }

        Document ISpan.Owner
        {
            get { return Doc; }
        }

        int ISpan.From
        {
            get
            {
                Document d = Doc;
                CellBlock block = d.Live(d.SelBlock);
                return block != null ? d.SpanStart(block) : d.Clamp(d.SelStart);
            }
        }

        int ISpan.To
        {
            get
            {
                Document d = Doc;
                CellBlock block = d.Live(d.SelBlock);
                return block != null ? d.SpanEnd(block) : d.Clamp(d.SelEnd);
            }
        }

        CellBlock ISpan.Block
        {
            get { return Doc.Live(Doc.SelBlock); }
        }

        private ISpan Span
        {
            get { return this; }
        }

        public int Start
        {
            get { return Span.From; }
            set { Doc.Select(value, Math.Max(value, Span.To)); }
        }

        public int End
        {
            get { return Span.To; }
        }

        public Font Font
        {
            get { return new Font(this); }
        }

        public ParagraphFormat ParagraphFormat
        {
            get { return new ParagraphFormat(this); }
        }

        /// <summary>Page settings of the sections the selection is in.</summary>
        public PageSetup PageSetup
        {
            get { return new PageSetup(this, false); }
        }

        public Tables Tables
        {
            get { return new Tables(Doc, Doc.TablesOf(this)); }
        }

        public Cells Cells
        {
            get { return new Cells(this); }
        }

        public Rows Rows
        {
            get { return new Rows(this); }
        }

        public Columns Columns
        {
            get { return new Columns(this); }
        }

        /// <summary>The borders of the selected cells: Borders(WdBorderType).</summary>
        public Borders Borders
        {
            get { return new Borders(this); }
        }

        /// <summary>Puts the clipboard's RTF (else its plain text) in place of the selection.</summary>
        public void Paste()
        {
            string rtf = System.Windows.Forms.Clipboard.GetText(System.Windows.Forms.TextDataFormat.Rtf);
            if (string.IsNullOrEmpty(rtf))
            {
                TypeText(System.Windows.Forms.Clipboard.GetText());
                return;
            }
            RE.Document read = RtfReader.Read(rtf);
            int pos = Clear();
            int delta = Doc.InsertBlocks(pos, read.SectionList.SelectMany(s => s.Blocks).ToList(), read.OpenEnd, false);
            Doc.Select(pos + delta, pos + delta);
        }

        /// <summary>Puts Text in place of the selection; CR starts a new paragraph.</summary>
        public void TypeText(string Text)
        {
            int pos = Clear();
            int delta = Doc.InsertText(pos, Text, false);
            Doc.Select(pos + delta, pos + delta);
        }

        public void TypeParagraph()
        {
            TypeText("\r");
        }

        public void InsertBreak(object Type = null)
        {
            WdBreakType type = Document.Given(Type) ? (WdBreakType)Convert.ToInt32(Type) : WdBreakType.wdPageBreak;
            if (type == WdBreakType.wdSectionBreakNextPage)
            {
                int pos = Clear();
                int delta = Doc.BreakSection(pos, false);
                Doc.Select(pos + delta, pos + delta);
            }
            else
            {
                TypeText(BreakText(type));
            }
        }

        internal static string BreakText(WdBreakType type)
        {
            return type == WdBreakType.wdColumnBreak ? ((char)14).ToString() : "\f";
        }

        /// <summary>Removes the selected text and returns where it was; selected cells keep their text.</summary>
        private int Clear()
        {
            int from = Span.From, to = Span.To;
            if (Span.Block == null) Doc.Delete(from, to);
            return from;
        }

        public void WholeStory()
        {
            Doc.Select(0, Doc.Length);
        }

        /// <summary>To the end of the document (wdStory) or else of the paragraph; Extend keeps the start.</summary>
        public void EndKey(object Unit = null, object Extend = null)
        {
            Document d = Doc;
            int to = Span.To;
            int target = Document.Given(Unit) && Convert.ToInt32(Unit) == (int)WdUnits.wdStory
                ? d.Length
                : d.Model.Locate(to).End;
            d.Select(Document.IsOn(Extend) ? Span.From : target, target);
        }

        /// <summary>Count characters to the right (Unit 1), or, when cells are selected, count cells of the
        /// first selected row; Extend widens the selection instead of moving it.</summary>
        public void MoveRight(object Unit = null, object Count = null, object Extend = null)
        {
            Document d = Doc;
            int count = Document.Given(Count) ? Convert.ToInt32(Count) : 1;
            CellBlock block = Span.Block;
            if (block != null)
            {
                List<RE.TableCell> cells = CellBlock.Numbered(block.Table.Rows[block.R1]);
                RE.TableCell last = CellBlock.At(block.Table.Rows[block.R1], block.G2);
                int i = Math.Max(0, Math.Min(cells.IndexOf(last) + count, cells.Count - 1));
                if (Document.IsOn(Extend))
                {
                    block.G2 = Math.Max(block.G2, cells[i].GridColumn + cells[i].ColumnSpan - 1);
                    d.Select(block);
                }
                else
                {
                    d.Select(CellBlock.Of(cells[i]));
                }
                return;
            }
            int target = d.Clamp(Span.To + count);
            d.Select(Document.IsOn(Extend) ? Span.From : target, target);
        }

        /// <summary>Count lines down (Unit 5): paragraphs, or, when cells are selected, table rows; Extend
        /// widens the selection instead of moving it.</summary>
        public void MoveDown(object Unit = null, object Count = null, object Extend = null)
        {
            Document d = Doc;
            int count = Document.Given(Count) ? Convert.ToInt32(Count) : 1;
            CellBlock block = Span.Block;
            if (block != null)
            {
                int row = Math.Min(block.R2 + count, block.Table.Rows.Count - 1);
                if (Document.IsOn(Extend))
                {
                    block.R2 = row;
                    d.Select(block);
                }
                else
                {
                    d.Select(CellBlock.Of(CellBlock.At(block.Table.Rows[row], block.G1)));
                }
                return;
            }
            List<RE.Document.ParaEntry> all = d.Model.Walk();
            int i = all.FindIndex(x => Span.To >= x.Start && Span.To <= x.End);
            int target = all[Math.Min(i + count, all.Count - 1)].Start;
            d.Select(Document.IsOn(Extend) ? Span.From : target, target);
        }
    }

    /// <summary>Page settings of the sections that a span touches.</summary>
    public class PageSetup
    {
        private readonly ISpan span;
        private readonly bool ownSections;

        /// <summary>With ownSections, setting a value first makes the span sections of its own.</summary>
        internal PageSetup(ISpan span, bool ownSections)
        {
            this.span = span;
            this.ownSections = ownSections;
        }

        internal List<RE.Section> Sections(bool setting)
        {
            Document d = span.Owner;
            int a = span.From, b = span.To;
            if (setting && ownSections)
            {
                int grown = d.StartSectionAt(a, false);
                a += grown;
                b += grown;
                d.StartSectionAt(b, true);
            }
            return d.SectionsIn(a, b);
        }

        public WdOrientation Orientation
        {
            get { return Sections(false).First().Page.Landscape ? WdOrientation.wdOrientLandscape : WdOrientation.wdOrientPortrait; }
            set
            {
                foreach (RE.Section s in Sections(true))
                    s.Page.Landscape = value == WdOrientation.wdOrientLandscape;
            }
        }

        public TextColumns TextColumns
        {
            get { return new TextColumns(this); }
        }
    }

    /// <summary>The newspaper columns of the sections of a PageSetup, always of equal width.</summary>
    public class TextColumns
    {
        private readonly PageSetup setup;

        internal TextColumns(PageSetup setup)
        {
            this.setup = setup;
        }

        public void SetCount(int NumColumns)
        {
            foreach (RE.Section s in setup.Sections(true))
                s.Columns.Count = Math.Max(1, NumColumns);
        }

        /// <summary>Held only: the columns are always evenly spaced.</summary>
        public bool EvenlySpaced { get; set; }

        /// <summary>Held only: no line is drawn between columns.</summary>
        public bool LineBetween { get; set; }

        /// <summary>Space between columns, in points.</summary>
        public float Spacing
        {
            get { return setup.Sections(false).First().Columns.Spacing * 72f / 300f; }
            set
            {
                foreach (RE.Section s in setup.Sections(true))
                    s.Columns.Spacing = value * 300f / 72f;
            }
        }
    }

    /// <summary>Character formatting of a span: each value set applies to its text, or, at an empty
    /// insertion point, to the paragraph mark (the format of text that comes next).</summary>
    public class Font
    {
        private readonly ISpan span;

        internal Font(ISpan span)
        {
            this.span = span;
        }

        private void Apply(Action<RE.CharacterProperties> change)
        {
            Document d = span.Owner;
            foreach (RE.DocumentRange r in d.RangesOf(span))
            {
                RE.CharacterProperties p = d.Model.BeginUpdateCharacters(r);
                change(p);
                d.Model.EndUpdateCharacters(p);
            }
        }

        public string Name
        {
            set { Apply(p => p.FontName = value); }
        }

        /// <summary>In points.</summary>
        public float Size
        {
            set { Apply(p => p.FontSize = value); }
        }

        public bool Bold
        {
            set { Apply(p => p.Bold = value); }
        }

        public bool Italic
        {
            set { Apply(p => p.Italic = value); }
        }

        /// <summary>0 or False for none, anything else for a single line.</summary>
        public object Underline
        {
            set { Apply(p => p.Underline = Document.IsOn(value) ? RE.UnderlineType.Single : RE.UnderlineType.None); }
        }

        /// <summary>Held only: the document model has no struck-through text.</summary>
        public bool StrikeThrough { get; set; }

        /// <summary>An RGB value: red + green * 256 + blue * 65536.</summary>
        public int Color
        {
            set { Apply(p => p.ForeColor = Colors.FromRgb(value)); }
        }
    }

    internal static class Colors
    {
        internal static System.Drawing.Color FromRgb(int value)
        {
            return System.Drawing.Color.FromArgb(value & 0xFF, (value >> 8) & 0xFF, (value >> 16) & 0xFF);
        }
    }

    /// <summary>Paragraph formatting of the paragraphs a span touches; lengths in points.</summary>
    public class ParagraphFormat
    {
        private readonly ISpan span;

        internal ParagraphFormat(ISpan span)
        {
            this.span = span;
        }

        private void Each(Action<RE.ParaFormat> change)
        {
            foreach (RE.Paragraph p in span.Owner.EntriesOf(span).Select(x => x.Para).Distinct())
                change(p.Format);
        }

        /// <summary>0 left, 1 centre, 2 right, 3 justified.</summary>
        public int Alignment
        {
            set
            {
                RE.ParagraphAlignment a = value == 1 ? RE.ParagraphAlignment.Center
                    : value == 2 ? RE.ParagraphAlignment.Right
                    : value == 3 ? RE.ParagraphAlignment.Justify : RE.ParagraphAlignment.Left;
                Each(f => f.Alignment = a);
            }
        }

        public float SpaceBefore
        {
            set { Each(f => f.SpacingBefore = value * 300f / 72f); }
        }

        public float SpaceAfter
        {
            set { Each(f => f.SpacingAfter = value * 300f / 72f); }
        }

        /// <summary>Held only: the spacing is always the one set.</summary>
        public bool SpaceBeforeAuto { get; set; }

        /// <summary>Held only: the spacing is always the one set.</summary>
        public bool SpaceAfterAuto { get; set; }

        public WdLineSpacing LineSpacingRule
        {
            set
            {
                RE.ParagraphLineSpacing rule;
                switch (value)
                {
                    case WdLineSpacing.wdLineSpace1pt5: rule = RE.ParagraphLineSpacing.Sesquialteral; break;
                    case WdLineSpacing.wdLineSpaceDouble: rule = RE.ParagraphLineSpacing.Double; break;
                    case WdLineSpacing.wdLineSpaceAtLeast: rule = RE.ParagraphLineSpacing.AtLeast; break;
                    case WdLineSpacing.wdLineSpaceExactly: rule = RE.ParagraphLineSpacing.Exactly; break;
                    case WdLineSpacing.wdLineSpaceMultiple: rule = RE.ParagraphLineSpacing.Multiple; break;
                    default: rule = RE.ParagraphLineSpacing.Single; break;
                }
                Each(f => f.LineSpacingType = rule);
            }
        }

        /// <summary>In points: the height for at-least and exact spacing, 12 points a line for multiple spacing.</summary>
        public float LineSpacing
        {
            set
            {
                Each(f =>
                {
                    if (f.LineSpacingType == RE.ParagraphLineSpacing.Multiple) f.LineSpacing = value / 12f;
                    else if (f.LineSpacingType == RE.ParagraphLineSpacing.AtLeast || f.LineSpacingType == RE.ParagraphLineSpacing.Exactly) f.LineSpacing = value * 300f / 72f;
                });
            }
        }
    }
}
