// Stand-in for DevExpress.XtraRichEdit: reads HTML (through HtmlAgilityPack) into a Document:
// block elements become paragraphs, inline elements and CSS give the character format, tables keep
// their cells, widths, borders, backgrounds, alignment and colspan/rowspan, data-URI pictures come in
// as pictures. Several pages run together (as appended HTML gives) are read one after the other.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Text.RegularExpressions;
using DevExpress.XtraRichEdit.API.Native;
using DevExpress.XtraRichEdit.Utils;
using HtmlAgilityPack;

namespace DevExpress.XtraRichEdit.Internal
{
    /// <summary>
    /// Parses HTML into a Document with one section, walking nodes recursively and handing each
    /// element cloned character and paragraph formats so that its formatting stays with its
    /// descendants. Text gathers in the current paragraph through Add, and EndParagraph, called at
    /// block, table and final boundaries, trims trailing spaces and appends that paragraph to the
    /// target list, which ReadTable switches to a cell's blocks while reading that cell. ReadTable
    /// tracks rowspans per grid column and inserts continuation cells through FillRowspans, and it
    /// flattens nested tables into paragraphs. Only base64 PNG or JPEG data-URI images are read.
    /// </summary>
    internal sealed class HtmlReader
    {
        private static readonly HashSet<string> BlockTags = new HashSet<string>
        {
            "p", "div", "h1", "h2", "h3", "h4", "h5", "h6", "li", "ul", "ol", "blockquote", "center", "pre",
            "body", "html", "dl", "dt", "dd", "address", "section", "article", "header", "footer", "form", "hr"
        };

        private static readonly HashSet<string> SkippedTags = new HashSet<string> { "head", "style", "script", "title", "meta", "link", "#comment" };

        private readonly Document doc = new Document(true);
        private Paragraph current;
        private List<IBlock> target;

        internal static Document Read(string html)
        {
            HtmlReader r = new HtmlReader();
            Section s = new Section(r.doc);
            r.doc.SectionList.Add(s);
            r.target = s.Blocks;
            HtmlDocument h = new HtmlDocument();
            h.LoadHtml(html);
            r.Nodes(h.DocumentNode.ChildNodes, r.doc.DefaultChar.Clone(), r.doc.DefaultPara.Clone(), false);
            r.EndParagraph();
            if (s.Blocks.Count == 0 || !(s.Blocks[s.Blocks.Count - 1] is Paragraph)) s.Blocks.Add(r.doc.NewParagraph());
            return r.doc;
        }

        private void Nodes(HtmlNodeCollection nodes, CharFormat chr, ParaFormat para, bool pre)
        {
            foreach (HtmlNode n in nodes)
                Node(n, chr, para, pre);
        }

        private void Node(HtmlNode n, CharFormat chr, ParaFormat para, bool pre)
        {
            if (n.NodeType == HtmlNodeType.Comment) return;
            if (n.NodeType == HtmlNodeType.Text)
            {
                string text = HtmlEntity.DeEntitize(((HtmlTextNode)n).Text);
                if (!pre) text = Regex.Replace(text, "[ \t\r\n]+", " ");
                if (!pre && (current == null || current.Length == 0 || current.Text.EndsWith(" "))) text = text.TrimStart(' ');
                if (text.Length > 0) Add(new Run(text, chr.Clone()), para);
                return;
            }
            string tag = n.Name.ToLowerInvariant();
            if (SkippedTags.Contains(tag)) return;
            chr = chr.Clone();
            para = para.Clone();
            Dictionary<string, string> css = Css(n.GetAttributeValue("style", ""));
            switch (tag)
            {
                case "b": case "strong": chr.Bold = true; break;
                case "i": case "em": chr.Italic = true; break;
                case "u": case "ins": chr.Underline = UnderlineType.Single; break;
                case "h1": chr.Bold = true; chr.FontSize = 24; break;
                case "h2": chr.Bold = true; chr.FontSize = 18; break;
                case "h3": chr.Bold = true; chr.FontSize = 14; break;
                case "h4": chr.Bold = true; chr.FontSize = 12; break;
                case "h5": chr.Bold = true; chr.FontSize = 10; break;
                case "h6": chr.Bold = true; chr.FontSize = 8; break;
                case "center": para.Alignment = ParagraphAlignment.Center; break;
                case "font":
                    if (n.Attributes["face"] != null) chr.FontName = n.Attributes["face"].Value.Split(',')[0].Trim().Trim('\'', '"');
                    if (n.Attributes["color"] != null) chr.ForeColor = ColorOf(n.Attributes["color"].Value);
                    break;
                case "pre": pre = true; break;
            }
            ApplyCss(css, chr);
            string align = n.GetAttributeValue("align", null);
            if (css.ContainsKey("text-align")) align = css["text-align"];
            if (align != null && tag != "table" && tag != "img") para.Alignment = AlignmentOf(align, para.Alignment);

            if (tag == "br")
            {
                Add(new Run(css.ContainsKey("page-break-before") && css["page-break-before"] == "always" ? "\f" : "\v", chr.Clone()), para);
                return;
            }
            if (tag == "img")
            {
                Image(n, chr, para);
                return;
            }
            if (tag == "table")
            {
                EndParagraph();
                ReadTable(n, chr, para);
                return;
            }
            if (BlockTags.Contains(tag))
            {
                EndParagraph();
                Nodes(n.ChildNodes, chr, para, pre);
                EndParagraph();
                return;
            }
            Nodes(n.ChildNodes, chr, para, pre);
        }

        private void Add(Run run, ParaFormat para)
        {
            if (current == null) current = new Paragraph(para.Clone(), run.Format.Clone());
            current.Runs.Add(run);
        }

        private void EndParagraph()
        {
            if (current == null) return;
            current.Normalize();
            // A paragraph holding only a non-breaking space is how HTML keeps an empty paragraph.
            if (current.Text.Trim(' ', '\u00A0').Length == 0 && current.Runs.All(r => r.Image == null))
            {
                if (current.Runs.Count > 0) current.MarkFormat = current.Runs[0].Format.Clone();
                current.Runs.Clear();
            }
            while (current.Runs.Count > 0 && current.Runs[current.Runs.Count - 1].Image == null && current.Runs[current.Runs.Count - 1].Text.EndsWith(" "))
            {
                Run last = current.Runs[current.Runs.Count - 1];
                last.Text = last.Text.TrimEnd(' ');
                if (last.Text.Length == 0) current.Runs.RemoveAt(current.Runs.Count - 1);
            }
            target.Add(current);
            current = null;
        }

        private void Image(HtmlNode n, CharFormat chr, ParaFormat para)
        {
            Match m = Regex.Match(n.GetAttributeValue("src", ""), "^data:(image/(?:png|jpeg));base64,(.*)$", RegexOptions.Singleline);
            if (!m.Success) return;
            byte[] data = Convert.FromBase64String(m.Groups[2].Value.Trim());
            float w = n.GetAttributeValue("width", 0) * 300f / 96f, h = n.GetAttributeValue("height", 0) * 300f / 96f;
            if (w <= 0 || h <= 0)
            {
                using (System.Drawing.Image img = System.Drawing.Image.FromStream(new System.IO.MemoryStream(data)))
                {
                    w = img.Width * 300f / 96f;
                    h = img.Height * 300f / 96f;
                }
            }
            Run run = new Run(Run.ImageChar.ToString(), chr.Clone());
            run.Image = new DocumentImage(data, m.Groups[1].Value, w, h);
            Add(run, para);
        }

        private void ReadTable(HtmlNode n, CharFormat chr, ParaFormat para)
        {
            Table table = new Table(doc, AutoFitBehaviorType.FixedColumnWidth);
            Dictionary<string, string> css = Css(n.GetAttributeValue("style", ""));
            string align = n.GetAttributeValue("align", "");
            if (align == "center" || (css.ContainsKey("margin-left") && css["margin-left"] == "auto" && css.ContainsKey("margin-right") && css["margin-right"] == "auto"))
                table.TableAlignment = TableRowAlignment.Center;
            else if (align == "right" || (css.ContainsKey("margin-left") && css["margin-left"] == "auto"))
                table.TableAlignment = TableRowAlignment.Right;
            string tableWidth = css.ContainsKey("width") ? css["width"] : n.GetAttributeValue("width", "");
            if (tableWidth.EndsWith("%")) table.Fit = AutoFitBehaviorType.AutoFitToWindow;
            bool framed = n.GetAttributeValue("border", 0) > 0;

            // Rows of this table only, not of tables nested in its cells.
            List<HtmlNode> rows = n.ChildNodes.Where(c => c.Name == "tr")
                .Concat(n.ChildNodes.Where(c => c.Name == "thead" || c.Name == "tbody" || c.Name == "tfoot").SelectMany(c => c.ChildNodes.Where(x => x.Name == "tr")))
                .ToList();
            Dictionary<int, int[]> pending = new Dictionary<int, int[]>(); // grid column -> { rows left, column span }
            List<IBlock> saved = target;
            foreach (HtmlNode tr in rows)
            {
                TableRow row = new TableRow(table);
                int grid = 0;
                foreach (HtmlNode td in tr.ChildNodes.Where(c => c.Name == "td" || c.Name == "th"))
                {
                    grid = FillRowspans(row, pending, grid);
                    TableCell cell = new TableCell(row);
                    cell.ColumnSpan = Math.Max(1, td.GetAttributeValue("colspan", 1));
                    int rowSpan = Math.Max(1, td.GetAttributeValue("rowspan", 1));
                    if (rowSpan > 1)
                    {
                        cell.VMerge = VerticalMerge.Restart;
                        pending[grid] = new[] { rowSpan - 1, cell.ColumnSpan };
                    }
                    Dictionary<string, string> cellCss = Css(td.GetAttributeValue("style", ""));
                    string width = cellCss.ContainsKey("width") ? cellCss["width"] : td.GetAttributeValue("width", "");
                    float docs = Length(width);
                    if (docs > 0)
                    {
                        cell.PreferredWidthType = WidthType.Fixed;
                        cell.PreferredWidth = docs;
                    }
                    string back = cellCss.ContainsKey("background-color") ? cellCss["background-color"] : td.GetAttributeValue("bgcolor", null);
                    if (back != null) cell.BackgroundColor = ColorOf(back);
                    string valign = cellCss.ContainsKey("vertical-align") ? cellCss["vertical-align"] : td.GetAttributeValue("valign", "top");
                    cell.VerticalAlignment = valign == "middle" || valign == "center" ? TableCellVerticalAlignment.Center
                        : valign == "bottom" ? TableCellVerticalAlignment.Bottom : TableCellVerticalAlignment.Top;
                    Border(cell.Borders.Top, cellCss, "top", framed);
                    Border(cell.Borders.Left, cellCss, "left", framed);
                    Border(cell.Borders.Bottom, cellCss, "bottom", framed);
                    Border(cell.Borders.Right, cellCss, "right", framed);

                    CharFormat cellChr = chr.Clone();
                    if (td.Name == "th") cellChr.Bold = true;
                    ParaFormat cellPara = para.Clone();
                    string cellAlign = cellCss.ContainsKey("text-align") ? cellCss["text-align"] : td.GetAttributeValue("align", td.Name == "th" ? "center" : null);
                    if (cellAlign != null) cellPara.Alignment = AlignmentOf(cellAlign, cellPara.Alignment);
                    target = cell.Blocks;
                    foreach (HtmlNode child in td.ChildNodes)
                    {
                        if (child.Name != "table")
                        {
                            Node(child, cellChr, cellPara, false);
                            continue;
                        }
                        // A table inside a cell comes in as one paragraph per inner cell.
                        EndParagraph();
                        foreach (HtmlNode inner in child.Descendants().Where(x => x.Name == "td" || x.Name == "th"))
                        {
                            Nodes(inner.ChildNodes, cellChr, cellPara, false);
                            EndParagraph();
                        }
                    }
                    EndParagraph();
                    if (cell.Blocks.Count == 0) cell.Blocks.Add(new Paragraph(cellPara.Clone(), cellChr.Clone()));
                    target = saved;
                    row.CellList.Add(cell);
                    grid += cell.ColumnSpan;
                }
                FillRowspans(row, pending, grid);
                foreach (int g in pending.Keys.ToList().Where(k => k >= grid))
                    grid = FillRowspans(row, pending, g);
                table.Rows.List.Add(row);
            }
            if (table.Rows.Count > 0) target.Add(table);
        }

        /// <summary>Puts in the cells that rowspans from above cover at grid column grid; returns the next free column.</summary>
        private int FillRowspans(TableRow row, Dictionary<int, int[]> pending, int grid)
        {
            int[] p;
            while (pending.TryGetValue(grid, out p) && p[0] > 0)
            {
                TableCell cont = new TableCell(row) { ColumnSpan = p[1], VMerge = VerticalMerge.Continue };
                cont.Blocks.Add(doc.NewParagraph());
                row.CellList.Add(cont);
                if (--p[0] == 0) pending.Remove(grid);
                grid += p[1];
            }
            return grid;
        }

        private static void Border(TableBorder b, Dictionary<string, string> css, string side, bool framed)
        {
            string v;
            if (!css.TryGetValue("border-" + side, out v) && !css.TryGetValue("border", out v))
            {
                b.LineStyle = framed ? TableBorderLineStyle.Single : TableBorderLineStyle.None;
                return;
            }
            string[] parts = v.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
            if (parts.Contains("none") || parts.Contains("hidden") || parts.Contains("0") || parts.Length == 0)
            {
                b.LineStyle = TableBorderLineStyle.None;
                return;
            }
            b.LineStyle = parts.Contains("double") ? TableBorderLineStyle.Double : TableBorderLineStyle.Single;
            foreach (string part in parts)
            {
                float len = Length(part);
                if (len > 0) b.LineThickness = Units.DocumentsToPoints(len);
                if (part.StartsWith("#") || part.StartsWith("rgb")) b.LineColor = ColorOf(part);
            }
        }

        private static Dictionary<string, string> Css(string style)
        {
            Dictionary<string, string> css = new Dictionary<string, string>();
            foreach (string decl in HtmlEntity.DeEntitize(style).Split(';'))
            {
                int colon = decl.IndexOf(':');
                if (colon <= 0) continue;
                string name = decl.Substring(0, colon).Trim().ToLowerInvariant(), value = decl.Substring(colon + 1).Trim();
                css[name] = name == "font-family" ? value : value.ToLowerInvariant();
            }
            return css;
        }

        private static void ApplyCss(Dictionary<string, string> css, CharFormat chr)
        {
            string v;
            if (css.TryGetValue("font-family", out v)) chr.FontName = FontName(v);
            if (css.TryGetValue("font-size", out v) && Length(v) > 0) chr.FontSize = Units.DocumentsToPoints(Length(v));
            if (css.TryGetValue("font-weight", out v)) chr.Bold = v == "bold" || v == "bolder" || (v.Length == 3 && string.CompareOrdinal(v, "600") >= 0);
            if (css.TryGetValue("font-style", out v)) chr.Italic = v == "italic" || v == "oblique";
            if (css.TryGetValue("text-decoration", out v))
                chr.Underline = !v.Contains("underline") ? UnderlineType.None : v.Contains("double") ? UnderlineType.Double : UnderlineType.Single;
            if (css.TryGetValue("color", out v)) chr.ForeColor = ColorOf(v);
        }

        /// <summary>The first family of a CSS font-family list.</summary>
        private static string FontName(string families)
        {
            return families.Split(',')[0].Trim().Trim('\'', '"');
        }

        private static ParagraphAlignment AlignmentOf(string align, ParagraphAlignment otherwise)
        {
            switch (align.Trim().ToLowerInvariant())
            {
                case "left": return ParagraphAlignment.Left;
                case "right": return ParagraphAlignment.Right;
                case "center": return ParagraphAlignment.Center;
                case "justify": return ParagraphAlignment.Justify;
                default: return otherwise;
            }
        }

        /// <summary>A CSS or attribute length in document units (pt, px, cm, mm, in; a bare number is pixels); 0 for percentages and the rest.</summary>
        private static float Length(string value)
        {
            Match m = Regex.Match(value ?? "", @"^\s*([0-9]*\.?[0-9]+)\s*(pt|px|cm|mm|in)?\s*$", RegexOptions.IgnoreCase);
            if (!m.Success) return 0;
            float v = float.Parse(m.Groups[1].Value, CultureInfo.InvariantCulture);
            switch (m.Groups[2].Value.ToLowerInvariant())
            {
                case "pt": return Units.PointsToDocuments(v);
                case "cm": return Units.CentimetersToDocumentsF(v);
                case "mm": return Units.CentimetersToDocumentsF(v / 10f);
                case "in": return v * 300f;
                default: return v * 300f / 96f;
            }
        }

        private static Color ColorOf(string value)
        {
            value = value.Trim();
            Match m = Regex.Match(value, @"^rgb\(\s*(\d+)\s*,\s*(\d+)\s*,\s*(\d+)\s*\)$", RegexOptions.IgnoreCase);
            if (m.Success) return Color.FromArgb(int.Parse(m.Groups[1].Value), int.Parse(m.Groups[2].Value), int.Parse(m.Groups[3].Value));
            try
            {
                Color c = ColorTranslator.FromHtml(value);
                return Color.FromArgb(c.R, c.G, c.B);
            }
            catch (Exception)
            {
                return Color.Empty;
            }
        }
    }
}
