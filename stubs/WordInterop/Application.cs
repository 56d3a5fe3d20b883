// Stand-in for Word automation (Microsoft.Office.Interop.Word): the application object. Under Mono
// there is no COM; Microsoft.VisualBasic's CreateObject("Word.Application") makes the class of the
// program's folder whose ProgId is that name, i.e. this one. GetObject(, "Word.Application") finds
// no running instance, as when Word is not running. The documents live in the document model of
// the DevExpress.XtraRichEdit stand-in and are saved as real .docx, .rtf and .doc (RTF) files.
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using DevExpress.XtraRichEdit;
using DevExpress.XtraRichEdit.Internal;
using RE = DevExpress.XtraRichEdit.API.Native;

namespace Microsoft.Office.Interop.Word
{
    /// <summary>The class that Word.Application names.</summary>
    [ProgId("Word.Application")]
    public class ApplicationClass
    {
        internal Document Active;
        private readonly Documents documents;
        private readonly Selection selection;
        private readonly Options options = new Options();

        public ApplicationClass()
        {
            documents = new Documents(this);
            selection = new Selection(this);
            DefaultTableSeparator = "-";
        }

        public ApplicationClass Application
        {
            get { return this; }
        }

        /// <summary>The version this stand-in plays: 15, the newest major number the callers know (they write
        /// .docx files from 12 on).</summary>
        public string Version
        {
            get { return "15.0"; }
        }

        /// <summary>Held only: the stand-in has no window to show.</summary>
        public bool Visible { get; set; }

        public Documents Documents
        {
            get { return documents; }
        }

        public Document ActiveDocument
        {
            get
            {
                if (Active == null) throw new COMException("No document is open.");
                return Active;
            }
        }

        public Window ActiveWindow
        {
            get { return new Window(ActiveDocument); }
        }

        /// <summary>The insertion point or selection of the active document.</summary>
        public Selection Selection
        {
            get { return selection; }
        }

        public Options Options
        {
            get { return options; }
        }

        /// <summary>The separator that ConvertToTable uses when it is given none.</summary>
        public string DefaultTableSeparator { get; set; }

        public float CentimetersToPoints(float Centimeters)
        {
            return Centimeters * 72f / 2.54f;
        }

        public float PointsToCentimeters(float Points)
        {
            return Points * 2.54f / 72f;
        }

        /// <summary>A line is 12 points.</summary>
        public float LinesToPoints(float Lines)
        {
            return Lines * 12f;
        }

        /// <summary>Closes every document without saving it.</summary>
        public void Quit()
        {
            foreach (Document d in documents.List.ToList())
                d.Close();
        }
    }

    public class Documents : IEnumerable<Document>
    {
        private readonly ApplicationClass app;
        internal readonly List<Document> List = new List<Document>();

        internal Documents(ApplicationClass app)
        {
            this.app = app;
        }

        public int Count
        {
            get { return List.Count; }
        }

        /// <summary>A new, unnamed document holding the content and page setup of Template (a file), or empty.
        /// NewTemplate only decides what kind of file the document would be; it is not used.</summary>
        public Document Add(object Template = null, object NewTemplate = null)
        {
            string template = Document.Given(Template) ? System.Convert.ToString(Template) : "";
            RE.Document model = template.Length > 0 ? DocumentIO.Load(template, DocumentFormat.Undefined) : new RE.Document(false);
            return Opened(new Document(app, model, null));
        }

        /// <summary>Opens a file (RTF, .docx/.dotx, or a .doc holding RTF); the other arguments the callers pass are all Missing.</summary>
        public Document Open(object FileName, params object[] Options)
        {
            string name = System.Convert.ToString(FileName);
            return Opened(new Document(app, DocumentIO.Load(name, DocumentFormat.Undefined), name));
        }

        private Document Opened(Document d)
        {
            List.Add(d);
            app.Active = d;
            return d;
        }

        internal void Remove(Document d)
        {
            List.Remove(d);
            if (app.Active == d) app.Active = List.Count > 0 ? List[List.Count - 1] : null;
        }

        public IEnumerator<Document> GetEnumerator()
        {
            return List.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return List.GetEnumerator();
        }
    }

    /// <summary>The window of a document: closing it closes the document without saving.</summary>
    public class Window
    {
        private readonly Document document;

        internal Window(Document document)
        {
            this.document = document;
        }

        public void Close()
        {
            document.Close();
        }
    }

    public class Options
    {
        /// <summary>Held only: the unit the user interface shows measurements in.</summary>
        public int MeasurementUnit { get; set; }
    }
}
