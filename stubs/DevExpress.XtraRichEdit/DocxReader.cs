// Stand-in for DevExpress.XtraRichEdit: reads a .docx or .dotx into a Document through the Open XML
// SDK: sections, paragraphs with their direct formatting, runs, breaks, inline pictures and tables.
// Styles other than the document defaults are not followed.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DevExpress.XtraRichEdit.API.Native;
using DevExpress.XtraRichEdit.Utils;
using W = DocumentFormat.OpenXml.Wordprocessing;
using DW = DocumentFormat.OpenXml.Drawing.Wordprocessing;
using A = DocumentFormat.OpenXml.Drawing;

namespace DevExpress.XtraRichEdit.Internal
{
    internal sealed class DocxReader
    {
        private readonly Document doc = new Document(true);
        private MainDocumentPart main;
        private Section section;

        internal static Document Read(string fileName)
        {
            return new DocxReader().Load(fileName);
        }

        private Document Load(string fileName)
        {
            using (WordprocessingDocument package = WordprocessingDocument.Open(fileName, false))
            {
                main = package.MainDocumentPart;
                W.RunPropertiesBaseStyle defaults = main.StyleDefinitionsPart?.Styles?.DocDefaults?.RunPropertiesDefault?.RunPropertiesBaseStyle;
                if (defaults != null)
                {
                    W.RunFonts fonts = defaults.GetFirstChild<W.RunFonts>();
                    if (fonts?.Ascii?.Value != null) doc.DefaultChar.FontName = fonts.Ascii.Value;
                    W.FontSize size = defaults.GetFirstChild<W.FontSize>();
                    float hp;
                    if (size?.Val?.Value != null && float.TryParse(size.Val.Value, NumberStyles.Float, CultureInfo.InvariantCulture, out hp))
                        doc.DefaultChar.FontSize = hp / 2f;
                }
                section = new Section(doc);
                doc.SectionList.Add(section);
                W.Body body = main.Document.Body;
                ReadBlocks(body.ChildElements, section.Blocks, true);
                W.SectionProperties last = body.GetFirstChild<W.SectionProperties>();
                if (last != null) ApplySection(section, last);
            }
            Section end = doc.SectionList[doc.SectionList.Count - 1];
            if (end.Blocks.Count == 0 && doc.SectionList.Count > 1)
            {
                doc.SectionList.Remove(end);
                end = doc.SectionList[doc.SectionList.Count - 1];
            }
            if (end.Blocks.Count == 0 || !(end.Blocks[end.Blocks.Count - 1] is Paragraph))
                end.Blocks.Add(doc.NewParagraph());
            return doc;
        }

        private void ReadBlocks(IEnumerable<OpenXmlElement> elements, List<IBlock> target, bool top)
        {
            foreach (OpenXmlElement e in elements)
            {
                if (e is W.Paragraph)
                {
                    W.Paragraph p = (W.Paragraph)e;
                    target.Add(ReadParagraph(p));
                    W.SectionProperties sectPr = p.ParagraphProperties?.SectionProperties;
                    if (top && sectPr != null)
                    {
                        ApplySection(section, sectPr);
                        section = new Section(doc);
                        doc.SectionList.Add(section);
                        target = section.Blocks;
                    }
                }
                else if (e is W.Table)
                {
                    // A table nested inside a cell is flattened here into its bare paragraphs, so
                    // its rows and columns are lost; DevExpress keeps nested tables as tables
                    // inside the cell.
                    if (top) target.Add(ReadTable((W.Table)e));
                    else ReadBlocks(e.Descendants<W.Paragraph>(), target, false);
                }
                else if (e is W.SdtBlock || e is W.SdtContentBlock || e is W.CustomXmlBlock)
                {
                    ReadBlocks(e.ChildElements, target, top);
                    if (top) target = section.Blocks;
                }
            }
        }

        private static int Int(string value)
        {
            int v;
            return int.TryParse(value, NumberStyles.Integer, CultureInfo.InvariantCulture, out v) ? v : 0;
        }

        private static Color ColorOf(string hex)
        {
            if (string.IsNullOrEmpty(hex) || hex == "auto" || hex.Length != 6) return Color.Empty;
            int rgb;
            if (!int.TryParse(hex, NumberStyles.HexNumber, CultureInfo.InvariantCulture, out rgb)) return Color.Empty;
            return Color.FromArgb(255, (rgb >> 16) & 255, (rgb >> 8) & 255, rgb & 255);
        }

        private static bool On(W.OnOffType x)
        {
            return x != null && (x.Val == null || x.Val.Value);
        }

        private static void ApplySection(Section s, W.SectionProperties sectPr)
        {
            W.PageSize size = sectPr.GetFirstChild<W.PageSize>();
            if (size?.Width != null && size.Height != null)
            {
                float w = Units.TwipsToDocuments(size.Width.Value), h = Units.TwipsToDocuments(size.Height.Value);
                s.Page.PaperWidth = Math.Min(w, h);
                s.Page.PaperHeight = Math.Max(w, h);
                s.Page.Landscape = (size.Orient != null && size.Orient.Value == W.PageOrientationValues.Landscape) || w > h;
            }
            W.PageMargin m = sectPr.GetFirstChild<W.PageMargin>();
            if (m != null)
            {
                if (m.Left != null) s.Margins.Left = Units.TwipsToDocuments(m.Left.Value);
                if (m.Right != null) s.Margins.Right = Units.TwipsToDocuments(m.Right.Value);
                if (m.Top != null) s.Margins.Top = Units.TwipsToDocuments(Math.Abs(m.Top.Value));
                if (m.Bottom != null) s.Margins.Bottom = Units.TwipsToDocuments(Math.Abs(m.Bottom.Value));
            }
            W.Columns cols = sectPr.GetFirstChild<W.Columns>();
            if (cols?.ColumnCount != null && cols.ColumnCount.Value > 1)
            {
                s.Columns.Count = cols.ColumnCount.Value;
                s.Columns.Spacing = Units.TwipsToDocuments(Int(cols.Space?.Value));
            }
        }

        private CharFormat ReadRunFormat(OpenXmlCompositeElement rp)
        {
            CharFormat f = doc.DefaultChar.Clone();
            if (rp == null) return f;
            W.RunFonts fonts = rp.GetFirstChild<W.RunFonts>();
            if (fonts != null && (fonts.Ascii?.Value ?? fonts.HighAnsi?.Value) != null) f.FontName = fonts.Ascii?.Value ?? fonts.HighAnsi.Value;
            f.Bold = On(rp.GetFirstChild<W.Bold>());
            f.Italic = On(rp.GetFirstChild<W.Italic>());
            W.Underline u = rp.GetFirstChild<W.Underline>();
            if (u?.Val != null && u.Val.Value != W.UnderlineValues.None)
                f.Underline = u.Val.Value == W.UnderlineValues.Double ? UnderlineType.Double : UnderlineType.Single;
            W.Color color = rp.GetFirstChild<W.Color>();
            if (color?.Val != null) f.ForeColor = ColorOf(color.Val.Value);
            W.FontSize size = rp.GetFirstChild<W.FontSize>();
            if (size?.Val != null && Int(size.Val.Value) > 0) f.FontSize = Int(size.Val.Value) / 2f;
            return f;
        }

        private Paragraph ReadParagraph(W.Paragraph p)
        {
            Paragraph para = doc.NewParagraph();
            W.ParagraphProperties pp = p.ParagraphProperties;
            if (pp != null)
            {
                ParaFormat f = para.Format;
                W.Justification jc = pp.Justification;
                if (jc?.Val != null)
                {
                    W.JustificationValues v = jc.Val.Value;
                    f.Alignment = v == W.JustificationValues.Right || v == W.JustificationValues.End ? ParagraphAlignment.Right
                        : v == W.JustificationValues.Center ? ParagraphAlignment.Center
                        : v == W.JustificationValues.Both || v == W.JustificationValues.Distribute ? ParagraphAlignment.Justify : ParagraphAlignment.Left;
                }
                W.SpacingBetweenLines sp = pp.SpacingBetweenLines;
                if (sp != null)
                {
                    f.SpacingBefore = Units.TwipsToDocuments(Int(sp.Before?.Value));
                    f.SpacingAfter = Units.TwipsToDocuments(Int(sp.After?.Value));
                    int line = Int(sp.Line?.Value);
                    bool auto = sp.LineRule == null || sp.LineRule.Value == W.LineSpacingRuleValues.Auto;
                    if (line > 0 && auto)
                    {
                        f.LineSpacingType = line == 240 ? ParagraphLineSpacing.Single : line == 360 ? ParagraphLineSpacing.Sesquialteral
                            : line == 480 ? ParagraphLineSpacing.Double : ParagraphLineSpacing.Multiple;
                        f.LineSpacing = line / 240f;
                    }
                    else if (line > 0)
                    {
                        f.LineSpacingType = sp.LineRule.Value == W.LineSpacingRuleValues.Exact ? ParagraphLineSpacing.Exactly : ParagraphLineSpacing.AtLeast;
                        f.LineSpacing = Units.TwipsToDocuments(line);
                    }
                }
                W.Indentation ind = pp.Indentation;
                if (ind != null)
                {
                    f.LeftIndent = Units.TwipsToDocuments(Int(ind.Left?.Value ?? ind.Start?.Value));
                    f.RightIndent = Units.TwipsToDocuments(Int(ind.Right?.Value ?? ind.End?.Value));
                    f.FirstLineIndent = Units.TwipsToDocuments(ind.Hanging != null ? -Int(ind.Hanging.Value) : Int(ind.FirstLine?.Value));
                }
                para.MarkFormat = ReadRunFormat(pp.ParagraphMarkRunProperties);
            }
            foreach (W.Run r in p.Descendants<W.Run>())
            {
                // Runs inside text boxes are skipped rather than loaded, so text box content is
                // dropped; DevExpress keeps it in the text box's own content.
                if (r.Ancestors<W.TextBoxContent>().Any() || r.Ancestors<W.DeletedRun>().Any()) continue;
                CharFormat format = ReadRunFormat(r.RunProperties);
                foreach (OpenXmlElement c in r.ChildElements)
                {
                    string text = null;
                    if (c is W.Text) text = ((W.Text)c).Text;
                    else if (c is W.TabChar) text = "\t";
                    else if (c is W.CarriageReturn) text = "\v";
                    else if (c is W.NoBreakHyphen) text = "\u2011";
                    else if (c is W.Break)
                    {
                        W.Break br = (W.Break)c;
                        text = br.Type == null ? "\v" : br.Type.Value == W.BreakValues.Page ? "\f" : br.Type.Value == W.BreakValues.Column ? "\u000E" : "\v";
                    }
                    else if (c is W.Drawing)
                    {
                        DocumentImage image = ReadPicture((W.Drawing)c);
                        if (image != null)
                        {
                            Run run = new Run(Run.ImageChar.ToString(), format.Clone());
                            run.Image = image;
                            para.Runs.Add(run);
                        }
                    }
                    if (!string.IsNullOrEmpty(text)) para.Runs.Add(new Run(text, format.Clone()));
                }
            }
            para.Normalize();
            return para;
        }

        private DocumentImage ReadPicture(W.Drawing drawing)
        {
            // Only the first picture in a drawing is read, and anchored drawings are placed inline
            // like any other image; DevExpress loads anchored drawings as floating objects.
            A.Blip blip = drawing.Descendants<A.Blip>().FirstOrDefault();
            DW.Extent extent = drawing.Descendants<DW.Extent>().FirstOrDefault();
            if (blip?.Embed == null) return null;
            ImagePart part = main.GetPartById(blip.Embed.Value) as ImagePart;
            if (part == null) return null;
            using (Stream s = part.GetStream())
            using (MemoryStream ms = new MemoryStream())
            {
                s.CopyTo(ms);
                float w = extent?.Cx != null ? extent.Cx.Value / 914400f * 300f : 300f;
                float h = extent?.Cy != null ? extent.Cy.Value / 914400f * 300f : 300f;
                return new DocumentImage(ms.ToArray(), part.ContentType, w, h);
            }
        }

        private static void ReadBorder(TableBorder target, W.BorderType b)
        {
            if (b?.Val == null)
            {
                target.LineStyle = TableBorderLineStyle.None;
                return;
            }
            W.BorderValues v = b.Val.Value;
            // Border kinds other than nil, none and double all become Single here, while
            // DevExpress supports many more table border line styles.
            target.LineStyle = v == W.BorderValues.Nil || v == W.BorderValues.None ? TableBorderLineStyle.None
                : v == W.BorderValues.Double ? TableBorderLineStyle.Double : TableBorderLineStyle.Single;
            if (b.Size != null) target.LineThickness = b.Size.Value / 8f;
            if (b.Color?.Value != null) target.LineColor = ColorOf(b.Color.Value).IsEmpty ? Color.Black : ColorOf(b.Color.Value);
        }

        private Table ReadTable(W.Table t)
        {
            Table table = new Table(doc, AutoFitBehaviorType.FixedColumnWidth);
            W.TableProperties tp = t.GetFirstChild<W.TableProperties>();
            W.TableJustification jc = tp?.TableJustification;
            if (jc?.Val != null)
                table.TableAlignment = jc.Val.Value == W.TableRowAlignmentValues.Center ? TableRowAlignment.Center
                    : jc.Val.Value == W.TableRowAlignmentValues.Right ? TableRowAlignment.Right : TableRowAlignment.Left;
            if (tp?.TableWidth?.Type != null && tp.TableWidth.Type.Value == W.TableWidthUnitValues.Pct)
                table.Fit = AutoFitBehaviorType.AutoFitToWindow;
            W.TableBorders tb = tp?.TableBorders;
            ReadBorder(table.Borders.Top, tb?.TopBorder);
            ReadBorder(table.Borders.Left, tb?.LeftBorder);
            ReadBorder(table.Borders.Bottom, tb?.BottomBorder);
            ReadBorder(table.Borders.Right, tb?.RightBorder);
            ReadBorder(table.Borders.InsideHorizontalBorder, tb?.InsideHorizontalBorder);
            ReadBorder(table.Borders.InsideVerticalBorder, tb?.InsideVerticalBorder);
            List<W.TableRow> rows = t.Elements<W.TableRow>().ToList();
            for (int r = 0; r < rows.Count; r++)
            {
                TableRow row = new TableRow(table);
                List<W.TableCell> cells = rows[r].Elements<W.TableCell>().ToList();
                int grid = 0, gridCount = rows.Max(x => x.Elements<W.TableCell>().Sum(c => Span(c)));
                foreach (W.TableCell tc in cells)
                {
                    TableCell cell = new TableCell(row);
                    W.TableCellProperties cp = tc.TableCellProperties;
                    cell.ColumnSpan = Span(tc);
                    W.VerticalMerge vm = cp?.VerticalMerge;
                    if (vm != null) cell.VMerge = vm.Val != null && vm.Val.Value == W.MergedCellValues.Restart ? VerticalMerge.Restart : VerticalMerge.Continue;
                    W.TableCellWidth w = cp?.TableCellWidth;
                    if (w?.Type != null && w.Type.Value == W.TableWidthUnitValues.Dxa && Int(w.Width?.Value) > 0)
                    {
                        cell.PreferredWidthType = WidthType.Fixed;
                        cell.PreferredWidth = Units.TwipsToDocuments(Int(w.Width.Value));
                    }
                    W.TableCellBorders cb = cp?.TableCellBorders;
                    ReadBorder(cell.Borders.Top, (W.BorderType)cb?.TopBorder ?? (r == 0 ? tb?.TopBorder : (W.BorderType)tb?.InsideHorizontalBorder));
                    ReadBorder(cell.Borders.Bottom, (W.BorderType)cb?.BottomBorder ?? (r == rows.Count - 1 ? tb?.BottomBorder : (W.BorderType)tb?.InsideHorizontalBorder));
                    ReadBorder(cell.Borders.Left, (W.BorderType)cb?.LeftBorder ?? (grid == 0 ? tb?.LeftBorder : (W.BorderType)tb?.InsideVerticalBorder));
                    ReadBorder(cell.Borders.Right, (W.BorderType)cb?.RightBorder ?? (grid + cell.ColumnSpan >= gridCount ? tb?.RightBorder : (W.BorderType)tb?.InsideVerticalBorder));
                    W.Shading shd = cp?.Shading;
                    if (shd?.Fill?.Value != null) cell.BackgroundColor = ColorOf(shd.Fill.Value);
                    W.TableCellVerticalAlignment va = cp?.TableCellVerticalAlignment;
                    if (va?.Val != null)
                        cell.VerticalAlignment = va.Val.Value == W.TableVerticalAlignmentValues.Center ? TableCellVerticalAlignment.Center
                            : va.Val.Value == W.TableVerticalAlignmentValues.Bottom ? TableCellVerticalAlignment.Bottom : TableCellVerticalAlignment.Top;
                    ReadBlocks(tc.ChildElements, cell.Blocks, false);
                    if (cell.Blocks.Count == 0) cell.Blocks.Add(doc.NewParagraph());
                    row.CellList.Add(cell);
                    grid += cell.ColumnSpan;
                }
                table.Rows.List.Add(row);
            }
            return table;
        }

        private static int Span(W.TableCell tc)
        {
            W.GridSpan span = tc.TableCellProperties?.GridSpan;
            return span?.Val != null && span.Val.Value > 1 ? span.Val.Value : 1;
        }
    }
}
