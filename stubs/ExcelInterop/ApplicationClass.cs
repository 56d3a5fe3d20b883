// Stand-in for Excel automation (Microsoft.Office.Interop.Excel): the application object
// (ProgId Excel.Application), its open workbooks and the worksheets of a workbook, only the
// members the code calls (012 DataToExcel). There is no Excel here: a workbook is a real NPOI
// workbook read from and written to its file; text files are split into cells as Excel does
// when it opens them.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;
using NPOI.HSSF.UserModel;
using NPOI.SS.UserModel;

namespace Microsoft.Office.Interop.Excel
{
    /// <summary>The Excel application: its open workbooks and the range last copied.</summary>
    [ProgId("Excel.Application")]
    public class ApplicationClass
    {
        private readonly Workbooks workbooks;

        /// <summary>The range that Range.Copy put on the clipboard.</summary>
        internal Range Clipboard;

        public ApplicationClass()
        {
            workbooks = new Workbooks(this);
        }

        public Workbooks Workbooks
        {
            get { return workbooks; }
        }

        /// <summary>The workbook opened or added last among those still open.</summary>
        public WorkbookClass ActiveWorkbook
        {
            get { return workbooks.Count == 0 ? null : workbooks[workbooks.Count]; }
        }

        /// <summary>Closes every workbook without saving.</summary>
        public void Quit()
        {
            // Unsaved changes are dropped here without asking; Excel's Quit asks whether to save
            // each changed workbook unless DisplayAlerts is False.
            while (workbooks.Count > 0)
                workbooks[workbooks.Count].Close(false);
            Clipboard = null;
        }
    }

    /// <summary>The open workbooks, numbered from 1.</summary>
    public class Workbooks : IEnumerable
    {
        private readonly ApplicationClass application;
        private readonly List<WorkbookClass> open = new List<WorkbookClass>();

        internal Workbooks(ApplicationClass application)
        {
            this.application = application;
        }

        public int Count
        {
            get { return open.Count; }
        }

        public WorkbookClass this[int index]
        {
            get { return open[index - 1]; }
        }

        public IEnumerator GetEnumerator()
        {
            return open.GetEnumerator();
        }

        internal void Remove(WorkbookClass workbook)
        {
            open.Remove(workbook);
        }

        private WorkbookClass Take(IWorkbook workbook, string fileName)
        {
            var opened = new WorkbookClass(application, workbook, fileName);
            open.Add(opened);
            return opened;
        }

        /// <summary>A new workbook with one empty sheet.</summary>
        public WorkbookClass Add(object Template = null)
        {
            // Template is ignored, and there is always one sheet named Foglio1; Excel uses
            // Template when it is given, and otherwise makes as many sheets as SheetsInNewWorkbook
            // asks, named in its interface language.
            var workbook = new HSSFWorkbook();
            workbook.CreateSheet("Foglio1");
            return Take(workbook, null);
        }

        /// <summary>Opens a workbook file; a text file is split into cells at the separator that
        /// Format names (1 tab, 2 comma, 3 space, 4 semicolon).</summary>
        public WorkbookClass Open(string Filename, object UpdateLinks = null, object ReadOnly = null, object Format = null,
            object Password = null, object WriteResPassword = null, object IgnoreReadOnlyRecommended = null, object Origin = null,
            object Delimiter = null, object Editable = null, object Notify = null, object Converter = null, object AddToMru = null)
        {
            // Only .xls and .xlsx are read as workbooks, and ReadOnly and Password are ignored;
            // Excel honours those arguments and also opens formats such as .xlsm.
            string extension = Path.GetExtension(Filename).ToLowerInvariant();
            if (extension == ".xls" || extension == ".xlsx")
            {
                using (var stream = new MemoryStream(File.ReadAllBytes(Filename)))
                    return Take(WorkbookFactory.Create(stream), Filename);
            }
            char separator;
            // Formats 5 and 6 fall to comma here because Delimiter is ignored; Excel keeps each
            // line whole for 5 and splits at Delimiter for 6.
            switch (Format == null ? 2 : Convert.ToInt32(Format))
            {
                case 1: separator = '\t'; break;
                case 3: separator = ' '; break;
                case 4: separator = ';'; break;
                default: separator = ','; break;
            }
            return Take(ReadText(Filename, 1, new[] { separator }, '"', null), Filename);
        }

        /// <summary>Opens a delimited text file: the lines from StartRow on, split at the chosen
        /// separators, text between qualifiers kept whole; FieldInfo holds {column, type} pairs
        /// (type 2 keeps the column as text, 9 skips it).</summary>
        public WorkbookClass OpenText(string Filename, object Origin = null, object StartRow = null, object DataType = null,
            XlTextQualifier TextQualifier = XlTextQualifier.xlTextQualifierDoubleQuote, object ConsecutiveDelimiter = null,
            object Tab = null, object Semicolon = null, object Comma = null, object Space = null, object Other = null,
            object OtherChar = null, object FieldInfo = null, object TextVisualLayout = null, object DecimalSeparator = null,
            object ThousandsSeparator = null, object TrailingMinusNumbers = null, object Local = null)
        {
            if (DataType != null && Convert.ToInt32(DataType) == (int)XlTextParsingType.xlFixedWidth)
                throw new NotSupportedException("Fixed-width text is not read by this stand-in.");
            // ConsecutiveDelimiter, DecimalSeparator and ThousandsSeparator are ignored, and
            // numbers are parsed in the current culture; Excel merges runs of separators when
            // ConsecutiveDelimiter is True and reads numbers with the separators given.
            var separators = new List<char>();
            if (IsTrue(Tab)) separators.Add('\t');
            if (IsTrue(Semicolon)) separators.Add(';');
            if (IsTrue(Comma)) separators.Add(',');
            if (IsTrue(Space)) separators.Add(' ');
            if (IsTrue(Other) && OtherChar != null && OtherChar.ToString().Length > 0) separators.Add(OtherChar.ToString()[0]);
            char? qualifier = TextQualifier == XlTextQualifier.xlTextQualifierDoubleQuote ? '"'
                : TextQualifier == XlTextQualifier.xlTextQualifierSingleQuote ? '\'' : (char?)null;
            var types = new Dictionary<int, int>();
            if (FieldInfo is IEnumerable)
                foreach (object pair in (IEnumerable)FieldInfo)
                {
                    var item = (IList)pair;
                    types[Convert.ToInt32(item[0])] = Convert.ToInt32(item[1]);
                }
            int startRow = StartRow == null ? 1 : Convert.ToInt32(StartRow);
            return Take(ReadText(Filename, startRow, separators.ToArray(), qualifier, types), Filename);
        }

        private static bool IsTrue(object flag)
        {
            return flag != null && Convert.ToBoolean(flag);
        }

        private static IWorkbook ReadText(string fileName, int startRow, char[] separators, char? qualifier, Dictionary<int, int> types)
        {
            var workbook = new HSSFWorkbook();
            ISheet sheet = workbook.CreateSheet(Path.GetFileNameWithoutExtension(fileName));
            string[] lines = File.ReadAllLines(fileName, Encoding.Default);
            for (int l = startRow - 1; l < lines.Length; l++)
            {
                IRow row = sheet.CreateRow(l - startRow + 1);
                int column = 0, source = 0;
                foreach (string field in Split(lines[l], separators, qualifier))
                {
                    source++;
                    int type;
                    if (types == null || !types.TryGetValue(source, out type))
                        type = (int)XlColumnDataType.xlGeneralFormat;
                    if (type == (int)XlColumnDataType.xlSkipColumn)
                        continue;
                    ICell cell = row.CreateCell(column++);
                    double number;
                    if (field.Length == 0)
                        cell.SetBlank();
                    else if (type != (int)XlColumnDataType.xlTextFormat && double.TryParse(field, NumberStyles.Number, CultureInfo.CurrentCulture, out number))
                        cell.SetCellValue(number);
                    else
                        cell.SetCellValue(field);
                }
            }
            return workbook;
        }

        private static IEnumerable<string> Split(string line, char[] separators, char? qualifier)
        {
            var field = new StringBuilder();
            bool quoted = false;
            for (int i = 0; i < line.Length; i++)
            {
                char c = line[i];
                if (qualifier.HasValue && c == qualifier.Value)
                {
                    if (quoted && i + 1 < line.Length && line[i + 1] == c)
                    {
                        field.Append(c);
                        i++;
                    }
                    else
                        quoted = !quoted;
                }
                else if (!quoted && Array.IndexOf(separators, c) >= 0)
                {
                    yield return field.ToString();
                    field.Clear();
                }
                else
                    field.Append(c);
            }
            yield return field.ToString();
        }
    }

    /// <summary>An open workbook.</summary>
    public class WorkbookClass
    {
        internal readonly ApplicationClass Application;
        internal readonly IWorkbook Book;
        private readonly Sheets worksheets;
        private string fileName;

        /// <summary>Styles pasted from other workbooks, by source workbook and style.</summary>
        internal readonly Dictionary<Tuple<IWorkbook, short>, ICellStyle> PastedStyles = new Dictionary<Tuple<IWorkbook, short>, ICellStyle>();

        internal WorkbookClass(ApplicationClass application, IWorkbook book, string fileName)
        {
            Application = application;
            Book = book;
            this.fileName = fileName;
            worksheets = new Sheets(this);
        }

        public Sheets Worksheets
        {
            get { return worksheets; }
        }

        /// <summary>Writes the workbook to the file as an Excel 97-2003 workbook, replacing it.</summary>
        public void SaveAs(object Filename = null, object FileFormat = null, object Password = null, object WriteResPassword = null,
            object ReadOnlyRecommended = null, object CreateBackup = null, XlSaveAsAccessMode AccessMode = XlSaveAsAccessMode.xlNoChange,
            object ConflictResolution = null, object AddToMru = null, object TextCodepage = null, object TextVisualLayout = null, object Local = null)
        {
            // FileFormat is ignored, so the file is always written as Excel 97-2003, even when it
            // is named .xlsx, and an existing file is replaced without asking; Excel writes the
            // format named and asks first unless DisplayAlerts is False.
            if (!(Book is HSSFWorkbook))
                throw new NotSupportedException("Only Excel 97-2003 workbooks are written by this stand-in.");
            fileName = Filename.ToString();
            using (var stream = new FileStream(fileName, FileMode.Create, FileAccess.Write))
                Book.Write(stream);
        }

        /// <summary>Closes the workbook, first saving it to its file when SaveChanges is True.</summary>
        public void Close(object SaveChanges = null, object Filename = null, object RouteWorkbook = null)
        {
            // When SaveChanges is omitted, changes are dropped here, whereas Excel asks whether to
            // save.
            if (SaveChanges != null && Convert.ToBoolean(SaveChanges))
                SaveAs(Filename ?? fileName);
            Application.Workbooks.Remove(this);
        }
    }

    /// <summary>The worksheets of a workbook, by position from 1 or by name.</summary>
    public class Sheets : IEnumerable
    {
        private readonly WorkbookClass workbook;
        private readonly List<Worksheet> sheets = new List<Worksheet>();

        internal Sheets(WorkbookClass workbook)
        {
            this.workbook = workbook;
            for (int i = 0; i < workbook.Book.NumberOfSheets; i++)
                sheets.Add(new Worksheet(workbook, workbook.Book.GetSheetAt(i)));
        }

        public int Count
        {
            get { return sheets.Count; }
        }

        public Worksheet this[object index]
        {
            get
            {
                string name = index as string;
                // Names are matched case-sensitively, and an unknown name gives null; Excel
                // ignores case and raises an error for a name that is not there.
                return name != null ? sheets.Find(s => s.Name == name) : sheets[Convert.ToInt32(index) - 1];
            }
        }

        public IEnumerator GetEnumerator()
        {
            return sheets.GetEnumerator();
        }
    }
}
