// Stand-in for the report engine of Crystal Reports (CrystalDecisions.CrystalReports.Engine).
// The real engine and its report format cannot be had, so this stand-in defines its own plain
// report file, a plain text file: lines starting with '#' are comments, every other line is page
// layout in which {FIELD} or {FIELD:format} is replaced by that field (column or property) of a
// record of the data source, or else by the report parameter of that name; the layout is filled
// in once per record, one page per record.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Printing;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;

namespace CrystalDecisions.CrystalReports.Engine
{
    public class ReportDocument
    {
        private static readonly Regex FieldPattern = new Regex(@"\{(\w+)(?::([^}]*))?\}");
        private string[] layout;
        private object dataSource;
        private List<string> pages;
        internal readonly Dictionary<string, object> parameters = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);

        /// <summary>Reads the report file; lines starting with '#' are comments.</summary>
        public void Load(string filename)
        {
            layout = File.ReadAllLines(filename).Where(l => !l.StartsWith("#")).ToArray();
            pages = null;
        }

        /// <summary>Reads a report from a stream (a report a program carries inside it, see ReportClass).</summary>
        internal void Load(Stream stream)
        {
            using (StreamReader reader = new StreamReader(stream))
                layout = reader.ReadToEnd().Split(new[] { "\r\n", "\n" }, StringSplitOptions.None).Where(l => !l.StartsWith("#")).ToArray();
            pages = null;
        }

        /// <summary>Any list a WinForms binding takes: a BindingSource, an IList, a DataTable, a DataSet's first table.</summary>
        public void SetDataSource(object dataSource)
        {
            this.dataSource = dataSource;
            pages = null;
        }

        /// <summary>Sets a report parameter; a {NAME} that is no field of the data source shows it.</summary>
        public void SetParameterValue(string name, object val)
        {
            parameters[name] = val;
            pages = null;
        }

        /// <summary>Drops the pages rendered so far; the next use reads the data source again.</summary>
        public void Refresh()
        {
            pages = null;
        }

        public void PrintToPrinter(int nCopies, bool collated, int startPageN, int endPageN)
        {
            List<string> lPages = Render();
            using (PrintDocument doc = new PrintDocument())
            using (Font font = new Font(FontFamily.GenericMonospace, 9F))
            {
                doc.PrinterSettings.Copies = (short)nCopies;
                doc.PrinterSettings.Collate = collated;
                int first = startPageN, last = endPageN;
                if (startPageN == 0 && endPageN == 0) { first = 1; last = lPages.Count; }
                int current = first;
                doc.PrintPage += (s, e) =>
                {
                    e.Graphics.DrawString(lPages[current - 1], font, Brushes.Black, e.MarginBounds.Location);
                    current++;
                    e.HasMorePages = current <= Math.Min(last, lPages.Count);
                    if (!e.HasMorePages) current = first;
                };
                doc.Print();
            }
        }

        /// <summary>The report's pages as text: the layout filled in once per record.</summary>
        internal List<string> Render()
        {
            if (pages != null) return pages;
            if (layout == null) throw new InvalidOperationException("No report loaded.");
            object source = dataSource is System.Data.DataSet ds && ds.Tables.Count > 0 ? ds.Tables[0] : dataSource;
            IEnumerable records = source == null ? new object[] { null } : (IEnumerable)ListBindingHelper.GetList(source);
            PropertyDescriptorCollection fields = source == null ? PropertyDescriptorCollection.Empty : ListBindingHelper.GetListItemProperties(source);
            pages = new List<string>();
            foreach (object record in records)
            {
                pages.Add(string.Join("\r\n", layout.Select(line => FieldPattern.Replace(line, m =>
                {
                    PropertyDescriptor field = fields.Find(m.Groups[1].Value, true);
                    object value = field == null || record == null ? null : field.GetValue(record);
                    if (field == null) parameters.TryGetValue(m.Groups[1].Value, out value);
                    if (value == null || value == DBNull.Value) return "";
                    return m.Groups[2].Success && value is IFormattable f ? f.ToString(m.Groups[2].Value, null) : value.ToString();
                }))));
            }
            return pages;
        }
    }
}
