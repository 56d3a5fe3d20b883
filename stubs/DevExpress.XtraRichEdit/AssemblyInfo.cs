// Stand-in for DevExpress.XtraRichEdit: the Word automation stand-in (stubs/WordInterop) keeps its
// documents in this document model and works on it directly.
[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Microsoft.Office.Interop.Word")]
