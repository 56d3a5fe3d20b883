/*
 * Wraps a DevExpress RichEditDocumentServer to create, load, save and append documents, build
 * tables from caller-filled grids, and turn tables back into HTML. The public document field is
 * set from the server by NewDocument, LoadDocument or LoadDocumentTemplate, and the editing and
 * query methods all work through it, so one of those must run first. AddTable reads the shared
 * properties CellWidth, CellData, CellBordersOff, CellInfo, CellMerge, ColumnsToDelete and
 * RowsToDelete, which must be assigned before the call. Table2HTML reads alignment, colours,
 * widths and fonts back from the cells, and ConvertTable2HTML uses it to replace every table in
 * the document with its HTML markup.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using DevExpress.XtraRichEdit;
using DevExpress.XtraRichEdit.API.Native;
using DevExpress.XtraRichEdit.Utils;

namespace DocumentManager
{
    /// <summary>
    /// using Richedit API
    /// </summary>
    public class DocumentMgr
    {
        /// <summary>
        /// The server owns the loaded document; each create or load replaces its Document, which is
        /// why every such method re-reads it into the document field.
        /// </summary>
        public RichEditDocumentServer documentMgr = new RichEditDocumentServer();

        /// <summary>
        /// Null until a create or load method runs; any method that dereferences it before then
        /// throws NullReferenceException.
        /// </summary>
        public DevExpress.XtraRichEdit.API.Native.Document document;

        private string _tableName;
        public string TableName
        {
            get { return _tableName; }
            set { _tableName = value; }
        }

        /// <summary>
        /// Text per cell, indexed [row, column] in the grid AddTable creates, before any column or
        /// row is deleted; a null entry leaves that cell empty, and the array must cover rowCount
        /// by columnCount or AddTable throws IndexOutOfRangeException.
        /// </summary>
        private string[,] _cellData;
        public string[,] CellData
        {
            get { return _cellData; }
            set { _cellData = value; }
        }

        /// <summary>
        /// Widths in centimetres, indexed like CellData; SetCellWidth converts them to document
        /// units, and they are skipped when the table fits the window.
        /// </summary>
        private float[,] _cellWidth;
        public float[,] CellWidth
        {
            get { return _cellWidth; }
            set { _cellWidth = value; }
        }

        /// <summary>
        /// One bool array per cell, read by SetCellBordersOff as bottom, left, right, top, so each
        /// non-null entry needs at least four elements.
        /// </summary>
        private bool[,][] _cellBordersOff;
        public bool[,][] CellBordersOff
        {
            get { return _cellBordersOff; }
            set { _cellBordersOff = value; }
        }

        /// <summary>
        /// Back colour, fore colour, font and alignment per cell, indexed like CellData; the Font
        /// must be non-null for SetCellProperties.
        /// </summary>
        private CellProperties[,] _cellInfo;
        public CellProperties[,] CellInfo
        {
            get { return _cellInfo; }
            set { _cellInfo = value; }
        }

        /// <summary>
        /// Each entry merges the rectangle from (RowFrom, CellFrom) to (RowTo, CellTo); merges run
        /// after column deletion, so these indexes refer to the columns that remain.
        /// </summary>
        private List<CellsToMerge> _cellMerge;
        public List<CellsToMerge> CellMerge
        {
            get { return _cellMerge; }
            set { _cellMerge = value; }
        }

        /// <summary>
        /// Rows are removed one by one in list order after merging, and each removal shifts later
        /// rows up: on a four-row table, [1, 2] removes original rows 1 and 3.
        /// </summary>
        private List<int> _rowsToDelete;
        public List<int> RowsToDelete
        {
            get { return _rowsToDelete; }
            set { _rowsToDelete = value; }
        }

        /// <summary>
        /// Applied in list order before merging, with the same shifting: on four columns, [0, 0]
        /// removes original columns 0 and 1.
        /// </summary>
        private List<int> _columnsToDelete;
        public List<int> ColumnsToDelete
        {
            get { return _columnsToDelete; }
            set { _columnsToDelete = value; }
        }



        #region Methods
        public void NewDocument()
        {
            documentMgr.CreateNewDocument();
            document = documentMgr.Document;
        }

        public void LoadDocument(string fileName)
        {
            documentMgr.LoadDocument(fileName);
            document = documentMgr.Document;
        }

        public void LoadDocumentTemplate(string fileName)
        {
            documentMgr.LoadDocumentTemplate(fileName);
            document = documentMgr.Document;
        }

        /// <summary>
        /// Maps the local DocuFormat values one to one onto DevExpress DocumentFormat; any value
        /// not listed falls back to the overload that works out the format from the file.
        /// </summary>
        public void LoadDocument(string fileName, DocuFormat documentFormat)
        {
            switch (documentFormat)
            {
                case DocuFormat.Rtf:
                    documentMgr.LoadDocument(fileName, DocumentFormat.Rtf);
                    break;
                case DocuFormat.Doc:
                    documentMgr.LoadDocument(fileName, DocumentFormat.Doc);
                    break;
                case DocuFormat.OpenXml:
                    documentMgr.LoadDocument(fileName, DocumentFormat.OpenXml);
                    break;
                case DocuFormat.OpenDocument:
                    documentMgr.LoadDocument(fileName, DocumentFormat.OpenDocument);
                    break;
                case DocuFormat.Undefined:
                    documentMgr.LoadDocument(fileName, DocumentFormat.Undefined);
                    break;
                case DocuFormat.PlainText:
                    documentMgr.LoadDocument(fileName, DocumentFormat.PlainText);
                    break;
                case DocuFormat.WordML:
                    documentMgr.LoadDocument(fileName, DocumentFormat.WordML);
                    break;
                case DocuFormat.Html:
                    documentMgr.LoadDocument(fileName, DocumentFormat.Html);
                    break;
                case DocuFormat.Mht:
                    documentMgr.LoadDocument(fileName, DocumentFormat.Mht);
                    break;
                default:
                    documentMgr.LoadDocument(fileName);
                    break;
            }

            document = documentMgr.Document;
        }

        public void LoadDocumentTemplate(string fileName, DocuFormat documentFormat)
        {
            switch (documentFormat)
            {
                case DocuFormat.Rtf:
                    documentMgr.LoadDocumentTemplate(fileName, DocumentFormat.Rtf);
                    break;
                case DocuFormat.Doc:
                    documentMgr.LoadDocumentTemplate(fileName, DocumentFormat.Doc);
                    break;
                case DocuFormat.OpenXml:
                    documentMgr.LoadDocumentTemplate(fileName, DocumentFormat.OpenXml);
                    break;
                case DocuFormat.OpenDocument:
                    documentMgr.LoadDocumentTemplate(fileName, DocumentFormat.OpenDocument);
                    break;
                case DocuFormat.Undefined:
                    documentMgr.LoadDocumentTemplate(fileName, DocumentFormat.Undefined);
                    break;
                case DocuFormat.PlainText:
                    documentMgr.LoadDocumentTemplate(fileName, DocumentFormat.PlainText);
                    break;
                case DocuFormat.WordML:
                    documentMgr.LoadDocumentTemplate(fileName, DocumentFormat.WordML);
                    break;
                case DocuFormat.Html:
                    documentMgr.LoadDocumentTemplate(fileName, DocumentFormat.Html);
                    break;
                case DocuFormat.Mht:
                    documentMgr.LoadDocumentTemplate(fileName, DocumentFormat.Mht);
                    break;
                // Unlisted values go through plain LoadDocument with the format taken from the
                // file.
                default:
                    documentMgr.LoadDocument(fileName);
                    break;
            }

            document = documentMgr.Document;
        }

        /// <summary>
        /// Saves through the server, not the document field; Undefined, PlainText and Mht, and any
        /// value not listed, write nothing and give the caller no sign of it.
        /// </summary>
        public void SaveDocument(string fileName, DocuFormat documentFormat)
        {

            switch (documentFormat)
            {
                case DocuFormat.Rtf:
                    documentMgr.SaveDocument(fileName, DocumentFormat.Rtf);
                    break;
                case DocuFormat.Doc:
                    documentMgr.SaveDocument(fileName, DocumentFormat.Doc);
                    break;
                case DocuFormat.OpenXml:
                    documentMgr.SaveDocument(fileName, DocumentFormat.OpenXml);
                    break;
                case DocuFormat.OpenDocument:
                    documentMgr.SaveDocument(fileName, DocumentFormat.OpenDocument);
                    break;
                case DocuFormat.Undefined:
                    break;
                case DocuFormat.PlainText:
                    break;
                case DocuFormat.WordML:
                    documentMgr.SaveDocument(fileName, DocumentFormat.WordML);
                    break;
                case DocuFormat.Html:
                    documentMgr.SaveDocument(fileName, DocumentFormat.Html);
                    break;
                case DocuFormat.Mht:
                    break;
            }
        }

        /// <summary>
        /// Adds the file's content at the end of the current document; Undefined, PlainText and Mht
        /// leave the document unchanged.
        /// </summary>
        public void AppendDocument(string fileName, DocuFormat documentFormat)
        {
            switch (documentFormat)
            {
                case DocuFormat.Rtf:
                    document.AppendDocumentContent(fileName, DocumentFormat.Rtf);
                    break;
                case DocuFormat.Doc:
                    document.AppendDocumentContent(fileName, DocumentFormat.Doc);
                    break;
                case DocuFormat.OpenXml:
                    document.AppendDocumentContent(fileName, DocumentFormat.OpenXml);
                    break;
                case DocuFormat.OpenDocument:
                    document.AppendDocumentContent(fileName, DocumentFormat.OpenDocument);
                    break;
                case DocuFormat.Undefined:
                    break;
                case DocuFormat.PlainText:
                    break;
                case DocuFormat.WordML:
                    document.AppendDocumentContent(fileName, DocumentFormat.WordML);
                    break;
                case DocuFormat.Html:
                    document.AppendDocumentContent(fileName, DocumentFormat.Html);
                    break;
                case DocuFormat.Mht:
                    break;
            }
        }

        public string GetRtfText()
        {
            return document.RtfText;
        }

        public string GetHtmlText()
        {
            return document.HtmlText;
        }

        public void AppendText(string text)
        {
            document.AppendText(text);
        }

        public void AppendRtfText(string text)
        {
            document.AppendRtfText(text);
        }

        /// <summary>
        /// Reads the whole document as HTML, adds the fragment to the end of that string and loads
        /// the result back as the document's entire content.
        /// </summary>
        public void AppendHtmlText(string text)
        {
            document.HtmlText += text;
        }

        //insert a page break
        public void InsertPageBreak()
        {
            // Character 12 (form feed) is the break character; it is appended at the document end,
            // not at the caret.
            document.AppendText(new String((char)12, 1));
        }

        //insert a column break
        public void InsertColumnBreak()
        {
            // Character 14 is appended at the document end as the column break.
            document.AppendText(new String((char)14, 1));
        }

        //insert an image into the document
        public void InsertImage(string imgFilePath)
        {
            // Inserts at the caret position at its original size, unlike the table overload, which
            // resizes.
            Image imgToInsert = Image.FromFile(imgFilePath);
            DevExpress.XtraRichEdit.API.Native.DocumentPosition ipos = document.CaretPosition;
            document.InsertImage(ipos, imgToInsert);
        }

        //insert an image into the document
        public void InsertImage(string imgFilePath, int rowIndex, int cellIndex, Size size)
        {
            // Always targets the first table in the document; rowIndex and cellIndex count rows
            // and cells as they stand after any deletions and merges, and the image goes before
            // any text already in the cell.
            Image sourceImage = Image.FromFile(imgFilePath);
            // Find the start of the table cell.
            DevExpress.XtraRichEdit.API.Native.DocumentPosition ipos = document.Tables[0].Rows[rowIndex].Cells[cellIndex].Range.Start;
            // resize image
            Image imgToInsert = resizeImage(sourceImage, size);

            // Insert image.
            document.InsertImage(ipos, imgToInsert);
        }

        /// <summary>
        /// SearchOptions.None sets neither the case-sensitive nor the whole-word flag; only the
        /// first match is replaced, e.g. two occurrences of "{tag}" leave the second untouched, and
        /// the start of the replaced range is returned, or null when nothing matches.
        /// </summary>
        public DevExpress.XtraRichEdit.API.Native.DocumentPosition FindTag(string textToFind, string textToReplace)
        {
            DocumentRange[] ranges = document.FindAll(textToFind, SearchOptions.None);
            if (ranges.Length > 0)
            {
                document.Replace(ranges[0], textToReplace);
                return ranges[0].Start;
            }
            return null;
        }

        public DevExpress.XtraRichEdit.API.Native.DocumentImageCollection GetImage()
        {
            // Obtains all images in the entire document.
            // The resulting collection might include floating and in-line images.
            return document.GetImages(document.Range);
        }

        //insert text into a table cell of an existing table
        public void InsertText(string text, int rowIndex, int cellIndex)
        {
            // Uses the first table only and inserts at the start of the cell, ahead of any
            // existing text.
            document.InsertText(document.Tables[0].Rows[rowIndex].Cells[cellIndex].Range.Start, text);
        }

        //set column layout geometry
        public void SetColumnLayout(float columnSpacing, int columnCount)
        {
            // Changes only the first section, splitting its page into columnCount equal columns
            // separated by columnSpacing.
            Section section = document.Sections[0];
            SectionColumnCollection cols = section.Columns.CreateUniformColumns(section.Page, columnSpacing, columnCount);
            section.Columns.SetColumns(cols);
        }

        public void SetLandscape(bool landscape)
        {
            // Only the first section is affected; sections added by AddTable keep their own
            // orientation.
            document.Sections[0].Page.Landscape = landscape;
        }

        //set text paragraph format
        public void SetParagraphFormat(int LineSpacingRule, float LineSpacing)
        {
            // Formats only the first paragraph of the first section; spacing before and after is
            // zeroed whatever the rule, and LineSpacing is used only for rules 3 to 5 (AtLeast,
            // Exactly, Multiple).
            document.Sections[0].Paragraphs[0].SpacingAfter = 0.0f;
            document.Sections[0].Paragraphs[0].SpacingBefore = 0.0f;
            // A rule outside 0 to 5 matches no case and leaves the line spacing type as it was.
            switch (LineSpacingRule)
            {
                case 0:
                    document.Sections[0].Paragraphs[0].LineSpacingType = DevExpress.XtraRichEdit.API.Native.ParagraphLineSpacing.Single;
                    break;
                case 1:
                    document.Sections[0].Paragraphs[0].LineSpacingType = DevExpress.XtraRichEdit.API.Native.ParagraphLineSpacing.Sesquialteral;
                    break;
                case 2:
                    document.Sections[0].Paragraphs[0].LineSpacingType = DevExpress.XtraRichEdit.API.Native.ParagraphLineSpacing.Double;
                    break;
                case 3:
                    document.Sections[0].Paragraphs[0].LineSpacingType = DevExpress.XtraRichEdit.API.Native.ParagraphLineSpacing.AtLeast;
                    document.Sections[0].Paragraphs[0].LineSpacing = LineSpacing;
                    break;
                case 4:
                    document.Sections[0].Paragraphs[0].LineSpacingType = DevExpress.XtraRichEdit.API.Native.ParagraphLineSpacing.Exactly;
                    document.Sections[0].Paragraphs[0].LineSpacing = LineSpacing;
                    break;
                case 5:
                    document.Sections[0].Paragraphs[0].LineSpacingType = DevExpress.XtraRichEdit.API.Native.ParagraphLineSpacing.Multiple;
                    document.Sections[0].Paragraphs[0].LineSpacing = LineSpacing;
                    break;
            }
        }

        public float GetPreferredWidth()
        {
            // Usable width is page width minus left and right margins, converted from document
            // units to centimetres, the unit CellWidth expects: a 21 cm page with 2.5 cm margins
            // gives 16 cm.
            float resultInDocuments = (document.Sections[0].Page.Width - (document.Sections[0].Margins.Left + document.Sections[0].Margins.Right));
            return Units.DocumentsToCentimetersF(resultInDocuments);
        }

        //insert a table at the end of the document
        public void AddTable(int rowCount, int columnCount, FitTableType fitTableType, TableAlignment tableRowAlignment, bool landscape)
        {
            // BeginUpdate and EndUpdate bracket the whole build so the layout is recalculated once
            // at the end instead of after each change.
            document.BeginUpdate();
            if (landscape)
            {
                //add a new page and set orientation to landscape.
                document.InsertSection(document.Range.End);
                // The new section starts at the document end, so the table added next lands on its
                // own landscape page.
                document.Sections[document.Sections.Count - 1].Page.Landscape = true;
            }

            // FitTableType and TableAlignment are cast by numeric value, so their members must
            // line up with AutoFitBehaviorType and TableRowAlignment.
            DevExpress.XtraRichEdit.API.Native.Table table = document.Tables.Add(document.Range.End, rowCount, columnCount, (AutoFitBehaviorType)fitTableType);

            table.Borders.InsideHorizontalBorder.LineColor = System.Drawing.Color.Black;
            table.Borders.InsideVerticalBorder.LineColor = System.Drawing.Color.Black;
            table.Borders.InsideHorizontalBorder.LineThickness = 0.5f;
            table.Borders.InsideHorizontalBorder.LineStyle = TableBorderLineStyle.Single;
            table.Borders.InsideVerticalBorder.LineThickness = 0.5f;
            table.Borders.InsideVerticalBorder.LineStyle = TableBorderLineStyle.Single;

            // Cells are filled while the grid is still its full rowCount by columnCount, so every
            // per-cell array is indexed by original positions.
            table.ForEachCell(delegate(DevExpress.XtraRichEdit.API.Native.TableCell cell, int rowIndex, int cellIndex)
            {

                SetCellInfo(cell, rowIndex, cellIndex, (AutoFitBehaviorType)fitTableType);
                cell.VerticalAlignment = TableCellVerticalAlignment.Center;

            }
            );

            // Order matters: merge indexes count columns after deletion, and RowsToDelete counts
            // rows after merging, so reordering these calls changes which cells each list hits.
            DeleteColumns(table);
            MergeCells(table);
            DeleteRows(table);

            table.TableAlignment = (TableRowAlignment)tableRowAlignment;

            if (landscape)
            {
                //add a new page and set orientation back to portrait.
                document.InsertSection(document.Range.End);
                // A second section switched back to portrait keeps content added after the table
                // off the landscape page.
                document.Sections[document.Sections.Count - 1].Page.Landscape = false;
            }

            document.EndUpdate();
        }

        public void SetCellInfo(TableCell cell, int rowIndex, int cellIndex, AutoFitBehaviorType autoFitBehaviorType)
        {
            // A width from CellWidth is applied unless the table is fitted to the window, which
            // shares the page width out equally.
            if (CellWidth != null)
                if (autoFitBehaviorType != AutoFitBehaviorType.AutoFitToWindow)
                    SetCellWidth(cell, CellWidth[rowIndex, cellIndex]);

            // Text is inserted before SetCellProperties runs so the character formatting applied
            // across the cell range also covers it.
            if (CellData != null)
                if (CellData[rowIndex, cellIndex] != null)
                    document.InsertText(cell.Range.Start, CellData[rowIndex, cellIndex]);

            if (CellBordersOff != null)
                if (CellBordersOff[rowIndex, cellIndex] != null)
                    SetCellBordersOff(cell, CellBordersOff[rowIndex, cellIndex]);

            if (CellInfo != null)
                if (CellInfo[rowIndex, cellIndex] != null)
                    SetCellProperties(cell, CellInfo[rowIndex, cellIndex]);

        }


        //Turn off the cell border specified in the parameter.       
        public void SetCellBordersOff(TableCell cell, bool[] BordersOff)
        {
            // Index 0 is bottom, 1 left, 2 right, 3 top; an array shorter than four throws
            // IndexOutOfRangeException.
            if (BordersOff[0])
                SetCellBorderOff(cell.Borders.Bottom);
            if (BordersOff[1])
                SetCellBorderOff(cell.Borders.Left);
            if (BordersOff[2])
                SetCellBorderOff(cell.Borders.Right);
            if (BordersOff[3])
                SetCellBorderOff(cell.Borders.Top);
        }

        public void SetCellBorderOff(TableCellBorder border)
        {
            // Line style None hides the line; the colour and thickness set on the table stay as
            // they were.
            border.LineStyle = TableBorderLineStyle.None;
        }

        //set cell width
        public void SetCellWidth(TableCell cell, float value)
        {
            // A fixed width type keeps the cell at the given width, converted from centimetres to
            // document units.
            cell.PreferredWidthType = WidthType.Fixed;
            cell.PreferredWidth = Units.CentimetersToDocumentsF(value);
        }


        /// <summary>
        /// Background colour goes on the cell; font and fore colour go on every character in the
        /// cell range, so text inserted later is not covered by this call.
        /// </summary>
        public void SetCellProperties(TableCell cell, CellProperties cellProerties)
        {
            cell.BackgroundColor = cellProerties.BackColor;

            CharacterProperties props = document.BeginUpdateCharacters(cell.Range);

            props.ForeColor = cellProerties.ForeColor;
            props.FontName = cellProerties.Font.Name;
            props.FontSize = cellProerties.Font.Size;
            props.Bold = cellProerties.Font.Bold;
            props.Italic = cellProerties.Font.Italic;

            document.EndUpdateCharacters(props);

            ParagraphProperties parProps = document.BeginUpdateParagraphs(cell.Range);
            // Alignment is cast by numeric value, so the caller's type must match
            // ParagraphAlignment member for member.
            parProps.Alignment = (ParagraphAlignment)cellProerties.Alignment;
            document.EndUpdateParagraphs(parProps);
        }

        //cell merge
        public void MergeCells(Table table)       
        {            
            if (CellMerge != null)            
            {                
                foreach (CellsToMerge cellToMerge in CellMerge)                
                {
                    // The merged cell is addressed at (RowFrom, CellFrom); its four borders are
                    // first reset to a single line so that only the sides flagged in this entry
                    // end up hidden, whatever SetCellInfo set on that cell before.
                    table.MergeCells(table.Rows[cellToMerge.RowFrom].Cells[cellToMerge.CellFrom], table.Rows[cellToMerge.RowTo].Cells[cellToMerge.CellTo]);
                    if (cellToMerge.CellBordersOff != null)
                    {
                        table.Rows[cellToMerge.RowFrom].Cells[cellToMerge.CellFrom].Borders.Bottom.LineStyle = TableBorderLineStyle.Single;
                        table.Rows[cellToMerge.RowFrom].Cells[cellToMerge.CellFrom].Borders.Left.LineStyle = TableBorderLineStyle.Single;
                        table.Rows[cellToMerge.RowFrom].Cells[cellToMerge.CellFrom].Borders.Right.LineStyle = TableBorderLineStyle.Single;
                        table.Rows[cellToMerge.RowFrom].Cells[cellToMerge.CellFrom].Borders.Top.LineStyle = TableBorderLineStyle.Single;
                        SetCellBordersOff(table.Rows[cellToMerge.RowFrom].Cells[cellToMerge.CellFrom], cellToMerge.CellBordersOff);
                    }
                }            
            }        
        }

        //delete rows   
        public void DeleteRows(Table table)       
        {            
            if (RowsToDelete != null)            
            {                
                foreach (int rowIndex in RowsToDelete)                
                    table.Rows.RemoveAt(rowIndex);                
            }        
        }

        //delete columns       
        public void DeleteColumns(Table table)      
        {            
            if (ColumnsToDelete != null)            
            {                
                // Deletes the cell at columnIndex from every row, so a row with fewer cells than
                // columnIndex + 1 throws.
                foreach (int columnIndex in ColumnsToDelete)                     
                    table.ForEachRow(delegate(TableRow row, int rowIndex)                    {                        row[columnIndex].Delete();                    });              
            }        
        }


        /// <summary>
        /// Convert table to HTML
        /// </summary>
        /// <param name="TableIndex">Index of the table, when more than One table</param>
        /// <param name="HtmlAttributes">HTML custom table attribute, or null</param>
        /// <param name="useEmptyTag">Use Empty tag instead of blank space</param>
        /// <param name="useFontStyle">use font style to maintain text format</param>
        /// <returns></returns>
        public string Table2CleanHTML(int TableIndex, string HtmlAttributes, bool useEmptyTag, bool useFontStyle)
        {
            return Table2HTML(TableIndex, HtmlAttributes, useEmptyTag, useFontStyle);
        }
        /// <summary>
        /// Returns an empty string when the document has no tables or the chosen table has no rows;
        /// a TableIndex outside the table count throws.
        /// </summary>
        private string Table2HTML(int TableIndex, string HtmlAttributes, bool useEmptyTag, bool useFontStyle)
        {
            //Check we have a table, otherwise return and exit function
            if (document.Tables.Count == 0) return "";
            //Get table
            DevExpress.XtraRichEdit.API.Native.Table wdTable = document.Tables[TableIndex];
            //Check we have a valid table and wdTable.Rows.Count == 0
            if (wdTable.Rows.Count == 0) return "";
            string htmlTable = "";
            string startTag = "";
            string endTag = "";

            htmlTable = "<table";
            // A null HtmlAttributes is not equal to "" and concatenates as empty, giving "<table
            // >".
            if (HtmlAttributes != "") htmlTable += " " + HtmlAttributes;
            //Add closing > to table tag
            htmlTable += ">\r\n";
            htmlTable += "<tbody>\r\n";

            //Do Table Rows
            foreach (DevExpress.XtraRichEdit.API.Native.TableRow wdRow in wdTable.Rows)
            {
                //Start Row
                htmlTable += "<tr>\r\n";

                //do cells
                foreach (DevExpress.XtraRichEdit.API.Native.TableCell wdCell in wdRow.Cells)
                {
                    htmlTable += "<td valign=\"center\"";
                    // The paragraph update pair is used only to read alignment and must be closed
                    // before the next cell; if the cell's paragraphs differ, Alignment is null and
                    // the attribute comes out as align="".
                    ParagraphProperties parProps = document.BeginUpdateParagraphs(wdCell.Range);
                    //Check for cell horizontal alignment
                    htmlTable += " align=\"" + parProps.Alignment.ToString() + "\"";
                    document.EndUpdateParagraphs(parProps);
                    
                    // Only red, green and blue reach the attribute; alpha is dropped by
                    // HexConverter.
                    if (!wdCell.BackgroundColor.IsEmpty) htmlTable += " bgcolor=\"" + HexConverter(wdCell.BackgroundColor) + "\"";
                    //Set column width
                    int width = Convert.ToInt32(Units.DocumentsToPixelsF(wdCell.PreferredWidth, 96));
                    if (width != 0) htmlTable += " width=\"" + width + "\"";
                    //Close cell tag
                    htmlTable += ">";

                    //Insert Cell Contents
                    string txtCell = document.GetText(wdCell.Range);
                    // Paragraph breaks are removed so a multi-paragraph cell reads as one line,
                    // single quotes are doubled, and ampersands become &amp; last so the quote
                    // step cannot add one.
                    txtCell = txtCell.Replace("\r\n", "");
                    txtCell = txtCell.Replace("'", "''");
                    txtCell = txtCell.Replace("&", "&amp;");

                    if (txtCell != null && txtCell != "")
                    {
                        if (useFontStyle)
                        {
                            getFontStyle(wdCell, ref startTag, ref endTag);
                            htmlTable += startTag + txtCell + endTag;
                        }
                        else
                        {
                            htmlTable += "<p>" + txtCell + "</p>";
                        }
                    }
                    else
                    {
                        // An empty cell gets &nbsp; only with useEmptyTag; otherwise the td is
                        // written with nothing in it.
                        if (useEmptyTag) htmlTable += "&nbsp;";
                    }
                    //Close cell
                    htmlTable += "</td>\r\n";
                }
                //Close row
                htmlTable += "</tr>\r\n";
            }

            //Close Table
            htmlTable += "</tbody>\r\n";
            htmlTable += "</table>";
            return htmlTable;
        }

        //get HTML font tag from cell range        
        private void getFontStyle(DevExpress.XtraRichEdit.API.Native.TableCell cell, ref string startTag, ref string endTag)                
        {
            // Reads character properties across the whole cell and turns font name, size and
            // colour into one styled p tag, with bold and italic wrapped around it.
            string strHtml = "";
            string strStyle = "";
            string strFontSize = "";
            string strColor = "";

            CharacterProperties props = document.BeginUpdateCharacters(cell.Range);

            if (props.FontName != "")
                strStyle = "font-family:" + props.FontName + ";";
            if (props.FontSize != null)
                strFontSize = "font-size:" + Convert.ToInt32(props.FontSize).ToString() + "pt;";
            if (props.ForeColor != null)
                strColor = "color:" + HexConverter(props.ForeColor.Value) + ";";

            if (strStyle != "" || strFontSize != "" || strColor != "")
            {
                strHtml = "<p style=\"";
                strHtml += strStyle;
                strHtml += strFontSize;
                strHtml += strColor;
                strHtml += "\">";
                startTag = strHtml;
                endTag = "</p>";
            }
            if (props.Bold != null)
                if ((bool)props.Bold)
                {
                    // Bold wraps outside the p tag and italic outside bold, giving "<i><b><p ...>"
                    // with the end tags closing in reverse order.
                    startTag = "<b>" + startTag;
                    endTag = endTag + "</b>";
                }
            if (props.Italic != null)
                if ((bool)props.Italic)
                {
                    startTag = "<i>" + startTag;
                    endTag = endTag + "</i>";
                }
            if (props.Underline != null)
                if (props.Underline != UnderlineType.None)
                {
                    startTag = startTag + "<ins>";
                    endTag = endTag + "</ins>";
                }

            // Closes the character update opened above; reading only, it leaves the formatting
            // unchanged.
            document.EndUpdateCharacters(props);
        }

        /// <summary>
        /// Convert all tables to HTML
        /// </summary>
        /// <param name="HtmlAttributes">Custom table style, or null</param>
        /// <param name="useEmptyTag">Use Empty tag instead of blank space</param>
        /// <param name="useFontStyle">use font style to maintain text format</param>
        /// <returns>Document text with the tables as HTML</returns>
        public string ConvertTable2HTML(string HtmlAttributes, bool useEmptyTag, bool useFontStyle)
        {
            // Always converts table 0, because each pass removes it and the next table becomes
            // index 0; the HTML is inserted right after the table, which is then removed, so the
            // markup takes its place in the document for good.
            string htmlTable = "";
            //Loop each document table and convert to HTML
            while (document.Tables.Count > 0)
            {
                htmlTable = Table2HTML(0, HtmlAttributes, useEmptyTag, useFontStyle);
                DevExpress.XtraRichEdit.API.Native.Table wdTable = document.Tables[0];
                document.InsertText(wdTable.Range.End, htmlTable);
                //Delete current table
                document.Tables.Remove(document.Tables[0]);
            }
            // Returns the document's plain text, tables now replaced by their HTML markup.
            return document.Text;
        }
        /// <summary>
        /// Convert color to HTML Hexadecimal format
        /// </summary>
        /// <param name="c">Color to process</param>
        /// <returns></returns>
        private static string HexConverter(System.Drawing.Color c)
        {
            // Each channel becomes two upper-case hex digits: red 255, green 128, blue 0 gives
            // "#FF8000".
            return "#" + c.R.ToString("X2") + c.G.ToString("X2") + c.B.ToString("X2");
        }

        //resize image    
        private System.Drawing.Image resizeImage(Image imgToResize, Size size)
        {
            int destWidth = size.Width;
            int destHeight = size.Height;


            // Stretches to exactly the requested size without keeping the aspect ratio; a zero
            // width or height makes the Bitmap constructor throw ArgumentException.
            System.Drawing.Bitmap b = new System.Drawing.Bitmap(destWidth, destHeight);
            System.Drawing.Graphics g = System.Drawing.Graphics.FromImage(b);

            g.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic;
            g.DrawImage(imgToResize, 0, 0, destWidth, destHeight);
            // Graphics is disposed once drawing ends; the returned bitmap belongs to the caller.
            g.Dispose();

            return b;
        }

        #endregion
    }
}
