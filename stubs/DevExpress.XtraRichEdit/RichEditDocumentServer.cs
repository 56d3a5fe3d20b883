// Stand-in for DevExpress.XtraRichEdit: RichEditDocumentServer, the non-visual document server, and
// the choice of reader and writer for each file format. Rtf, OpenXml (.docx/.dotx), Html and
// PlainText are read and written; Doc is written as RTF, which word processors open under a .doc
// name, and read when the file holds RTF. Binary Word files, OpenDocument, WordML and Mht are refused.
using System;
using System.IO;
using System.Text;
using DevExpress.XtraRichEdit.API.Native;
using DevExpress.XtraRichEdit.Internal;

namespace DevExpress.XtraRichEdit
{
    public class RichEditDocumentServer
    {
        private Document document = new Document(false);

        public Document Document
        {
            get { return document; }
        }

        public void CreateNewDocument()
        {
            document = new Document(false);
        }

        public void LoadDocument(string fileName)
        {
            LoadDocument(fileName, DocumentFormat.Undefined);
        }

        public void LoadDocument(string fileName, DocumentFormat documentFormat)
        {
            document = DocumentIO.Load(fileName, documentFormat);
        }

        public void LoadDocumentTemplate(string fileName)
        {
            LoadDocument(fileName, DocumentFormat.Undefined);
        }

        public void LoadDocumentTemplate(string fileName, DocumentFormat documentFormat)
        {
            LoadDocument(fileName, documentFormat);
        }

        public void SaveDocument(string fileName, DocumentFormat documentFormat)
        {
            DocumentIO.Save(document, fileName, documentFormat);
        }
    }
}

namespace DevExpress.XtraRichEdit.Internal
{
    internal static class DocumentIO
    {
        /// <summary>RTF is read byte for byte; its own escapes carry the code page.</summary>
        private static readonly Encoding Latin1 = Encoding.GetEncoding(28591);

        internal static Document Load(string fileName, DocumentFormat format)
        {
            byte[] data = File.ReadAllBytes(fileName);
            if (format == DocumentFormat.Undefined) format = FormatOf(fileName, data);
            switch (format)
            {
                case DocumentFormat.Rtf:
                    return RtfReader.Read(Latin1.GetString(data));
                case DocumentFormat.Doc:
                    if (IsRtf(data)) return RtfReader.Read(Latin1.GetString(data));
                    // DevExpress reads binary Word files under this format, but here a .doc or
                    // .dot loads only when its bytes start with an RTF header; any other content
                    // throws.
                    throw new NotSupportedException("Binary Word documents cannot be read: " + fileName);
                case DocumentFormat.OpenXml:
                    return DocxReader.Read(fileName);
                case DocumentFormat.Html:
                    return HtmlReader.Read(DecodeText(data));
                case DocumentFormat.PlainText:
                    Document doc = new Document(false);
                    doc.InsertText(doc.Range.Start, DecodeText(data));
                    return doc;
                default:
                    throw new NotSupportedException("The " + format + " format is not supported.");
            }
        }

        internal static void Save(Document document, string fileName, DocumentFormat format)
        {
            if (format == DocumentFormat.Undefined) format = FormatOf(fileName, null);
            switch (format)
            {
                case DocumentFormat.Rtf:
                case DocumentFormat.Doc:
                    // For Doc this writes RTF text in ASCII under the given name, whereas
                    // DevExpress writes the binary Word format for DocumentFormat.Doc.
                    File.WriteAllText(fileName, RtfWriter.Write(document), Encoding.ASCII);
                    break;
                case DocumentFormat.OpenXml:
                    DocxWriter.Write(document, fileName);
                    break;
                case DocumentFormat.Html:
                    File.WriteAllText(fileName, HtmlWriter.Write(document), new UTF8Encoding(false));
                    break;
                case DocumentFormat.PlainText:
                    File.WriteAllText(fileName, document.Text, new UTF8Encoding(false));
                    break;
                default:
                    throw new NotSupportedException("The " + format + " format is not supported.");
            }
        }

        private static bool IsRtf(byte[] data)
        {
            return data.Length >= 5 && Encoding.ASCII.GetString(data, 0, 5) == "{\\rtf";
        }

        private static string DecodeText(byte[] data)
        {
            using (StreamReader r = new StreamReader(new MemoryStream(data), new UTF8Encoding(false), true))
                return r.ReadToEnd();
        }

        /// <summary>The format that the content (when given) or else the extension shows.</summary>
        private static DocumentFormat FormatOf(string fileName, byte[] data)
        {
            if (data != null && IsRtf(data)) return DocumentFormat.Rtf;
            if (data != null && data.Length > 2 && data[0] == 'P' && data[1] == 'K') return DocumentFormat.OpenXml;
            switch ((Path.GetExtension(fileName) ?? "").ToLowerInvariant())
            {
                case ".rtf":
                    return DocumentFormat.Rtf;
                case ".doc":
                case ".dot":
                    return DocumentFormat.Doc;
                case ".docx":
                case ".dotx":
                case ".docm":
                case ".dotm":
                    return DocumentFormat.OpenXml;
                case ".htm":
                case ".html":
                    return DocumentFormat.Html;
                case ".txt":
                    return DocumentFormat.PlainText;
                default:
                    return data != null ? DocumentFormat.PlainText : DocumentFormat.Rtf;
            }
        }
    }
}
