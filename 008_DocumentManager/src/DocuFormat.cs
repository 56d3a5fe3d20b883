namespace DocumentManager
{
    /// <summary>
    /// Document file formats, each handed on to the document server's format of the same name.
    /// DotX (a Word 2007 template) has no case of its own: it is loaded by its file extension.
    /// </summary>
    public enum DocuFormat
    {
        Undefined,
        PlainText,
        Rtf,
        Html,
        OpenXml,
        Mht,
        WordML,
        OpenDocument,
        Doc,
        DotX
    }
}
