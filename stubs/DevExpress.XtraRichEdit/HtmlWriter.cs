// Stand-in for DevExpress.XtraRichEdit: writes a Document as an HTML page: paragraphs with inline
// CSS, formatted spans, tables with widths, borders, backgrounds, alignment and colspan/rowspan for
// merged cells, pictures as data URIs, page breaks as CSS breaks.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Net;
using System.Text;
using DevExpress.XtraRichEdit.API.Native;
using DevExpress.XtraRichEdit.Utils;

namespace DevExpress.XtraRichEdit.Internal
{
    internal sealed class HtmlWriter
    {
        private readonly StringBuilder sb = new StringBuilder();

        internal static string Write(Document doc)
        {
            HtmlWriter w = new HtmlWriter();
            w.sb.Append("<!DOCTYPE html>\r\n<html>\r\n<head>\r\n<meta http-equiv=\"Content-Type\" content=\"text/html; charset=utf-8\">\r\n");
            w.sb.Append("<title></title>\r\n<style type=\"text/css\">\r\np { margin: 0; }\r\ntable { border-collapse: collapse; }\r\ntd { padding: 0 5pt; }\r\n</style>\r\n</head>\r\n<body>\r\n");
            foreach (Section s in doc.SectionList)
                w.Blocks(s.Blocks, s);
            w.sb.Append("</body>\r\n</html>\r\n");
            return w.sb.ToString();
        }

        private static string Pt(float docs)
        {
            return Units.DocumentsToPoints(docs).ToString("0.##", CultureInfo.InvariantCulture) + "pt";
        }

        private static string Hex(Color c)
        {
            return "#" + c.R.ToString("X2") + c.G.ToString("X2") + c.B.ToString("X2");
        }

        private void Blocks(List<IBlock> blocks, Section s)
        {
            foreach (IBlock b in blocks)
            {
                Paragraph p = b as Paragraph;
                if (p != null) WriteParagraph(p);
                else WriteTable((Table)b, s);
            }
        }

        private void WriteParagraph(Paragraph p)
        {
            ParaFormat f = p.Format;
            List<string> style = new List<string>();
            if (f.Alignment != ParagraphAlignment.Left) style.Add("text-align:" + f.Alignment.ToString().ToLowerInvariant());
            if (f.SpacingBefore != 0) style.Add("margin-top:" + Pt(f.SpacingBefore));
            if (f.SpacingAfter != 0) style.Add("margin-bottom:" + Pt(f.SpacingAfter));
            if (f.LeftIndent != 0) style.Add("margin-left:" + Pt(f.LeftIndent));
            if (f.RightIndent != 0) style.Add("margin-right:" + Pt(f.RightIndent));
            if (f.FirstLineIndent != 0) style.Add("text-indent:" + Pt(f.FirstLineIndent));
            switch (f.LineSpacingType)
            {
                case ParagraphLineSpacing.Sesquialteral: style.Add("line-height:1.5"); break;
                case ParagraphLineSpacing.Double: style.Add("line-height:2"); break;
                case ParagraphLineSpacing.Multiple: style.Add("line-height:" + f.LineSpacing.ToString("0.##", CultureInfo.InvariantCulture)); break;
                case ParagraphLineSpacing.Exactly: style.Add("line-height:" + Pt(f.LineSpacing)); break;
                case ParagraphLineSpacing.AtLeast: style.Add("min-height:" + Pt(f.LineSpacing)); break;
            }
            sb.Append("<p");
            if (style.Count > 0) sb.Append(" style=\"").Append(string.Join(";", style)).Append('"');
            sb.Append('>');
            if (p.Length == 0)
            {
                sb.Append("<span style=\"").Append(CharStyle(p.MarkFormat)).Append("\">&nbsp;</span>");
            }
            foreach (Run r in p.Runs)
            {
                if (r.Image != null)
                {
                    sb.AppendFormat(CultureInfo.InvariantCulture, "<img src=\"data:{0};base64,{1}\" width=\"{2:0}\" height=\"{3:0}\" alt=\"\">",
                        r.Image.ContentType, Convert.ToBase64String(r.Image.Data), Units.DocumentsToPixelsF(r.Image.WidthDocs, 96), Units.DocumentsToPixelsF(r.Image.HeightDocs, 96));
                    continue;
                }
                sb.Append("<span style=\"").Append(CharStyle(r.Format)).Append("\">").Append(Text(r.Text)).Append("</span>");
            }
            sb.Append("</p>\r\n");
        }

        private static string CharStyle(CharFormat f)
        {
            List<string> style = new List<string>();
            style.Add("font-family:'" + f.FontName + "'");
            style.Add("font-size:" + f.FontSize.ToString("0.##", CultureInfo.InvariantCulture) + "pt");
            if (f.Bold) style.Add("font-weight:bold");
            if (f.Italic) style.Add("font-style:italic");
            if (f.Underline == UnderlineType.Single) style.Add("text-decoration:underline");
            if (f.Underline == UnderlineType.Double) style.Add("text-decoration:underline double");
            if (!f.ForeColor.IsEmpty) style.Add("color:" + Hex(f.ForeColor));
            return string.Join(";", style);
        }

        private static string Text(string text)
        {
            StringBuilder t = new StringBuilder();
            foreach (char ch in text)
            {
                switch (ch)
                {
                    case '\f': t.Append("<br style=\"page-break-before:always\">"); break;
                    case '\v': t.Append("<br>"); break;
                    case '\t': t.Append("&#9;"); break;
                    case (char)14: break;
                    case '\u00A0': t.Append("&nbsp;"); break;
                    default: t.Append(WebUtility.HtmlEncode(ch.ToString())); break;
                }
            }
            return t.ToString().Replace("  ", " &nbsp;");
        }

        private string Border(string side, TableBorder b)
        {
            if (b.LineStyle == TableBorderLineStyle.None) return "border-" + side + ":none";
            return "border-" + side + ":" + (b.LineStyle == TableBorderLineStyle.Double ? "double " : "solid ")
                + b.LineThickness.ToString("0.##", CultureInfo.InvariantCulture) + "pt " + Hex(b.LineColor.IsEmpty ? Color.Black : b.LineColor);
        }

        private void WriteTable(Table t, Section s)
        {
            float[] grid = t.GridWidths(s.TextWidth);
            sb.Append("<table");
            if (t.TableAlignment != TableRowAlignment.Left) sb.Append(" align=\"").Append(t.TableAlignment.ToString().ToLowerInvariant()).Append('"');
            sb.Append(" cellspacing=\"0\" style=\"");
            sb.Append(t.Fit == AutoFitBehaviorType.AutoFitToWindow ? "width:100%" : "width:" + Pt(grid.Sum()));
            if (t.TableAlignment == TableRowAlignment.Center) sb.Append(";margin-left:auto;margin-right:auto");
            if (t.TableAlignment == TableRowAlignment.Right) sb.Append(";margin-left:auto;margin-right:0");
            sb.Append("\">\r\n");
            List<TableRow> rows = t.Rows.ToList();
            for (int r = 0; r < rows.Count; r++)
            {
                sb.Append("<tr>\r\n");
                foreach (TableCell cell in rows[r].Cells)
                {
                    if (cell.VMerge == VerticalMerge.Continue) continue;
                    sb.Append("<td");
                    if (cell.ColumnSpan > 1) sb.Append(" colspan=\"").Append(cell.ColumnSpan).Append('"');
                    if (cell.VMerge == VerticalMerge.Restart)
                    {
                        int g = cell.GridColumn, span = 1;
                        for (int k = r + 1; k < rows.Count; k++)
                        {
                            TableCell below = rows[k].Cells.FirstOrDefault(c => c.GridColumn == g);
                            if (below == null || below.VMerge != VerticalMerge.Continue) break;
                            span++;
                        }
                        if (span > 1) sb.Append(" rowspan=\"").Append(span).Append('"');
                    }
                    List<string> style = new List<string>();
                    float width = grid.Skip(cell.GridColumn).Take(cell.ColumnSpan).Sum();
                    if (t.Fit != AutoFitBehaviorType.AutoFitToWindow)
                    {
                        sb.Append(" width=\"").Append(Math.Round(Units.DocumentsToPixelsF(width, 96))).Append('"');
                        style.Add("width:" + Pt(width));
                    }
                    style.Add(Border("top", cell.Borders.Top));
                    style.Add(Border("left", cell.Borders.Left));
                    style.Add(Border("bottom", cell.Borders.Bottom));
                    style.Add(Border("right", cell.Borders.Right));
                    if (!cell.BackgroundColor.IsEmpty) style.Add("background-color:" + Hex(cell.BackgroundColor));
                    style.Add("vertical-align:" + (cell.VerticalAlignment == TableCellVerticalAlignment.Center ? "middle"
                        : cell.VerticalAlignment == TableCellVerticalAlignment.Bottom ? "bottom" : "top"));
                    sb.Append(" style=\"").Append(string.Join(";", style)).Append("\">");
                    foreach (Paragraph p in cell.Paragraphs)
                        WriteParagraph(p);
                    sb.Append("</td>\r\n");
                }
                sb.Append("</tr>\r\n");
            }
            sb.Append("</table>\r\n");
        }
    }
}
