// Stand-in for Word automation (Microsoft.Office.Interop.Word): the enumerations that the callers
// name. Where the callers pass plain numbers instead (alignments, line styles, move units), the
// members taking them say what each number means.
namespace Microsoft.Office.Interop.Word
{
    /// <summary>File format of Document.SaveAs.</summary>
    public enum WdSaveFormat
    {
        wdFormatDocument = 0,
        wdFormatRTF = 6,
        wdFormatDocumentDefault = 16
    }

    public enum WdOrientation
    {
        wdOrientPortrait = 0,
        wdOrientLandscape = 1
    }

    public enum WdBreakType
    {
        wdPageBreak,
        wdColumnBreak,
        wdSectionBreakNextPage
    }

    public enum WdLineSpacing
    {
        wdLineSpaceSingle,
        wdLineSpace1pt5,
        wdLineSpaceDouble,
        wdLineSpaceAtLeast,
        wdLineSpaceExactly,
        wdLineSpaceMultiple
    }

    /// <summary>Unit of a move; the callers pass 1 (a character, or a cell in a table) and 5 (a line, or a row) as numbers.</summary>
    public enum WdUnits
    {
        wdStory = 6
    }

    public enum WdUnderline
    {
        wdUnderlineNone = 0
    }

    /// <summary>Paragraph alignment; the callers pass 1 for centre and 2 for right as numbers.</summary>
    public enum WdParagraphAlignment
    {
        wdAlignParagraphLeft = 0
    }

    public enum WdBorderType
    {
        wdBorderTop = -1,
        wdBorderLeft = -2,
        wdBorderBottom = -3,
        wdBorderRight = -4,
        wdBorderHorizontal = -5,
        wdBorderVertical = -6
    }

    public enum WdTableFormat
    {
        wdTableFormatProfessional
    }

    /// <summary>Vertical alignment in a cell; the callers pass 1 (centre) also as a number.</summary>
    public enum WdCellVerticalAlignment
    {
        wdCellAlignVerticalCenter = 1
    }

    public enum WdRowAlignment
    {
        wdAlignRowLeft,
        wdAlignRowCenter,
        wdAlignRowRight
    }

    public enum WdAutoFitBehavior
    {
        wdAutoFitWindow
    }
}
