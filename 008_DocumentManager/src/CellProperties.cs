/*
 * Holds one cell's look in four plain read-write properties with no checks, so an unset colour
 * stays Color.Empty and an unset Font stays null.
 */
using System.Drawing;

namespace DocumentManager
{
    /// <summary>
    /// Look of one table cell: background, text colour, font and alignment.
    /// </summary>
    public class CellProperties
    {
        private Color _backColor;
        public Color BackColor
        {
            get { return _backColor; }
            set { _backColor = value; }
        }

        private Color _foreColor;
        public Color ForeColor
        {
            get { return _foreColor; }
            set { _foreColor = value; }
        }

        /// <summary>
        /// The setter stores the given Font reference as it is; no copy is made.
        /// </summary>
        private Font _font;
        public Font Font
        {
            get { return _font; }
            set { _font = value; }
        }

        /// <summary>
        /// Each member is defined as the matching ParagraphAlignment value, so it casts straight
        /// onto the document server's paragraph alignment.
        /// </summary>
        private Alignment _alignment;
        public Alignment Alignment
        {
            get { return _alignment; }
            set { _alignment = value; }
        }
    }
}
