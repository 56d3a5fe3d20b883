// Stand-in for DevExpress.XtraRichEdit: Document, the editable document of a RichEditDocumentServer,
// with positions and ranges. A position counts characters from the start of the document: each
// paragraph takes its text length plus one for its paragraph mark, and the paragraphs of table
// cells count in row order, the last one of a cell ending the cell.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Text;
using DevExpress.XtraRichEdit.Internal;

namespace DevExpress.XtraRichEdit.API.Native
{
    public class DocumentPosition
    {
        internal readonly int Pos;

        internal DocumentPosition(int pos)
        {
            Pos = pos;
        }

        public int ToInt()
        {
            return Pos;
        }

        public override string ToString()
        {
            return Pos.ToString();
        }
    }

    public class DocumentRange
    {
        private readonly DocumentPosition start, end;

        internal DocumentRange(int start, int end)
        {
            this.start = new DocumentPosition(start);
            this.end = new DocumentPosition(end);
        }

        public DocumentPosition Start
        {
            get { return start; }
        }

        public DocumentPosition End
        {
            get { return end; }
        }

        public int Length
        {
            get { return end.Pos - start.Pos; }
        }
    }

    public class Document
    {
        /// <summary>One paragraph as the position walk finds it.</summary>
        internal struct ParaEntry
        {
            public Paragraph Para;
            public int Start;
            public List<IBlock> Container;
            public Section Section;
            public TableCell Cell;

            public int End
            {
                get { return Start + Para.Length; }
            }
        }

        internal readonly List<Section> SectionList = new List<Section>();
        internal CharFormat DefaultChar = new CharFormat();
        internal ParaFormat DefaultPara = new ParaFormat();
        /// <summary>Set by a reader when the last paragraph it read had no paragraph mark.</summary>
        internal bool OpenEnd;
        private readonly SectionCollection sections;
        private readonly TableCollection tables;

        internal Document(bool empty)
        {
            sections = new SectionCollection(SectionList);
            tables = new TableCollection(this);
            if (!empty)
            {
                Section s = new Section(this);
                s.Blocks.Add(NewParagraph());
                SectionList.Add(s);
            }
        }

        internal Paragraph NewParagraph()
        {
            return new Paragraph(DefaultPara.Clone(), DefaultChar.Clone());
        }

        public SectionCollection Sections
        {
            get { return sections; }
        }

        public TableCollection Tables
        {
            get { return tables; }
        }

        public DocumentRange Range
        {
            get
            {
                List<ParaEntry> all = Walk();
                return new DocumentRange(0, all.Count == 0 ? 0 : all[all.Count - 1].End);
            }
        }

        /// <summary>The document has no view: the caret stays at the start.</summary>
        public DocumentPosition CaretPosition
        {
            get { return new DocumentPosition(0); }
        }

        public string Text
        {
            get { return GetText(Range); }
        }

        public string RtfText
        {
            get { return RtfWriter.Write(this); }
        }

        /// <summary>The document as an HTML page; setting it replaces the content with the HTML read in.</summary>
        public string HtmlText
        {
            get { return HtmlWriter.Write(this); }
            set
            {
                Document read = HtmlReader.Read(value ?? "");
                Section first = SectionList.Count > 0 ? SectionList[0] : new Section(this);
                SectionList.Clear();
                Section s = first.CloneSettings(this);
                s.Blocks.AddRange(read.SectionList.SelectMany(x => x.Blocks));
                Adopt(s.Blocks);
                SectionList.Add(s);
            }
        }

        /// <summary>
        /// Empty here, so nothing is held back until EndUpdate, unlike DevExpress, where
        /// BeginUpdate locks the document against updates until EndUpdate is called.
        /// </summary>
        public void BeginUpdate()
        {
        }

        /// <summary>
        /// Empty here as well, so there is nothing to release or apply, unlike DevExpress, where
        /// EndUpdate unlocks the document and applies the updates held back since BeginUpdate.
        /// </summary>
        public void EndUpdate()
        {
        }

        /// <summary>
        /// Returns nothing here, unlike DevExpress, where AppendText returns the range of the
        /// appended text.
        /// </summary>
        public void AppendText(string text)
        {
            InsertText(Range.End, text);
        }

        public void AppendRtfText(string rtfText)
        {
            Document read = RtfReader.Read(rtfText ?? "");
            InsertFragment(Range.End.Pos, read.SectionList.SelectMany(s => s.Blocks).ToList(), read.OpenEnd);
        }

        /// <summary>Appends the content of a file, starting a new paragraph when the last one has text.</summary>
        public void AppendDocumentContent(string fileName, DocumentFormat documentFormat)
        {
            Document read = DocumentIO.Load(fileName, documentFormat);
            ParaEntry last = Walk().Last();
            if (last.Para.Length > 0)
                last.Container.Insert(last.Container.IndexOf(last.Para) + 1, last.Para.SplitAt(last.Para.Length));
            InsertFragment(Range.End.Pos, read.SectionList.SelectMany(s => s.Blocks).ToList(), true);
        }

        /// <summary>Inserts plain text in the format of the text at pos; line breaks start new paragraphs.</summary>
        public void InsertText(DocumentPosition pos, string text)
        {
            ParaEntry e = Locate(pos.Pos);
            CharFormat format = e.Para.FormatAt(pos.Pos - e.Start);
            string[] lines = (text ?? "").Replace("\r\n", "\n").Replace('\r', '\n').Split('\n');
            List<IBlock> fragment = new List<IBlock>();
            foreach (string line in lines)
            {
                Paragraph p = new Paragraph(e.Para.Format.Clone(), format.Clone());
                if (line.Length > 0) p.Runs.Add(new Run(line, format.Clone()));
                fragment.Add(p);
            }
            InsertFragment(pos.Pos, fragment, true);
        }

        public void InsertImage(DocumentPosition pos, Image image)
        {
            ParaEntry e = Locate(pos.Pos);
            Run run = new Run(Run.ImageChar.ToString(), e.Para.FormatAt(pos.Pos - e.Start).Clone());
            run.Image = DocumentImage.FromImage(image);
            e.Para.InsertRuns(pos.Pos - e.Start, new[] { run });
        }

        /// <summary>Starts a new section at pos, with the page settings of the section it cuts.</summary>
        public Section InsertSection(DocumentPosition pos)
        {
            ParaEntry e = Locate(pos.Pos);
            if (e.Cell != null) throw new NotSupportedException("A section cannot start inside a table.");
            int k = e.Container.IndexOf(e.Para);
            Paragraph tail = e.Para.SplitAt(pos.Pos - e.Start);
            Section s = e.Section.CloneSettings(this);
            s.Blocks.Add(tail);
            s.Blocks.AddRange(e.Container.Skip(k + 1));
            e.Container.RemoveRange(k + 1, e.Container.Count - k - 1);
            SectionList.Insert(SectionList.IndexOf(e.Section) + 1, s);
            return s;
        }

        /// <summary>Every occurrence of text within a paragraph.</summary>
        public DocumentRange[] FindAll(string text, SearchOptions options)
        {
            List<DocumentRange> found = new List<DocumentRange>();
            if (string.IsNullOrEmpty(text)) return found.ToArray();
            // Only CaseSensitive is read from options, and WholeWord is ignored here, unlike
            // DevExpress, where WholeWord keeps only the matches that are whole words.
            StringComparison cmp = (options & SearchOptions.CaseSensitive) != 0 ? StringComparison.Ordinal : StringComparison.OrdinalIgnoreCase;
            foreach (ParaEntry e in Walk())
            {
                string t = e.Para.Text;
                for (int i = t.IndexOf(text, cmp); i >= 0; i = t.IndexOf(text, i + text.Length, cmp))
                    found.Add(new DocumentRange(e.Start + i, e.Start + i + text.Length));
            }
            return found.ToArray();
        }

        /// <summary>Replaces the text of a range that lies within one paragraph.</summary>
        public void Replace(DocumentRange range, string text)
        {
            ParaEntry e = Locate(range.Start.Pos);
            // A range that crosses a paragraph mark throws here, unlike DevExpress, where Replace
            // also takes a range that spans paragraphs.
            if (range.End.Pos > e.End) throw new NotSupportedException("The range crosses a paragraph mark.");
            int from = range.Start.Pos - e.Start;
            CharFormat format = e.Para.FormatAt(from + 1).Clone();
            e.Para.Delete(from, range.End.Pos - e.Start);
            if (!string.IsNullOrEmpty(text)) e.Para.InsertRuns(from, new[] { new Run(text, format) });
        }

        /// <summary>The text of a range; each paragraph mark inside it reads as CR LF.</summary>
        public string GetText(DocumentRange range)
        {
            StringBuilder sb = new StringBuilder();
            int a = range.Start.Pos, b = range.End.Pos;
            foreach (ParaEntry e in Walk())
            {
                if (e.End + 1 <= a) continue;
                if (e.Start >= b) break;
                sb.Append(e.Para.GetText(a - e.Start, b - e.Start));
                if (b > e.End) sb.Append("\r\n");
            }
            return sb.ToString();
        }

        public DocumentImageCollection GetImages(DocumentRange range)
        {
            List<DocumentImage> found = new List<DocumentImage>();
            foreach (ParaEntry e in Pieces(range))
            {
                int pos = e.Start;
                foreach (Run r in e.Para.Runs)
                {
                    if (r.Image != null && pos >= range.Start.Pos && pos < range.End.Pos) found.Add(r.Image);
                    pos += r.Text.Length;
                }
            }
            return new DocumentImageCollection(found);
        }

        public CharacterProperties BeginUpdateCharacters(DocumentRange range)
        {
            List<CharFormat> formats = new List<CharFormat>();
            foreach (ParaEntry e in Pieces(range))
            {
                int from = Math.Max(range.Start.Pos, e.Start) - e.Start, to = Math.Min(range.End.Pos, e.End) - e.Start;
                int pos = 0;
                foreach (Run r in e.Para.Runs)
                {
                    if (pos < to && pos + r.Text.Length > from) formats.Add(r.Format);
                    pos += r.Text.Length;
                }
            }
            if (formats.Count == 0)
                formats.AddRange(Pieces(range).Select(e => e.Para.MarkFormat).Take(1));
            return new CharacterProperties(range, formats);
        }

        /// <summary>Applies what was set on props to the text of its range, and to the marks of paragraphs it wholly covers.</summary>
        public void EndUpdateCharacters(CharacterProperties props)
        {
            if (props.Changes.Count == 0) return;
            foreach (ParaEntry e in Pieces(props.Range))
            {
                int from = Math.Max(props.Range.Start.Pos, e.Start) - e.Start, to = Math.Min(props.Range.End.Pos, e.End) - e.Start;
                foreach (Run r in e.Para.RunsIn(from, to))
                {
                    r.Format = r.Format.Clone();
                    foreach (Action<CharFormat> change in props.Changes) change(r.Format);
                }
                if (from == 0 && to == e.Para.Length)
                    foreach (Action<CharFormat> change in props.Changes) change(e.Para.MarkFormat);
                e.Para.Normalize();
            }
        }

        public ParagraphProperties BeginUpdateParagraphs(DocumentRange range)
        {
            return new ParagraphProperties(range, Pieces(range).Select(e => e.Para.Format).ToList());
        }

        public void EndUpdateParagraphs(ParagraphProperties props)
        {
            foreach (ParaEntry e in Pieces(props.Range))
                foreach (Action<ParaFormat> change in props.Changes) change(e.Para.Format);
        }

        // ---- model work behind the members above ----

        internal static IEnumerable<Paragraph> ParagraphsOf(IEnumerable<IBlock> blocks)
        {
            foreach (IBlock b in blocks)
            {
                Paragraph p = b as Paragraph;
                if (p != null)
                {
                    yield return p;
                    continue;
                }
                foreach (TableRow row in ((Table)b).Rows)
                    foreach (TableCell cell in row.CellList)
                        foreach (Paragraph q in ParagraphsOf(cell.Blocks))
                            yield return q;
            }
        }

        /// <summary>Every paragraph with its start position, in document order.</summary>
        internal List<ParaEntry> Walk()
        {
            List<ParaEntry> list = new List<ParaEntry>();
            int pos = 0;
            foreach (Section s in SectionList)
                WalkBlocks(s.Blocks, s, null, ref pos, list);
            return list;
        }

        private static void WalkBlocks(List<IBlock> blocks, Section section, TableCell cell, ref int pos, List<ParaEntry> list)
        {
            foreach (IBlock b in blocks)
            {
                Paragraph p = b as Paragraph;
                if (p != null)
                {
                    list.Add(new ParaEntry { Para = p, Start = pos, Container = blocks, Section = section, Cell = cell });
                    pos += p.Length + 1;
                }
                else
                {
                    foreach (TableRow row in ((Table)b).Rows)
                        foreach (TableCell c in row.CellList)
                            WalkBlocks(c.Blocks, section, c, ref pos, list);
                }
            }
        }

        /// <summary>The paragraph that holds pos; a position past the end is taken as the end.</summary>
        internal ParaEntry Locate(int pos)
        {
            List<ParaEntry> all = Walk();
            foreach (ParaEntry e in all)
                if (pos <= e.End) return e;
            return all[all.Count - 1];
        }

        /// <summary>The paragraphs that a range touches (an empty range touches the paragraph that holds it).</summary>
        private List<ParaEntry> Pieces(DocumentRange range)
        {
            int a = range.Start.Pos, b = range.End.Pos;
            return Walk().Where(e => (e.Start < b && e.End + 1 > a) || (a == b && a >= e.Start && a <= e.End)).ToList();
        }

        internal DocumentRange RangeOf(Table table)
        {
            List<ParaEntry> mine = Walk().Where(e => e.Cell != null && e.Cell.Row.Table == table).ToList();
            if (mine.Count == 0) return new DocumentRange(0, 0);
            return new DocumentRange(mine[0].Start, mine[mine.Count - 1].End + 1);
        }

        internal DocumentRange RangeOf(TableCell cell)
        {
            List<ParaEntry> mine = Walk().Where(e => e.Cell == cell).ToList();
            if (mine.Count == 0) return new DocumentRange(0, 0);
            return new DocumentRange(mine[0].Start, mine[mine.Count - 1].End);
        }

        internal Table AddTable(DocumentPosition pos, int rowCount, int columnCount, AutoFitBehaviorType fit)
        {
            ParaEntry e = Locate(pos.Pos);
            if (e.Cell != null) throw new NotSupportedException("A table cannot be added inside a table.");
            int k = e.Container.IndexOf(e.Para);
            int offset = pos.Pos - e.Start;
            if (offset > 0)
            {
                e.Container.Insert(k + 1, e.Para.SplitAt(offset));
                k++;
            }
            Table table = Table.Create(this, rowCount, columnCount, fit, e.Section.TextWidth);
            e.Container.Insert(k, table);
            return table;
        }

        /// <summary>Points the tables of blocks read from another document at this one.</summary>
        internal void Adopt(IEnumerable<IBlock> blocks)
        {
            foreach (Table t in blocks.OfType<Table>())
                t.Doc = this;
        }

        /// <summary>Inserts blocks at pos. The first paragraph of the fragment joins the text before pos and
        /// ends where it ended; an open last paragraph joins the text after pos.</summary>
        internal void InsertFragment(int pos, List<IBlock> fragment, bool openEnd)
        {
            if (fragment.Count == 0) return;
            ParaEntry e = Locate(pos);
            Paragraph head = e.Para;
            int offset = pos - e.Start;
            if (fragment.Count == 1 && openEnd)
            {
                head.InsertRuns(offset, ((Paragraph)fragment[0]).Runs);
                return;
            }
            if (e.Cell != null && fragment.Any(b => b is Table))
                throw new NotSupportedException("A table cannot be inserted inside a table.");
            List<IBlock> container = e.Container;
            int k = container.IndexOf(head);
            Paragraph tail = head.SplitAt(offset);
            container.Insert(k + 1, tail);
            int at = k + 1, first = 0, last = fragment.Count;
            Paragraph f0 = fragment[0] as Paragraph;
            if (f0 != null)
            {
                head.InsertRuns(head.Length, f0.Runs);
                head.Format = f0.Format.Clone();
                head.MarkFormat = f0.MarkFormat.Clone();
                first = 1;
            }
            else if (head.Length == 0)
            {
                container.RemoveAt(k);
                at = k;
            }
            Paragraph fl = fragment[fragment.Count - 1] as Paragraph;
            if (openEnd && fl != null && fragment.Count - 1 >= first)
            {
                if (tail.Length == 0)
                {
                    tail.Format = fl.Format.Clone();
                    tail.MarkFormat = fl.MarkFormat.Clone();
                }
                tail.InsertRuns(0, fl.Runs);
                last = fragment.Count - 1;
            }
            List<IBlock> middle = fragment.GetRange(first, last - first);
            Adopt(middle);
            container.InsertRange(at, middle);
        }
    }
}
