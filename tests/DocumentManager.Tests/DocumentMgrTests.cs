/*
 * Tests DocumentMgr, which wraps a DevExpress rich-edit document. Each test builds a note from RTF
 * or HTML, sometimes adding a table, then saves and reloads it or converts it, and checks text,
 * table shape, merges, alignment, widths and page layout. Tables come from CellData, CellInfo,
 * CellWidth, CellMerge and the deletion lists, all set before AddTable reads them. xUnit makes a
 * new instance per test, so each test writes into its own temp folder, which is created in the
 * constructor and removed in Dispose.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using DevExpress.XtraRichEdit.API.Native;
using Xunit;

namespace DocumentManager.Tests
{
    public class DocumentMgrTests : IDisposable
    {
        /// <summary>
        /// A GUID in the name keeps the folders of separate test instances apart.
        /// </summary>
        private readonly string dir = Path.Combine(Path.GetTempPath(), "DocumentMgrTests." + Guid.NewGuid().ToString("N"));

        public DocumentMgrTests()
        {
            Directory.CreateDirectory(dir);
        }

        public void Dispose()
        {
            Directory.Delete(dir, true);
        }

        /// <summary>
        /// A centred bold heading and one body line; \'e8 is the RTF cp1252 escape that later reads
        /// back as "è".
        /// </summary>
        private const string NoteRtf = @"{\rtf1\ansi\ansicpg1252\deff0{\fonttbl{\f0\fswiss\fcharset0 Arial;}}
\pard\qc\b\f0\fs24 Nota integrativa\b0\par
\pard\fs20 Il bilancio \'e8 redatto in euro.\par
}";

        /// <summary>A note with a 3x3 table as ToWord builds it: header cells 1 and 2 merged, numbers right-aligned.</summary>
        private static DocumentMgr NoteWithTable(FitTableType fit)
        {
            DocumentMgr mgr = new DocumentMgr();
            mgr.NewDocument();
            mgr.AppendRtfText(NoteRtf);
            // data[0,2] is null because the merge below covers that cell.
            string[,] data = { { "Voce", "Esercizi", null }, { "Crediti", "1.234", "2.345" }, { "Debiti", "(567)", "890" } };
            CellProperties[,] info = new CellProperties[3, 3];
            float[,] width = new float[3, 3];
            for (int r = 0; r < 3; r++)
                for (int c = 0; c < 3; c++)
                {
                    // Row 0 is bold, column 0 is left-aligned and the number columns are
                    // right-aligned.
                    info[r, c] = new CellProperties { Font = new Font("Arial", 9, r == 0 ? FontStyle.Bold : FontStyle.Regular), ForeColor = Color.Black, BackColor = Color.White, Alignment = c == 0 ? Alignment.Left : Alignment.Right };
                    // The first column is twice as wide as the others;
                    // CellWidthsApplyUnlessFittedToWindow reads these values back as centimetres.
                    width[r, c] = c == 0 ? 6f : 3f;
                }
            mgr.CellData = data;
            mgr.CellInfo = info;
            mgr.CellWidth = width;
            // The merge joins cells 1 and 2 of row 0, so the header row ends up with two cells
            // while the others keep three.
            mgr.CellMerge = new List<CellsToMerge> { new CellsToMerge { RowFrom = 0, CellFrom = 1, RowTo = 0, CellTo = 2 } };
            mgr.AddTable(3, 3, fit, TableAlignment.Center, false);
            return mgr;
        }

        private static string CellText(DocumentMgr mgr, TableCell cell)
        {
            // Reads a cell's text through its document range.
            return mgr.document.GetText(cell.Range);
        }

        [Theory]
        [InlineData(DocuFormat.Rtf, "nota.rtf")]
        [InlineData(DocuFormat.OpenXml, "nota.docx")]
        [InlineData(DocuFormat.Html, "nota.html")]
        public void SavedNoteReadsBackWithItsTable(DocuFormat format, string name)
        {
            string file = Path.Combine(dir, name);
            NoteWithTable(FitTableType.AutoFitContent).SaveDocument(file, format);

            DocumentMgr read = new DocumentMgr();
            read.LoadDocument(file, format);
            Assert.Contains("Nota integrativa", read.document.Text);
            Assert.Contains("Il bilancio è redatto in euro.", read.document.Text);
            Table table = Assert.Single(read.document.Tables);
            Assert.Equal(3, table.Rows.Count);
            // Two cells instead of three shows the header merge survived the save and load.
            Assert.Equal(2, table.Rows[0].Cells.Count);
            Assert.Equal(new[] { "Voce", "Esercizi" }, table.Rows[0].Cells.Select(c => CellText(read, c)));
            Assert.Equal(new[] { "Crediti", "1.234", "2.345" }, table.Rows[1].Cells.Select(c => CellText(read, c)));
            Assert.Equal(new[] { "Debiti", "(567)", "890" }, table.Rows[2].Cells.Select(c => CellText(read, c)));
            Assert.Equal(ParagraphAlignment.Right, read.document.BeginUpdateParagraphs(table.Rows[2].Cells[1].Range).Alignment);
            Assert.Equal(ParagraphAlignment.Left, read.document.BeginUpdateParagraphs(table.Rows[2].Cells[0].Range).Alignment);
            Assert.True(read.document.BeginUpdateCharacters(table.Rows[0].Cells[0].Range).Bold);
            // The reloaded document still writes the merge as colspan when turned back into HTML.
            Assert.Contains("colspan=\"2\"", read.GetHtmlText());
        }

        [Fact]
        public void HtmlTextOfTableKeepsMergeAndAlignment()
        {
            string html = NoteWithTable(FitTableType.AutoFitContent).GetHtmlText();
            Assert.Contains("<table", html);
            Assert.Contains("colspan=\"2\"", html);
            Assert.Contains("<p style=\"text-align:right\"><span style=\"font-family:", html);
            Assert.Contains(">(567)</span>", html);
            Assert.Contains("Nota integrativa", html);
        }

        [Fact]
        public void Table2CleanHtmlWritesTheCellsOfTheTable()
        {
            // Index 0 selects the only table in the note.
            string html = NoteWithTable(FitTableType.AutoFitContent).Table2CleanHTML(0, "border=\"1\"", false, true);
            Assert.StartsWith("<table border=\"1\">\r\n<tbody>\r\n<tr>\r\n", html);
            // 3 cm is 3 / 2.54 × 96 ≈ 113.4, which gives width 113 in pixels.
            Assert.Contains("<td valign=\"center\" align=\"Right\" bgcolor=\"#FFFFFF\" width=\"113\"><p style=\"font-family:", html);
            Assert.Contains("<b><p style=", html);
            Assert.Contains(";font-size:9pt;color:#000000;\">2.345</p></td>", html);
            Assert.Equal(3, html.Split(new[] { "<tr>" }, StringSplitOptions.None).Length - 1);
            // Nine cells minus the one absorbed by the merge leaves eight td elements.
            Assert.Equal(8, html.Split(new[] { "<td " }, StringSplitOptions.None).Length - 1);
        }

        [Fact]
        public void CellWidthsApplyUnlessFittedToWindow()
        {
            // With AutoFitContent and FixedTable the preferred widths keep the requested 6 and 3
            // cm.
            Table fitted = NoteWithTable(FitTableType.AutoFitContent).document.Tables[0];
            Assert.Equal(3f, DevExpress.XtraRichEdit.Utils.Units.DocumentsToCentimetersF(fitted.Rows[1].Cells[1].PreferredWidth), 2);
            Assert.Equal(6f, DevExpress.XtraRichEdit.Utils.Units.DocumentsToCentimetersF(fitted.Rows[1].Cells[0].PreferredWidth), 2);

            Table fixedTable = NoteWithTable(FitTableType.FixedTable).document.Tables[0];
            Assert.Equal(6f, DevExpress.XtraRichEdit.Utils.Units.DocumentsToCentimetersF(fixedTable.Rows[1].Cells[0].PreferredWidth), 2);
            Assert.Equal(3f, DevExpress.XtraRichEdit.Utils.Units.DocumentsToCentimetersF(fixedTable.Rows[1].Cells[1].PreferredWidth), 2);

            Table window = NoteWithTable(FitTableType.WindowDivideEqualy).document.Tables[0];
            // WindowDivideEqualy leaves cell widths as Auto instead of the given values.
            Assert.Equal(WidthType.Auto, window.Rows[1].Cells[0].PreferredWidthType);
        }

        [Fact]
        public void ColumnsGoFirstThenMergesThenRowsEachOnWhatTheLastLeft()
        {
            DocumentMgr mgr = new DocumentMgr();
            mgr.NewDocument();
            mgr.CellData = new string[,] { { "A1", "A2", "A3" }, { "B1", "B2", "B3" }, { "C1", "C2", "C3" }, { "D1", "D2", "D3" } };
            // Column 0 is deleted twice, each time from what the last deletion left, so columns 1
            // and 2 go and only the third column (A3, B3, ...) stays.
            mgr.ColumnsToDelete = new List<int> { 0, 0 };
            // After the column deletions the table has one column; the merge joins rows 0 and 1 of it.
            mgr.CellMerge = new List<CellsToMerge> { new CellsToMerge { RowFrom = 0, CellFrom = 0, RowTo = 1, CellTo = 0, CellBordersOff = new[] { false, true, false, false } } };
            // Index 2 is removed twice, dropping rows C and D and leaving the two merged rows.
            mgr.RowsToDelete = new List<int> { 2, 2 };
            mgr.AddTable(4, 3, FitTableType.WindowDivideEqualy, TableAlignment.Left, false);

            Table table = mgr.document.Tables[0];
            Assert.Equal(2, table.Rows.Count);
            // The merged cell holds both rows' text joined by a paragraph break.
            Assert.Equal("A3\r\nB3", CellText(mgr, table.Rows[0].Cells[0]));
            Assert.Equal(1, table.Rows[0].Cells.Count);
            TableCell merged = table.Rows[0].Cells[0];
            Assert.Equal(TableBorderLineStyle.None, merged.Borders.Left.LineStyle);
            Assert.Equal(TableBorderLineStyle.Single, merged.Borders.Top.LineStyle);
            // The vertical merge shows as rowspan="2" in HTML.
            Assert.Contains("rowspan=\"2\"", mgr.GetHtmlText());
        }

        [Fact]
        public void RtfTablesOfANoteBecomeHtmlInItsText()
        {
            // Two RTF rows with cells ending at 2000 and 4000 twips; \qr right-aligns the amounts
            // and the ampersand tests HTML escaping.
            string rtf = @"{\rtf1\ansi\ansicpg1252\deff0{\fonttbl{\f0\fswiss\fcharset0 Arial;}}
\pard\f0\fs20 Prospetto dei crediti:\par
\trowd\trgaph108\trqc\clbrdrt\brdrw10\brdrs\cellx2000\clbrdrt\brdrw10\brdrs\cellx4000\pard\intbl\b Voce\b0\cell\pard\intbl\qr Importo\cell\row
\trowd\trgaph108\trqc\cellx2000\cellx4000\pard\intbl Crediti & altro\cell\pard\intbl\qr 1.234\cell\row
\pard Fine nota.\par
}";
            DocumentMgr mgr = new DocumentMgr();
            mgr.NewDocument();
            mgr.AppendRtfText(rtf);
            // Every table is replaced in the text by its HTML, so the document is left with no
            // tables.
            string text = mgr.ConvertTable2HTML("border=\"1\"", false, true);

            Assert.Equal(0, mgr.document.Tables.Count);
            Assert.StartsWith("Prospetto dei crediti:\r\n<table border=\"1\">\r\n", text);
            // 2000 twips is 2000 / 1440 × 96 ≈ 133.3, which gives width 133.
            Assert.Contains("<td valign=\"center\" align=\"Right\" width=\"133\"><p style=\"font-family:Arial;font-size:10pt;color:#000000;\">1.234</p></td>", text);
            Assert.Contains("<b><p style=\"font-family:Arial;font-size:10pt;color:#000000;\">Voce</p></b>", text);
            // The ampersand in the cell text comes out escaped as &amp;.
            Assert.Contains(">Crediti &amp; altro</p>", text);
            Assert.Contains("</table>Fine nota.", text);
        }

        [Fact]
        public void AppendedHtmlSectionsAreSavedAsOnePage()
        {
            DocumentMgr section = new DocumentMgr();
            section.NewDocument();
            section.CellData = new string[,] { { "Voce", "Importo" }, { "Crediti", "1.234" } };
            section.AddTable(2, 2, FitTableType.WindowDivideEqualy, TableAlignment.Left, false);

            DocumentMgr note = new DocumentMgr();
            note.NewDocument();
            // The section's full HTML page is embedded inside another fragment; the saved file
            // must still have a single html element.
            note.AppendHtmlText("<h3>Crediti</h3><br/>" + section.GetHtmlText() + "<p>Commento finale</p>");
            string file = Path.Combine(dir, "nota.html");
            note.SaveDocument(file, DocuFormat.Html);

            string html = File.ReadAllText(file);
            Assert.Equal(1, html.Split(new[] { "<html>" }, StringSplitOptions.None).Length - 1);
            Assert.Contains("font-weight:bold\">Crediti</span>", html);
            Assert.Contains(">1.234</span>", html);
            Assert.Contains(">Commento finale</span>", html);
            // The closing comment must come after the table, so the appended parts keep their
            // order.
            Assert.True(html.IndexOf("Commento finale") > html.IndexOf("</table>"));
        }

        [Fact]
        public void WordNoteKeepsPageLayoutAndBreaks()
        {
            DocumentMgr mgr = new DocumentMgr();
            mgr.NewDocument();
            mgr.AppendRtfText(NoteRtf);
            mgr.SetLandscape(true);
            mgr.SetColumnLayout(0.2F, 2);
            mgr.InsertPageBreak();
            mgr.AppendRtfText(@"{\rtf1\ansi{\fonttbl{\f0 Arial;}}\pard\f0\fs20 Seconda pagina.\par}");
            mgr.SetParagraphFormat(2, 0);
            mgr.CellData = new string[,] { { "Voce", "Importo" } };
            mgr.AddTable(1, 2, FitTableType.FixedTable, TableAlignment.Right, true);
            string file = Path.Combine(dir, "nota.doc");
            mgr.SaveDocument(file, DocuFormat.Doc);

            DocumentMgr read = new DocumentMgr();
            read.LoadDocument(file, DocuFormat.Doc);
            // The Doc file reads back with three sections, and landscape covers only the first
            // two.
            Assert.Equal(3, read.document.Sections.Count);
            Assert.True(read.document.Sections[0].Page.Landscape);
            Assert.True(read.document.Sections[1].Page.Landscape);
            Assert.False(read.document.Sections[2].Page.Landscape);
            // Line spacing type 2 set by SetParagraphFormat reads back as double spacing.
            Assert.Equal(ParagraphLineSpacing.Double, read.document.Sections[0].Paragraphs[0].LineSpacingType);
            // The page break appears in the text as a form feed just before the second page's
            // text.
            Assert.Contains("\fSeconda pagina.", read.document.Text);
            Assert.Equal(TableRowAlignment.Right, read.document.Tables[0].TableAlignment);
            // \cols2 is the RTF control word for a two-column section.
            Assert.Contains("\\cols2", read.GetRtfText());
        }

        [Fact]
        public void TemplateIsConvertedToRtf()
        {
            string template = Path.Combine(dir, "modello.dotx");
            // The template is written as OpenXml, the format .dotx files use, then loaded as DotX.
            NoteWithTable(FitTableType.AutoFitContent).SaveDocument(template, DocuFormat.OpenXml);

            DocumentMgr mgr = new DocumentMgr();
            mgr.LoadDocument(template, DocuFormat.DotX);
            string rtfFile = Path.Combine(dir, "modello.rtf");
            mgr.SaveDocument(rtfFile, DocuFormat.Rtf);

            string rtf = File.ReadAllText(rtfFile);
            Assert.StartsWith("{\\rtf1", rtf);
            Assert.Contains("Nota integrativa", rtf);
            Assert.Contains("\\trowd", rtf);
        }

        [Fact]
        public void UndefinedPlainTextAndMhtWriteNoFile()
        {
            string file = Path.Combine(dir, "nota.out");
            DocumentMgr mgr = NoteWithTable(FitTableType.FixedTable);
            foreach (DocuFormat format in new[] { DocuFormat.Undefined, DocuFormat.PlainText, DocuFormat.Mht })
                mgr.SaveDocument(file, format);
            // None of the three formats writes the file, so it must not exist after all three
            // saves.
            Assert.False(File.Exists(file));
        }
    }
}
