// Stand-in for DevExpress.XtraRichEdit: writes a Document as RTF 1.x (sections and page setup,
// paragraphs, character formats, tables with borders, shading, widths and merged cells, PNG/JPEG
// pictures, page and column breaks).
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
    internal sealed class RtfWriter
    {
        private readonly Document doc;
        private readonly List<string> fonts = new List<string>();
        private readonly List<Color> colors = new List<Color>();
        private readonly StringBuilder body = new StringBuilder();

        private RtfWriter(Document doc)
        {
            this.doc = doc;
        }

        internal static string Write(Document doc)
        {
            return new RtfWriter(doc).Build();
        }

        private string Build()
        {
            Font(doc.DefaultChar.FontName);
            for (int i = 0; i < doc.SectionList.Count; i++)
            {
                Section s = doc.SectionList[i];
                if (i > 0) body.Append("\\sect");
                body.Append("\\sectd");
                SectionProps(s);
                body.Append("\r\n");
                for (int b = 0; b < s.Blocks.Count; b++)
                {
                    Paragraph p = s.Blocks[b] as Paragraph;
                    if (p != null)
                    {
                        WriteParagraph(p, false);
                        // The last paragraph of a section ends with \sect, the last of the document with nothing.
                        if (b < s.Blocks.Count - 1) body.Append("\\par");
                        body.Append("\r\n");
                    }
                    else
                    {
                        WriteTable((Table)s.Blocks[b], s);
                    }
                }
            }
            StringBuilder rtf = new StringBuilder();
            rtf.Append("{\\rtf1\\ansi\\ansicpg1252\\deff0\\uc1\r\n{\\fonttbl");
            for (int i = 0; i < fonts.Count; i++)
                rtf.Append("{\\f").Append(i).Append("\\fnil\\fcharset0 ").Append(Escape(fonts[i])).Append(";}");
            rtf.Append("}\r\n{\\colortbl;");
            foreach (Color c in colors)
                rtf.AppendFormat("\\red{0}\\green{1}\\blue{2};", c.R, c.G, c.B);
            rtf.Append("}\r\n");
            Section first = doc.SectionList[0];
            rtf.AppendFormat("\\paperw{0}\\paperh{1}\\margl{2}\\margr{3}\\margt{4}\\margb{5}\r\n",
                Units.DocumentsToTwips(first.Page.PaperWidth), Units.DocumentsToTwips(first.Page.PaperHeight),
                Units.DocumentsToTwips(first.Margins.Left), Units.DocumentsToTwips(first.Margins.Right),
                Units.DocumentsToTwips(first.Margins.Top), Units.DocumentsToTwips(first.Margins.Bottom));
            rtf.Append(body);
            rtf.Append("}");
            return rtf.ToString();
        }

        private int Font(string name)
        {
            int i = fonts.IndexOf(name ?? "Calibri");
            if (i < 0)
            {
                fonts.Add(name ?? "Calibri");
                i = fonts.Count - 1;
            }
            return i;
        }

        /// <summary>Colour table index; 0 is the automatic colour.</summary>
        private int ColorIndex(Color c)
        {
            if (c.IsEmpty) return 0;
            int i = colors.FindIndex(x => x.ToArgb() == c.ToArgb());
            if (i < 0)
            {
                colors.Add(c);
                i = colors.Count - 1;
            }
            return i + 1;
        }

        private void SectionProps(Section s)
        {
            float w = s.Page.Width, h = s.Page.Height;
            body.AppendFormat("\\pgwsxn{0}\\pghsxn{1}\\marglsxn{2}\\margrsxn{3}\\margtsxn{4}\\margbsxn{5}",
                Units.DocumentsToTwips(w), Units.DocumentsToTwips(h), Units.DocumentsToTwips(s.Margins.Left),
                Units.DocumentsToTwips(s.Margins.Right), Units.DocumentsToTwips(s.Margins.Top), Units.DocumentsToTwips(s.Margins.Bottom));
            if (s.Page.Landscape) body.Append("\\lndscpsxn");
            if (s.Columns.Count > 1)
                body.AppendFormat("\\cols{0}\\colsx{1}", s.Columns.Count, Units.DocumentsToTwips(s.Columns.Spacing));
        }

        private void WriteParagraph(Paragraph p, bool inTable)
        {
            ParaFormat f = p.Format;
            body.Append("\\pard\\plain");
            if (inTable) body.Append("\\intbl");
            switch (f.Alignment)
            {
                case ParagraphAlignment.Right: body.Append("\\qr"); break;
                case ParagraphAlignment.Center: body.Append("\\qc"); break;
                case ParagraphAlignment.Justify: body.Append("\\qj"); break;
                default: body.Append("\\ql"); break;
            }
            if (f.SpacingBefore != 0) body.Append("\\sb").Append(Units.DocumentsToTwips(f.SpacingBefore));
            if (f.SpacingAfter != 0) body.Append("\\sa").Append(Units.DocumentsToTwips(f.SpacingAfter));
            if (f.LeftIndent != 0) body.Append("\\li").Append(Units.DocumentsToTwips(f.LeftIndent));
            if (f.RightIndent != 0) body.Append("\\ri").Append(Units.DocumentsToTwips(f.RightIndent));
            if (f.FirstLineIndent != 0) body.Append("\\fi").Append(Units.DocumentsToTwips(f.FirstLineIndent));
            switch (f.LineSpacingType)
            {
                case ParagraphLineSpacing.Sesquialteral: body.Append("\\sl360\\slmult1"); break;
                case ParagraphLineSpacing.Double: body.Append("\\sl480\\slmult1"); break;
                case ParagraphLineSpacing.Multiple: body.Append("\\sl").Append((int)Math.Round(240 * f.LineSpacing)).Append("\\slmult1"); break;
                case ParagraphLineSpacing.Exactly: body.Append("\\sl-").Append(Units.DocumentsToTwips(f.LineSpacing)).Append("\\slmult0"); break;
                case ParagraphLineSpacing.AtLeast: body.Append("\\sl").Append(Units.DocumentsToTwips(f.LineSpacing)).Append("\\slmult0"); break;
            }
            body.Append(CharProps(p.MarkFormat)).Append(' ');
            foreach (Run r in p.Runs)
            {
                body.Append('{').Append(CharProps(r.Format)).Append(' ');
                if (r.Image != null) WritePicture(r.Image);
                else body.Append(Escape(r.Text));
                body.Append('}');
            }
        }

        private string CharProps(CharFormat f)
        {
            StringBuilder sb = new StringBuilder();
            sb.Append("\\f").Append(Font(f.FontName));
            sb.Append("\\fs").Append((int)Math.Round(f.FontSize * 2));
            if (f.Bold) sb.Append("\\b");
            if (f.Italic) sb.Append("\\i");
            if (f.Underline == UnderlineType.Single) sb.Append("\\ul");
            if (f.Underline == UnderlineType.Double) sb.Append("\\uldb");
            int c = ColorIndex(f.ForeColor);
            if (c != 0) sb.Append("\\cf").Append(c);
            return sb.ToString();
        }

        private void WritePicture(DocumentImage image)
        {
            body.Append("{\\pict").Append(image.ContentType == "image/jpeg" ? "\\jpegblip" : "\\pngblip");
            body.Append("\\picwgoal").Append(Units.DocumentsToTwips(image.WidthDocs));
            body.Append("\\pichgoal").Append(Units.DocumentsToTwips(image.HeightDocs)).Append("\r\n");
            for (int i = 0; i < image.Data.Length; i++)
            {
                body.Append(image.Data[i].ToString("x2"));
                if (i % 64 == 63) body.Append("\r\n");
            }
            body.Append('}');
        }

        private void WriteTable(Table t, Section s)
        {
            float[] grid = t.GridWidths(s.TextWidth);
            foreach (TableRow row in t.Rows)
            {
                body.Append("\\trowd\\trgaph108\\trleft0");
                if (t.TableAlignment == TableRowAlignment.Center) body.Append("\\trqc");
                if (t.TableAlignment == TableRowAlignment.Right) body.Append("\\trqr");
                float right = 0;
                foreach (TableCell cell in row.Cells)
                {
                    if (cell.VMerge == VerticalMerge.Restart) body.Append("\\clvmgf");
                    if (cell.VMerge == VerticalMerge.Continue) body.Append("\\clvmrg");
                    body.Append(cell.VerticalAlignment == TableCellVerticalAlignment.Center ? "\\clvertalc"
                        : cell.VerticalAlignment == TableCellVerticalAlignment.Bottom ? "\\clvertalb" : "\\clvertalt");
                    CellBorder("t", cell.Borders.Top);
                    CellBorder("l", cell.Borders.Left);
                    CellBorder("b", cell.Borders.Bottom);
                    CellBorder("r", cell.Borders.Right);
                    if (!cell.BackgroundColor.IsEmpty) body.Append("\\clcbpat").Append(ColorIndex(cell.BackgroundColor));
                    int g = cell.GridColumn;
                    float width = grid.Skip(g).Take(cell.ColumnSpan).Sum();
                    body.Append("\\clftsWidth3\\clwWidth").Append(Units.DocumentsToTwips(width));
                    right += width;
                    body.Append("\\cellx").Append(Units.DocumentsToTwips(right));
                }
                body.Append("\r\n");
                foreach (TableCell cell in row.Cells)
                {
                    List<Paragraph> paras = cell.Paragraphs.ToList();
                    for (int i = 0; i < paras.Count; i++)
                    {
                        WriteParagraph(paras[i], true);
                        body.Append(i < paras.Count - 1 ? "\\par\r\n" : "\\cell\r\n");
                    }
                }
                body.Append("\\row\r\n");
            }
        }

        private void CellBorder(string side, TableCellBorder b)
        {
            body.Append("\\clbrdr").Append(side);
            if (b.LineStyle == TableBorderLineStyle.None)
            {
                body.Append("\\brdrnone");
                return;
            }
            body.Append(b.LineStyle == TableBorderLineStyle.Double ? "\\brdrdb" : "\\brdrs");
            body.Append("\\brdrw").Append(Math.Max(1, (int)Math.Round(b.LineThickness * 20)));
            int c = ColorIndex(b.LineColor);
            if (c != 0) body.Append("\\brdrcf").Append(c);
        }

        /// <summary>Text as RTF: special characters escaped, breaks and tabs as control words, the rest of Unicode as \u.</summary>
        private static string Escape(string text)
        {
            StringBuilder sb = new StringBuilder();
            foreach (char ch in text)
            {
                switch (ch)
                {
                    case '\\': sb.Append("\\\\"); break;
                    case '{': sb.Append("\\{"); break;
                    case '}': sb.Append("\\}"); break;
                    case '\t': sb.Append("\\tab "); break;
                    case '\f': sb.Append("\\page "); break;
                    case (char)14: sb.Append("\\column "); break;
                    case '\v': sb.Append("\\line "); break;
                    case '\u00A0': sb.Append("\\~"); break;
                    default:
                        if (ch < 32) break;
                        if (ch > 127) sb.Append("\\u").Append(((int)(short)ch).ToString(CultureInfo.InvariantCulture)).Append('?');
                        else sb.Append(ch);
                        break;
                }
            }
            return sb.ToString();
        }
    }
}
