// Stand-in for DevExpress.XtraRichEdit: reads RTF into a Document: paragraphs and their alignment,
// indents and spacing; bold, italic, underline, font, size and colour; tabs, line, page and column
// breaks; Unicode and code-page characters; tables (row alignment, cell widths, borders, shading,
// vertical alignment, horizontal and vertical merges); sections with page size, orientation,
// margins and columns; PNG and JPEG pictures. Destinations it has no use for are skipped.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Text;
using DevExpress.XtraRichEdit.API.Native;
using DevExpress.XtraRichEdit.Utils;

namespace DevExpress.XtraRichEdit.Internal
{
    internal sealed class RtfReader
    {
        private enum Dest
        {
            Text,
            Skip,
            FontTable,
            ColorTable,
            Picture
        }

        private sealed class GroupState
        {
            public CharFormat Chr;
            public Dest Dest;
            public int Uc = 1;
            public bool Hidden;

            public GroupState Clone()
            {
                GroupState s = (GroupState)MemberwiseClone();
                s.Chr = Chr.Clone();
                return s;
            }
        }

        private sealed class CellDef
        {
            public int Right;
            public VerticalMerge VMerge;
            public bool MergeIntoPrevious;
            public TableCellVerticalAlignment VAlign;
            public Color Back = Color.Empty;
            public readonly TableCellBorder[] Borders = { new TableCellBorder(), new TableCellBorder(), new TableCellBorder(), new TableCellBorder() };

            public CellDef()
            {
                // Without a border control word an RTF cell has no border.
                foreach (TableCellBorder b in Borders) b.LineStyle = TableBorderLineStyle.None;
            }
        }

        private sealed class SectionState
        {
            public int Width = 11906, Height = 16838, Left = 1417, Right = 1417, Top = 1417, Bottom = 1417, Cols = 1, ColSpacing;
            public bool Landscape;

            public SectionState Clone()
            {
                return (SectionState)MemberwiseClone();
            }
        }

        /// <summary>
        /// Each of these destinations is dropped whole, contents included, so styles, lists,
        /// headers, footers, footnotes, comments, bookmarks and field codes are lost; DevExpress's
        /// own RTF import keeps them. A field's result text still arrives as plain runs, since its
        /// result group is not in this set.
        /// </summary>
        private static readonly HashSet<string> SkippedDestinations = new HashSet<string>
        {
            "stylesheet", "info", "header", "footer", "headerl", "headerr", "headerf", "footerl", "footerr", "footerf",
            "footnote", "fldinst", "object", "listtable", "listoverridetable", "rsidtbl", "generator", "xmlnstbl",
            "themedata", "colorschememapping", "latentstyles", "datastore", "filetbl", "revtbl", "pgdsctbl", "nonshppict",
            "comment", "annotation", "atnid", "atnauthor", "bkmkstart", "bkmkend", "tc", "txe", "xe", "do", "private",
            "pn", "docvar", "userprops", "author", "operator", "title", "subject", "keywords", "company", "template", "mmathPr"
        };

        private readonly string rtf;
        private int i;
        private readonly Stack<GroupState> stack = new Stack<GroupState>();
        private GroupState st = new GroupState();
        private bool starred;
        private int ucSkip;
        private Encoding codepage = Encoding.GetEncoding(1252);

        private readonly Document doc = new Document(true);
        private Section section;
        private SectionState docSection = new SectionState();
        private SectionState sec;

        private readonly Dictionary<int, string> fontNames = new Dictionary<int, string>();
        private int deff;
        private int fontNum = -1;
        private readonly StringBuilder fontName = new StringBuilder();
        private readonly List<Color> colorTable = new List<Color>();
        private int red, green, blue;
        private bool colorGiven;

        private readonly StringBuilder picHex = new StringBuilder();
        private string picType;
        private int picWGoal, picHGoal, picW, picH;

        private ParaFormat para = new ParaFormat();
        private int sl;
        private bool slMult;
        private bool inTable;
        private bool pageBreakBefore;
        private Paragraph current;

        private Table table;
        private readonly List<int[]> rights = new List<int[]>();
        private List<CellDef> rowDefs = new List<CellDef>();
        private CellDef pendingCell = new CellDef();
        private TableBorder borderTarget;
        private TableRowAlignment rowAlign;
        private readonly List<List<IBlock>> rowCells = new List<List<IBlock>>();
        private List<IBlock> cellBlocks = new List<IBlock>();

        private RtfReader(string rtf)
        {
            this.rtf = rtf;
            st.Chr = Plain();
            sec = docSection.Clone();
            section = new Section(doc);
            doc.SectionList.Add(section);
        }

        internal static Document Read(string rtf)
        {
            return new RtfReader(rtf).Parse();
        }

        private CharFormat Plain()
        {
            string name;
            return new CharFormat { FontName = fontNames.TryGetValue(deff, out name) ? name : "Times New Roman", FontSize = 12f };
        }

        private Document Parse()
        {
            while (i < rtf.Length)
            {
                char c = rtf[i++];
                switch (c)
                {
                    case '{':
                        stack.Push(st);
                        st = st.Clone();
                        break;
                    case '}':
                        if (stack.Count == 0) break;
                        GroupState closed = st;
                        st = stack.Pop();
                        EndGroup(closed);
                        break;
                    case '\\':
                        ControlWord();
                        break;
                    case '\r':
                    case '\n':
                        break;
                    default:
                        Text(c.ToString());
                        break;
                }
            }
            if (current != null && current.Runs.Count > 0)
            {
                EndParagraph();
                doc.OpenEnd = true;
            }
            CloseTable();
            ApplySection();
            foreach (Section s in doc.SectionList)
            {
                if (s.Blocks.Count > 0 && (s != section || s.Blocks[s.Blocks.Count - 1] is Paragraph)) continue;
                // The paragraph that closes a document ending in a table has no mark of its own.
                s.Blocks.Add(new Paragraph(new ParaFormat(), st.Chr.Clone()));
                if (s == section) doc.OpenEnd = true;
            }
            return doc;
        }

        private void EndGroup(GroupState closed)
        {
            if (closed.Dest == Dest.FontTable && st.Dest != Dest.FontTable)
                st.Chr.FontName = Plain().FontName;
            if (closed.Dest == Dest.Picture && st.Dest != Dest.Picture)
                EndPicture();
        }

        private void ControlWord()
        {
            if (i >= rtf.Length) return;
            char c = rtf[i];
            if (!char.IsLetter(c))
            {
                i++;
                ControlSymbol(c);
                return;
            }
            int start = i;
            while (i < rtf.Length && char.IsLetter(rtf[i])) i++;
            string word = rtf.Substring(start, i - start);
            int? param = null;
            int ps = i;
            if (i < rtf.Length && (rtf[i] == '-' || char.IsDigit(rtf[i])))
            {
                i++;
                while (i < rtf.Length && char.IsDigit(rtf[i])) i++;
                int v;
                if (int.TryParse(rtf.Substring(ps, i - ps), NumberStyles.AllowLeadingSign, CultureInfo.InvariantCulture, out v)) param = v;
            }
            if (i < rtf.Length && rtf[i] == ' ') i++;
            Keyword(word, param);
        }

        private void ControlSymbol(char c)
        {
            switch (c)
            {
                case '\'':
                    if (i + 2 <= rtf.Length)
                    {
                        int b;
                        if (int.TryParse(rtf.Substring(i, 2), NumberStyles.HexNumber, CultureInfo.InvariantCulture, out b))
                        {
                            if (st.Dest == Dest.FontTable) fontName.Append(codepage.GetString(new[] { (byte)b }));
                            else Text(codepage.GetString(new[] { (byte)b }));
                        }
                        i += 2;
                    }
                    break;
                case '*':
                    starred = true;
                    break;
                case '~':
                    Text("\u00A0");
                    break;
                case '_':
                    Text("\u2011");
                    break;
                case '\r':
                case '\n':
                    if (st.Dest == Dest.Text) EndParagraph();
                    break;
                case '\\':
                case '{':
                case '}':
                    Text(c.ToString());
                    break;
            }
        }

        private void Keyword(string word, int? param)
        {
            bool wasStarred = starred;
            starred = false;
            int n = param ?? 0;
            bool on = param == null || param.Value != 0;

            if (st.Dest == Dest.Skip) return;
            if (word == "fonttbl") { st.Dest = Dest.FontTable; return; }
            if (word == "colortbl") { st.Dest = Dest.ColorTable; return; }
            if (word == "pict")
            {
                st.Dest = Dest.Picture;
                picHex.Clear();
                picType = null;
                picWGoal = picHGoal = picW = picH = 0;
                return;
            }
            if (SkippedDestinations.Contains(word) || (wasStarred && word != "shppict"))
            {
                st.Dest = Dest.Skip;
                return;
            }

            switch (st.Dest)
            {
                case Dest.FontTable:
                    if (word == "f") fontNum = n;
                    return;
                case Dest.ColorTable:
                    if (word == "red") { red = n; colorGiven = true; }
                    if (word == "green") { green = n; colorGiven = true; }
                    if (word == "blue") { blue = n; colorGiven = true; }
                    return;
                case Dest.Picture:
                    switch (word)
                    {
                        case "pngblip": picType = "image/png"; break;
                        case "jpegblip": picType = "image/jpeg"; break;
                        case "picwgoal": picWGoal = n; break;
                        case "pichgoal": picHGoal = n; break;
                        case "picw": picW = n; break;
                        case "pich": picH = n; break;
                        case "bin": i = Math.Min(rtf.Length, i + n); break;
                    }
                    return;
            }

            switch (word)
            {
                // document and sections
                case "ansicpg":
                    try { codepage = Encoding.GetEncoding(n); } catch (ArgumentException) { } catch (NotSupportedException) { }
                    break;
                case "deff": deff = n; break;
                case "uc": st.Uc = n; break;
                case "u":
                    Text(((char)(n < 0 ? n + 65536 : n)).ToString());
                    ucSkip = st.Uc;
                    break;
                case "paperw": docSection.Width = n; sec.Width = n; break;
                case "paperh": docSection.Height = n; sec.Height = n; break;
                case "margl": docSection.Left = n; sec.Left = n; break;
                case "margr": docSection.Right = n; sec.Right = n; break;
                case "margt": docSection.Top = n; sec.Top = n; break;
                case "margb": docSection.Bottom = n; sec.Bottom = n; break;
                case "landscape": docSection.Landscape = true; sec.Landscape = true; break;
                case "sectd": sec = docSection.Clone(); break;
                case "pgwsxn": sec.Width = n; break;
                case "pghsxn": sec.Height = n; break;
                case "marglsxn": sec.Left = n; break;
                case "margrsxn": sec.Right = n; break;
                case "margtsxn": sec.Top = n; break;
                case "margbsxn": sec.Bottom = n; break;
                case "lndscpsxn": sec.Landscape = true; break;
                case "cols": sec.Cols = Math.Max(1, n); break;
                case "colsx": sec.ColSpacing = n; break;
                case "sect":
                    EndParagraph();
                    ApplySection();
                    section = section.CloneSettings(doc);
                    doc.SectionList.Add(section);
                    break;

                // text
                case "par": EndParagraph(); break;
                case "page": Text("\f"); break;
                case "column": Text("\u000E"); break;
                case "line": Text("\v"); break;
                case "tab": Text("\t"); break;
                case "emdash": Text("\u2014"); break;
                case "endash": Text("\u2013"); break;
                case "lquote": Text("\u2018"); break;
                case "rquote": Text("\u2019"); break;
                case "ldblquote": Text("\u201C"); break;
                case "rdblquote": Text("\u201D"); break;
                case "bullet": Text("\u2022"); break;

                // characters
                case "plain": st.Chr = Plain(); st.Hidden = false; break;
                case "b": st.Chr.Bold = on; break;
                case "i": st.Chr.Italic = on; break;
                // Word-only, dotted, dashed, thick and wavy underlines all become a single
                // underline, while DevExpress keeps them as separate UnderlineType values.
                case "ul": case "ulw": case "uld": case "uldash": case "ulth": case "ulwave":
                    st.Chr.Underline = on ? UnderlineType.Single : UnderlineType.None; break;
                case "uldb": st.Chr.Underline = on ? UnderlineType.Double : UnderlineType.None; break;
                case "ulnone": st.Chr.Underline = UnderlineType.None; break;
                case "fs": if (n > 0) st.Chr.FontSize = n / 2f; break;
                case "f":
                    string name;
                    if (fontNames.TryGetValue(n, out name)) st.Chr.FontName = name;
                    break;
                case "cf": st.Chr.ForeColor = ColorAt(n); break;
                case "v": st.Hidden = on; break;

                // paragraphs
                case "pard":
                    para = new ParaFormat();
                    sl = 0;
                    slMult = false;
                    inTable = false;
                    pageBreakBefore = false;
                    break;
                case "pagebb": pageBreakBefore = true; break;
                case "ql": para.Alignment = ParagraphAlignment.Left; break;
                case "qr": para.Alignment = ParagraphAlignment.Right; break;
                case "qc": para.Alignment = ParagraphAlignment.Center; break;
                case "qj": para.Alignment = ParagraphAlignment.Justify; break;
                case "li": para.LeftIndent = Units.TwipsToDocuments(n); break;
                case "ri": para.RightIndent = Units.TwipsToDocuments(n); break;
                case "fi": para.FirstLineIndent = Units.TwipsToDocuments(n); break;
                case "sb": para.SpacingBefore = Units.TwipsToDocuments(n); break;
                case "sa": para.SpacingAfter = Units.TwipsToDocuments(n); break;
                case "sl": sl = n; LineSpacing(); break;
                case "slmult": slMult = n == 1; LineSpacing(); break;
                case "intbl": inTable = true; break;
                case "itap": inTable = n > 0; break;

                // tables
                case "trowd":
                    rowDefs = new List<CellDef>();
                    pendingCell = new CellDef();
                    rowAlign = TableRowAlignment.Left;
                    borderTarget = null;
                    break;
                case "trql": rowAlign = TableRowAlignment.Left; break;
                case "trqc": rowAlign = TableRowAlignment.Center; break;
                case "trqr": rowAlign = TableRowAlignment.Right; break;
                case "clvmgf": pendingCell.VMerge = VerticalMerge.Restart; break;
                case "clvmrg": pendingCell.VMerge = VerticalMerge.Continue; break;
                case "clmrg": pendingCell.MergeIntoPrevious = true; break;
                case "clvertalt": pendingCell.VAlign = TableCellVerticalAlignment.Top; break;
                case "clvertalc": pendingCell.VAlign = TableCellVerticalAlignment.Center; break;
                case "clvertalb": pendingCell.VAlign = TableCellVerticalAlignment.Bottom; break;
                case "clcbpat": pendingCell.Back = ColorAt(n); break;
                case "clbrdrt": borderTarget = pendingCell.Borders[0]; break;
                case "clbrdrl": borderTarget = pendingCell.Borders[1]; break;
                case "clbrdrb": borderTarget = pendingCell.Borders[2]; break;
                case "clbrdrr": borderTarget = pendingCell.Borders[3]; break;
                // Row-level and paragraph-level borders, and boxes, clear the border target, so
                // their style, width and colour words set nothing; DevExpress imports table and
                // paragraph borders.
                case "trbrdrt": case "trbrdrl": case "trbrdrb": case "trbrdrr": case "trbrdrh": case "trbrdrv":
                case "brdrt": case "brdrl": case "brdrb": case "brdrr": case "box":
                    borderTarget = null; break;
                // Thick, shadowed, dotted, dashed and hairline cell borders are all read as
                // Single, where DevExpress has distinct TableBorderLineStyle values for them.
                case "brdrs": case "brdrth": case "brdrsh": case "brdrdot": case "brdrdash": case "brdrhair":
                    if (borderTarget != null) borderTarget.LineStyle = TableBorderLineStyle.Single; break;
                case "brdrdb":
                    if (borderTarget != null) borderTarget.LineStyle = TableBorderLineStyle.Double; break;
                case "brdrnone": case "brdrnil":
                    if (borderTarget != null) borderTarget.LineStyle = TableBorderLineStyle.None; break;
                case "brdrw":
                    if (borderTarget != null) borderTarget.LineThickness = n / 20f; break;
                case "brdrcf":
                    if (borderTarget != null) borderTarget.LineColor = ColorAt(n).IsEmpty ? Color.Black : ColorAt(n); break;
                case "cellx":
                    pendingCell.Right = n;
                    rowDefs.Add(pendingCell);
                    pendingCell = new CellDef();
                    borderTarget = null;
                    break;
                case "cell": EndCell(); break;
                case "row": EndRow(); break;
            }
        }

        private Color ColorAt(int index)
        {
            return index > 0 && index < colorTable.Count ? colorTable[index] : Color.Empty;
        }

        private void LineSpacing()
        {
            if (sl == 0)
            {
                para.LineSpacingType = ParagraphLineSpacing.Single;
            }
            else if (slMult)
            {
                float ratio = sl / 240f;
                if (Math.Abs(ratio - 1f) < 0.01f) para.LineSpacingType = ParagraphLineSpacing.Single;
                else if (Math.Abs(ratio - 1.5f) < 0.01f) para.LineSpacingType = ParagraphLineSpacing.Sesquialteral;
                else if (Math.Abs(ratio - 2f) < 0.01f) para.LineSpacingType = ParagraphLineSpacing.Double;
                else
                {
                    para.LineSpacingType = ParagraphLineSpacing.Multiple;
                    para.LineSpacing = ratio;
                }
            }
            else
            {
                para.LineSpacingType = sl < 0 ? ParagraphLineSpacing.Exactly : ParagraphLineSpacing.AtLeast;
                para.LineSpacing = Units.TwipsToDocuments(Math.Abs(sl));
            }
        }

        private void Text(string text)
        {
            switch (st.Dest)
            {
                case Dest.Skip:
                    return;
                case Dest.FontTable:
                    foreach (char ch in text)
                    {
                        if (ch == ';')
                        {
                            if (fontNum >= 0) fontNames[fontNum] = fontName.ToString().Trim();
                            fontName.Clear();
                        }
                        else
                        {
                            fontName.Append(ch);
                        }
                    }
                    return;
                case Dest.ColorTable:
                    if (text == ";")
                    {
                        colorTable.Add(colorGiven ? Color.FromArgb(red, green, blue) : Color.Empty);
                        red = green = blue = 0;
                        colorGiven = false;
                    }
                    return;
                case Dest.Picture:
                    foreach (char ch in text)
                        if (Uri.IsHexDigit(ch)) picHex.Append(ch);
                    return;
            }
            if (ucSkip > 0)
            {
                ucSkip--;
                return;
            }
            // Hidden text (set by \v) is dropped here, unlike DevExpress, which keeps it as text
            // with the Hidden character property.
            if (st.Hidden) return;
            AddRun(new Run(text, st.Chr.Clone()));
        }

        private void AddRun(Run run)
        {
            if (current == null) current = new Paragraph(para.Clone(), st.Chr.Clone());
            Run last = current.Runs.Count > 0 ? current.Runs[current.Runs.Count - 1] : null;
            if (run.Image == null && last != null && last.Image == null && last.Format.SameAs(run.Format)) last.Text += run.Text;
            else current.Runs.Add(run);
        }

        private void EndPicture()
        {
            // Only pictures tagged \pngblip or \jpegblip get a type, so metafiles and bitmaps
            // (\wmetafile, \emfblip, \dibitmap) are dropped, unlike DevExpress, which imports them
            // too.
            if (picType == null || picHex.Length < 2) return;
            byte[] data = new byte[picHex.Length / 2];
            for (int k = 0; k < data.Length; k++)
                data[k] = byte.Parse(picHex.ToString(k * 2, 2), NumberStyles.HexNumber, CultureInfo.InvariantCulture);
            float w = picWGoal > 0 ? Units.TwipsToDocuments(picWGoal) : picW * 300f / 96f;
            float h = picHGoal > 0 ? Units.TwipsToDocuments(picHGoal) : picH * 300f / 96f;
            Run run = new Run(Run.ImageChar.ToString(), st.Chr.Clone());
            run.Image = new DocumentImage(data, picType, w, h);
            AddRun(run);
        }

        private void EndParagraph()
        {
            Paragraph p = current ?? new Paragraph(para.Clone(), st.Chr.Clone());
            p.Format = para.Clone();
            p.MarkFormat = st.Chr.Clone();
            if (pageBreakBefore) p.Runs.Insert(0, new Run("\f", p.MarkFormat.Clone()));
            current = null;
            if (inTable)
            {
                cellBlocks.Add(p);
            }
            else
            {
                CloseTable();
                section.Blocks.Add(p);
            }
        }

        private void EndCell()
        {
            inTable = true;
            EndParagraph();
            rowCells.Add(cellBlocks);
            cellBlocks = new List<IBlock>();
        }

        private void EndRow()
        {
            if (table == null)
            {
                table = new Table(doc, AutoFitBehaviorType.FixedColumnWidth);
                rights.Clear();
            }
            table.TableAlignment = rowAlign;
            TableRow row = new TableRow(table);
            List<int> rowRights = new List<int>();
            int left = 0;
            for (int k = 0; k < Math.Max(rowDefs.Count, rowCells.Count); k++)
            {
                CellDef def = k < rowDefs.Count ? rowDefs[k] : new CellDef { Right = left + 1440 };
                List<IBlock> content = k < rowCells.Count ? rowCells[k] : new List<IBlock>();
                if (content.Count == 0) content.Add(new Paragraph(para.Clone(), st.Chr.Clone()));
                if (def.MergeIntoPrevious && row.CellList.Count > 0)
                {
                    TableCell prev = row.CellList[row.CellList.Count - 1];
                    prev.PreferredWidth += Units.TwipsToDocuments(def.Right - left);
                    rowRights[rowRights.Count - 1] = def.Right;
                    left = def.Right;
                    continue;
                }
                TableCell cell = new TableCell(row);
                cell.Blocks.AddRange(content);
                cell.VMerge = def.VMerge;
                cell.VerticalAlignment = def.VAlign;
                cell.BackgroundColor = def.Back;
                cell.PreferredWidthType = WidthType.Fixed;
                cell.PreferredWidth = Units.TwipsToDocuments(def.Right - left);
                cell.Borders.Top.CopyFrom(def.Borders[0]);
                cell.Borders.Left.CopyFrom(def.Borders[1]);
                cell.Borders.Bottom.CopyFrom(def.Borders[2]);
                cell.Borders.Right.CopyFrom(def.Borders[3]);
                row.CellList.Add(cell);
                rowRights.Add(def.Right);
                left = def.Right;
            }
            rowCells.Clear();
            table.Rows.List.Add(row);
            rights.Add(rowRights.ToArray());
        }

        /// <summary>Ends the table being read. A cell whose right edge passes other rows' column edges spans those columns.</summary>
        private void CloseTable()
        {
            if (table == null) return;
            List<int> edges = new List<int>();
            foreach (int r in rights.SelectMany(x => x).OrderBy(x => x))
                if (edges.Count == 0 || r - edges[edges.Count - 1] > 20) edges.Add(r);
            for (int r = 0; r < table.Rows.Count; r++)
            {
                int left = 0;
                for (int c = 0; c < table.Rows[r].CellList.Count; c++)
                {
                    int right = rights[r][c];
                    int span = edges.Count(e => e > left + 20 && e <= right + 20);
                    table.Rows[r].CellList[c].ColumnSpan = Math.Max(1, span);
                    left = right;
                }
            }
            section.Blocks.Add(table);
            table = null;
        }

        private void ApplySection()
        {
            section.Page.PaperWidth = Units.TwipsToDocuments(Math.Min(sec.Width, sec.Height));
            section.Page.PaperHeight = Units.TwipsToDocuments(Math.Max(sec.Width, sec.Height));
            section.Page.Landscape = sec.Landscape || sec.Width > sec.Height;
            section.Margins.Left = Units.TwipsToDocuments(sec.Left);
            section.Margins.Right = Units.TwipsToDocuments(sec.Right);
            section.Margins.Top = Units.TwipsToDocuments(sec.Top);
            section.Margins.Bottom = Units.TwipsToDocuments(sec.Bottom);
            section.Columns.Count = sec.Cols;
            section.Columns.Spacing = Units.TwipsToDocuments(sec.ColSpacing);
        }
    }
}
