// Stand-in for DevExpress.XtraRichEdit: writes a Document as a Word 2007+ .docx through the Open XML
// SDK (sections with page size, orientation, margins and columns; paragraphs; runs; breaks;
// tables with grid, widths, alignment, borders, shading and merged cells; inline pictures).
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
using PIC = DocumentFormat.OpenXml.Drawing.Pictures;

namespace DevExpress.XtraRichEdit.Internal
{
    /// <summary>
    /// Turns a Document into a .docx package in one pass. Save writes the default font and zero
    /// paragraph spacing into the styles part, then appends each section's blocks in order:
    /// paragraphs go through ParagraphXml, and tables through TableXml, which reuses ParagraphXml
    /// for cell contents. The last section's properties end the body, and each earlier section's
    /// properties go into its last paragraph. RunXml splits text at tab, page, column and
    /// line-break characters, and Picture adds one image part per picture, numbering them with the
    /// pictureId counter that lasts for the whole write.
    /// </summary>
    internal sealed class DocxWriter
    {
        private readonly Document doc;
        private MainDocumentPart main;
        private uint pictureId;

        private DocxWriter(Document doc)
        {
            this.doc = doc;
        }

        internal static void Write(Document doc, string fileName)
        {
            new DocxWriter(doc).Save(fileName);
        }

        private void Save(string fileName)
        {
            using (WordprocessingDocument package = WordprocessingDocument.Create(fileName, WordprocessingDocumentType.Document))
            {
                main = package.AddMainDocumentPart();
                StyleDefinitionsPart styles = main.AddNewPart<StyleDefinitionsPart>();
                styles.Styles = new W.Styles(new W.DocDefaults(
                    new W.RunPropertiesDefault(new W.RunPropertiesBaseStyle(Fonts(doc.DefaultChar.FontName),
                        new W.FontSize { Val = HalfPoints(doc.DefaultChar.FontSize) })),
                    new W.ParagraphPropertiesDefault(new W.ParagraphPropertiesBaseStyle(
                        new W.SpacingBetweenLines { Before = "0", After = "0", Line = "240", LineRule = W.LineSpacingRuleValues.Auto }))));
                styles.Styles.Save();

                W.Body body = new W.Body();
                for (int i = 0; i < doc.SectionList.Count; i++)
                {
                    Section s = doc.SectionList[i];
                    foreach (IBlock b in s.Blocks)
                    {
                        Paragraph p = b as Paragraph;
                        body.Append(p != null ? (OpenXmlElement)ParagraphXml(p) : TableXml((Table)b, s));
                    }
                    W.SectionProperties sectPr = SectionXml(s);
                    if (i == doc.SectionList.Count - 1)
                    {
                        body.Append(sectPr);
                    }
                    else
                    {
                        // A section other than the last ends with the paragraph that carries its properties.
                        W.Paragraph last = body.LastChild as W.Paragraph;
                        if (last == null) body.Append(last = new W.Paragraph());
                        if (last.ParagraphProperties == null) last.PrependChild(new W.ParagraphProperties());
                        last.ParagraphProperties.Append(sectPr);
                    }
                }
                main.Document = new W.Document(body);
                main.Document.Save();
            }
        }

        private static string Twips(float docs)
        {
            return Units.DocumentsToTwips(docs).ToString(CultureInfo.InvariantCulture);
        }

        private static string HalfPoints(float points)
        {
            return ((int)Math.Round(points * 2)).ToString(CultureInfo.InvariantCulture);
        }

        private static string Hex(Color c)
        {
            return c.R.ToString("X2") + c.G.ToString("X2") + c.B.ToString("X2");
        }

        private static W.RunFonts Fonts(string name)
        {
            return new W.RunFonts { Ascii = name, HighAnsi = name, ComplexScript = name };
        }

        private static W.SectionProperties SectionXml(Section s)
        {
            W.SectionProperties sectPr = new W.SectionProperties(
                new W.PageSize
                {
                    Width = (uint)Units.DocumentsToTwips(s.Page.Width),
                    Height = (uint)Units.DocumentsToTwips(s.Page.Height),
                    Orient = s.Page.Landscape ? W.PageOrientationValues.Landscape : W.PageOrientationValues.Portrait
                },
                new W.PageMargin
                {
                    Top = Units.DocumentsToTwips(s.Margins.Top),
                    Bottom = Units.DocumentsToTwips(s.Margins.Bottom),
                    Left = (uint)Units.DocumentsToTwips(s.Margins.Left),
                    Right = (uint)Units.DocumentsToTwips(s.Margins.Right),
                    Header = 708U,
                    Footer = 708U,
                    Gutter = 0U
                });
            if (s.Columns.Count > 1)
                sectPr.Append(new W.Columns { ColumnCount = (short)s.Columns.Count, Space = Twips(s.Columns.Spacing), EqualWidth = true });
            return sectPr;
        }

        private static W.RunProperties RunProps(CharFormat f)
        {
            W.RunProperties rp = new W.RunProperties(Fonts(f.FontName));
            if (f.Bold) rp.Append(new W.Bold());
            if (f.Italic) rp.Append(new W.Italic());
            if (!f.ForeColor.IsEmpty) rp.Append(new W.Color { Val = Hex(f.ForeColor) });
            rp.Append(new W.FontSize { Val = HalfPoints(f.FontSize) });
            rp.Append(new W.FontSizeComplexScript { Val = HalfPoints(f.FontSize) });
            if (f.Underline != UnderlineType.None)
                rp.Append(new W.Underline { Val = f.Underline == UnderlineType.Double ? W.UnderlineValues.Double : W.UnderlineValues.Single });
            return rp;
        }

        private W.Paragraph ParagraphXml(Paragraph p)
        {
            ParaFormat f = p.Format;
            W.ParagraphProperties pp = new W.ParagraphProperties();
            W.SpacingBetweenLines spacing = new W.SpacingBetweenLines { Before = Twips(f.SpacingBefore), After = Twips(f.SpacingAfter) };
            switch (f.LineSpacingType)
            {
                case ParagraphLineSpacing.Single: spacing.Line = "240"; spacing.LineRule = W.LineSpacingRuleValues.Auto; break;
                case ParagraphLineSpacing.Sesquialteral: spacing.Line = "360"; spacing.LineRule = W.LineSpacingRuleValues.Auto; break;
                case ParagraphLineSpacing.Double: spacing.Line = "480"; spacing.LineRule = W.LineSpacingRuleValues.Auto; break;
                case ParagraphLineSpacing.Multiple:
                    spacing.Line = ((int)Math.Round(240 * f.LineSpacing)).ToString(CultureInfo.InvariantCulture);
                    spacing.LineRule = W.LineSpacingRuleValues.Auto;
                    break;
                case ParagraphLineSpacing.Exactly: spacing.Line = Twips(f.LineSpacing); spacing.LineRule = W.LineSpacingRuleValues.Exact; break;
                case ParagraphLineSpacing.AtLeast: spacing.Line = Twips(f.LineSpacing); spacing.LineRule = W.LineSpacingRuleValues.AtLeast; break;
            }
            pp.Append(spacing);
            if (f.LeftIndent != 0 || f.RightIndent != 0 || f.FirstLineIndent != 0)
            {
                W.Indentation ind = new W.Indentation { Left = Twips(f.LeftIndent), Right = Twips(f.RightIndent) };
                if (f.FirstLineIndent >= 0) ind.FirstLine = Twips(f.FirstLineIndent);
                else ind.Hanging = Twips(-f.FirstLineIndent);
                pp.Append(ind);
            }
            W.JustificationValues jc = f.Alignment == ParagraphAlignment.Right ? W.JustificationValues.Right
                : f.Alignment == ParagraphAlignment.Center ? W.JustificationValues.Center
                : f.Alignment == ParagraphAlignment.Justify ? W.JustificationValues.Both : W.JustificationValues.Left;
            pp.Append(new W.Justification { Val = jc });
            pp.Append(new W.ParagraphMarkRunProperties(RunProps(p.MarkFormat).ChildElements.Select(e => e.CloneNode(true))));
            W.Paragraph para = new W.Paragraph(pp);
            foreach (Run r in p.Runs)
                para.Append(RunXml(r));
            return para;
        }

        private W.Run RunXml(Run r)
        {
            W.Run run = new W.Run(RunProps(r.Format));
            if (r.Image != null)
            {
                run.Append(Picture(r.Image));
                return run;
            }
            int start = 0;
            for (int k = 0; k <= r.Text.Length; k++)
            {
                char ch = k < r.Text.Length ? r.Text[k] : '\0';
                if (k < r.Text.Length && ch != '\t' && ch != '\f' && ch != '\v' && ch != (char)14) continue;
                if (k > start) run.Append(new W.Text(r.Text.Substring(start, k - start)) { Space = SpaceProcessingModeValues.Preserve });
                start = k + 1;
                if (ch == '\t') run.Append(new W.TabChar());
                if (ch == '\f') run.Append(new W.Break { Type = W.BreakValues.Page });
                if (ch == (char)14) run.Append(new W.Break { Type = W.BreakValues.Column });
                if (ch == '\v') run.Append(new W.Break());
            }
            return run;
        }

        private W.Drawing Picture(DocumentImage image)
        {
            ImagePart part = main.AddImagePart(image.ContentType == "image/jpeg" ? ImagePartType.Jpeg : ImagePartType.Png);
            using (MemoryStream ms = new MemoryStream(image.Data))
                part.FeedData(ms);
            string relId = main.GetIdOfPart(part);
            pictureId++;
            long cx = (long)(image.WidthDocs / 300f * 914400f), cy = (long)(image.HeightDocs / 300f * 914400f);
            return new W.Drawing(new DW.Inline(
                new DW.Extent { Cx = cx, Cy = cy },
                new DW.DocProperties { Id = pictureId, Name = "Picture " + pictureId },
                new A.Graphic(new A.GraphicData(
                    new PIC.Picture(
                        new PIC.NonVisualPictureProperties(
                            new PIC.NonVisualDrawingProperties { Id = 0U, Name = "Picture " + pictureId },
                            new PIC.NonVisualPictureDrawingProperties()),
                        new PIC.BlipFill(new A.Blip { Embed = relId }, new A.Stretch(new A.FillRectangle())),
                        new PIC.ShapeProperties(
                            new A.Transform2D(new A.Offset { X = 0L, Y = 0L }, new A.Extents { Cx = cx, Cy = cy }),
                            new A.PresetGeometry(new A.AdjustValueList()) { Preset = A.ShapeTypeValues.Rectangle })))
                { Uri = "http://schemas.openxmlformats.org/drawingml/2006/picture" }))
            { DistanceFromTop = 0U, DistanceFromBottom = 0U, DistanceFromLeft = 0U, DistanceFromRight = 0U });
        }

        private static T Border<T>(TableBorder b) where T : W.BorderType, new()
        {
            T x = new T();
            if (b.LineStyle == TableBorderLineStyle.None)
            {
                x.Val = W.BorderValues.Nil;
                return x;
            }
            x.Val = b.LineStyle == TableBorderLineStyle.Double ? W.BorderValues.Double : W.BorderValues.Single;
            x.Size = (uint)Math.Max(2, Math.Round(b.LineThickness * 8));
            x.Space = 0U;
            x.Color = b.LineColor.IsEmpty ? "auto" : Hex(b.LineColor);
            return x;
        }

        private W.Table TableXml(Table t, Section s)
        {
            float[] grid = t.GridWidths(s.TextWidth);
            W.TableProperties tp = new W.TableProperties();
            if (t.Fit == AutoFitBehaviorType.AutoFitToWindow)
                tp.Append(new W.TableWidth { Type = W.TableWidthUnitValues.Pct, Width = "5000" });
            else
                tp.Append(new W.TableWidth { Type = W.TableWidthUnitValues.Dxa, Width = Twips(grid.Sum()) });
            tp.Append(new W.TableJustification
            {
                Val = t.TableAlignment == TableRowAlignment.Center ? W.TableRowAlignmentValues.Center
                    : t.TableAlignment == TableRowAlignment.Right ? W.TableRowAlignmentValues.Right : W.TableRowAlignmentValues.Left
            });
            tp.Append(new W.TableBorders(Border<W.TopBorder>(t.Borders.Top), Border<W.LeftBorder>(t.Borders.Left),
                Border<W.BottomBorder>(t.Borders.Bottom), Border<W.RightBorder>(t.Borders.Right),
                Border<W.InsideHorizontalBorder>(t.Borders.InsideHorizontalBorder), Border<W.InsideVerticalBorder>(t.Borders.InsideVerticalBorder)));
            bool auto = t.Fit == AutoFitBehaviorType.AutoFitToContents && t.Rows.All(r => r.Cells.All(c => c.PreferredWidthType != WidthType.Fixed));
            tp.Append(new W.TableLayout { Type = auto ? W.TableLayoutValues.Autofit : W.TableLayoutValues.Fixed });
            W.Table table = new W.Table(tp, new W.TableGrid(grid.Select(w => new W.GridColumn { Width = Twips(w) })));
            foreach (TableRow row in t.Rows)
            {
                W.TableRow tr = new W.TableRow();
                foreach (TableCell cell in row.Cells)
                {
                    W.TableCellProperties cp = new W.TableCellProperties();
                    cp.Append(new W.TableCellWidth { Type = W.TableWidthUnitValues.Dxa, Width = Twips(grid.Skip(cell.GridColumn).Take(cell.ColumnSpan).Sum()) });
                    if (cell.ColumnSpan > 1) cp.Append(new W.GridSpan { Val = cell.ColumnSpan });
                    if (cell.VMerge == VerticalMerge.Restart) cp.Append(new W.VerticalMerge { Val = W.MergedCellValues.Restart });
                    if (cell.VMerge == VerticalMerge.Continue) cp.Append(new W.VerticalMerge());
                    cp.Append(new W.TableCellBorders(Border<W.TopBorder>(cell.Borders.Top), Border<W.LeftBorder>(cell.Borders.Left),
                        Border<W.BottomBorder>(cell.Borders.Bottom), Border<W.RightBorder>(cell.Borders.Right)));
                    if (!cell.BackgroundColor.IsEmpty)
                        cp.Append(new W.Shading { Val = W.ShadingPatternValues.Clear, Color = "auto", Fill = Hex(cell.BackgroundColor) });
                    cp.Append(new W.TableCellVerticalAlignment
                    {
                        Val = cell.VerticalAlignment == TableCellVerticalAlignment.Center ? W.TableVerticalAlignmentValues.Center
                            : cell.VerticalAlignment == TableCellVerticalAlignment.Bottom ? W.TableVerticalAlignmentValues.Bottom : W.TableVerticalAlignmentValues.Top
                    });
                    W.TableCell tc = new W.TableCell(cp);
                    foreach (Paragraph p in cell.Paragraphs)
                        tc.Append(ParagraphXml(p));
                    tr.Append(tc);
                }
                table.Append(tr);
            }
            return table;
        }
    }
}
