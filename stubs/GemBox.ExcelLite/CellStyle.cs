// Stand-in for the outside spreadsheet library GemBox.ExcelLite: the cell style (CellStyle,
// ExcelFont, FillPattern, CellBorders) and its enums, only the members the code calls. Every
// change goes to the cell's NPOI style, shared with the cells that look the same.
using System;
using NPOI.SS.UserModel;
using NPOI.SS.Util;

namespace GemBox.ExcelLite
{
    [Flags]
    public enum MultipleBorders
    {
        None = 0,
        Top = 1,
        Bottom = 2,
        Left = 4,
        Right = 8
    }

    public enum LineStyle
    {
        None,
        Thin,
        Medium
    }

    public enum HorizontalAlignmentStyle
    {
        General,
        Left,
        Center,
        Right
    }

    public enum VerticalAlignmentStyle
    {
        Top,
        Center,
        Bottom
    }

    public enum UnderlineStyle
    {
        None,
        Single
    }

    /// <summary>The look of one cell.</summary>
    public class CellStyle
    {
        private readonly ExcelCell cell;

        internal CellStyle(ExcelCell cell)
        {
            this.cell = cell;
        }

        internal ICell Cell
        {
            get { return cell.Cell; }
        }

        internal ExcelFile File
        {
            get { return cell.File; }
        }

        internal void Set(string property, object value)
        {
            CellUtil.SetCellStyleProperty(Cell, property, value);
        }

        public ExcelFont Font
        {
            get { return new ExcelFont(this); }
        }

        public FillPattern FillPattern
        {
            get { return new FillPattern(this); }
        }

        public CellBorders Borders
        {
            get { return new CellBorders(this); }
        }

        public HorizontalAlignmentStyle HorizontalAlignment
        {
            get
            {
                switch (Cell.CellStyle.Alignment)
                {
                    case NPOI.SS.UserModel.HorizontalAlignment.Left: return HorizontalAlignmentStyle.Left;
                    case NPOI.SS.UserModel.HorizontalAlignment.Center: return HorizontalAlignmentStyle.Center;
                    case NPOI.SS.UserModel.HorizontalAlignment.Right: return HorizontalAlignmentStyle.Right;
                    default: return HorizontalAlignmentStyle.General;
                }
            }
            set
            {
                var alignment = value == HorizontalAlignmentStyle.Left ? NPOI.SS.UserModel.HorizontalAlignment.Left
                    : value == HorizontalAlignmentStyle.Center ? NPOI.SS.UserModel.HorizontalAlignment.Center
                    : value == HorizontalAlignmentStyle.Right ? NPOI.SS.UserModel.HorizontalAlignment.Right
                    : NPOI.SS.UserModel.HorizontalAlignment.General;
                Set(CellUtil.ALIGNMENT, alignment);
            }
        }

        public VerticalAlignmentStyle VerticalAlignment
        {
            get
            {
                switch (Cell.CellStyle.VerticalAlignment)
                {
                    case NPOI.SS.UserModel.VerticalAlignment.Top: return VerticalAlignmentStyle.Top;
                    case NPOI.SS.UserModel.VerticalAlignment.Center: return VerticalAlignmentStyle.Center;
                    default: return VerticalAlignmentStyle.Bottom;
                }
            }
            set
            {
                var alignment = value == VerticalAlignmentStyle.Top ? NPOI.SS.UserModel.VerticalAlignment.Top
                    : value == VerticalAlignmentStyle.Center ? NPOI.SS.UserModel.VerticalAlignment.Center
                    : NPOI.SS.UserModel.VerticalAlignment.Bottom;
                Set(CellUtil.VERTICAL_ALIGNMENT, alignment);
            }
        }

        public bool WrapText
        {
            get { return Cell.CellStyle.WrapText; }
            set { Set(CellUtil.WRAP_TEXT, value); }
        }

        /// <summary>Excel number format, such as "#,##0.00".</summary>
        public string NumberFormat
        {
            get { return Cell.CellStyle.GetDataFormatString(); }
            set { Set(CellUtil.DATA_FORMAT, File.Workbook.CreateDataFormat().GetFormat(value)); }
        }
    }

    /// <summary>The font of a cell. Size is in twentieths of a point, Weight 400 is normal and
    /// 700 bold.</summary>
    public class ExcelFont
    {
        public const int NormalWeight = 400;
        public const int BoldWeight = 700;

        private readonly CellStyle style;

        internal ExcelFont(CellStyle style)
        {
            this.style = style;
        }

        private IFont Current
        {
            get { return style.File.Workbook.GetFontAt(style.Cell.CellStyle.FontIndex); }
        }

        /// <summary>Gives the cell the font that is the current one with one change: the
        /// workbook's font of that look, or a new one.</summary>
        private void Change(Action<FontLook> change)
        {
            var look = new FontLook(Current);
            change(look);
            var workbook = style.File.Workbook;
            IFont font = workbook.FindFont(look.Weight, look.Color, look.Height, look.Name, look.Italic, look.Strikeout, look.TypeOffset, look.Underline);
            if (font == null)
            {
                font = workbook.CreateFont();
                font.Boldweight = look.Weight;
                font.Color = look.Color;
                font.FontHeight = look.Height;
                font.FontName = look.Name;
                font.IsItalic = look.Italic;
                font.IsStrikeout = look.Strikeout;
                font.TypeOffset = look.TypeOffset;
                font.Underline = look.Underline;
            }
            CellUtil.SetFont(style.Cell, font);
        }

        private class FontLook
        {
            public short Weight, Color, Height;
            public string Name;
            public bool Italic, Strikeout;
            public FontSuperScript TypeOffset;
            public FontUnderlineType Underline;

            public FontLook(IFont font)
            {
                Weight = font.Boldweight;
                Color = font.Color;
                Height = (short)font.FontHeight;
                Name = font.FontName;
                Italic = font.IsItalic;
                Strikeout = font.IsStrikeout;
                TypeOffset = font.TypeOffset;
                Underline = font.Underline;
            }
        }

        public string Name
        {
            get { return Current.FontName; }
            set { Change(f => f.Name = value); }
        }

        public int Size
        {
            get { return (int)Current.FontHeight; }
            set { Change(f => f.Height = (short)value); }
        }

        public int Weight
        {
            get { return Current.Boldweight; }
            set { Change(f => f.Weight = (short)value); }
        }

        public bool Italic
        {
            get { return Current.IsItalic; }
            set { Change(f => f.Italic = value); }
        }

        public bool Strikeout
        {
            get { return Current.IsStrikeout; }
            set { Change(f => f.Strikeout = value); }
        }

        public UnderlineStyle UnderlineStyle
        {
            get { return Current.Underline == FontUnderlineType.None ? UnderlineStyle.None : UnderlineStyle.Single; }
            set { Change(f => f.Underline = value == UnderlineStyle.Single ? FontUnderlineType.Single : FontUnderlineType.None); }
        }

        public System.Drawing.Color Color
        {
            get
            {
                var color = style.File.Workbook.GetCustomPalette().GetColor(Current.Color);
                if (color == null)
                    return System.Drawing.Color.Black;
                byte[] rgb = color.RGB;
                return System.Drawing.Color.FromArgb(rgb[0], rgb[1], rgb[2]);
            }
            set
            {
                short index = style.File.ColorIndex(value);
                Change(f => f.Color = index);
            }
        }
    }

    /// <summary>The background of a cell.</summary>
    public class FillPattern
    {
        private readonly CellStyle style;

        internal FillPattern(CellStyle style)
        {
            this.style = style;
        }

        /// <summary>Fills the cell with one colour.</summary>
        public void SetSolid(System.Drawing.Color fillColor)
        {
            style.Set(CellUtil.FILL_FOREGROUND_COLOR, style.File.ColorIndex(fillColor));
            style.Set(CellUtil.FILL_PATTERN, NPOI.SS.UserModel.FillPattern.SolidForeground);
        }
    }

    /// <summary>The borders of a cell.</summary>
    public class CellBorders
    {
        private readonly CellStyle style;

        internal CellBorders(CellStyle style)
        {
            this.style = style;
        }

        /// <summary>Draws the given sides of the cell with one colour and line.</summary>
        public void SetBorders(MultipleBorders multipleBorders, System.Drawing.Color lineColor, LineStyle lineStyle)
        {
            short color = style.File.ColorIndex(lineColor);
            // Only Thin and Medium draw a line in this stub. GemBox's LineStyle has further kinds,
            // such as Thick, Dashed and Double, which would give no line here.
            BorderStyle line = lineStyle == LineStyle.Thin ? BorderStyle.Thin : lineStyle == LineStyle.Medium ? BorderStyle.Medium : BorderStyle.None;
            if ((multipleBorders & MultipleBorders.Top) != 0)
                Side(CellUtil.BORDER_TOP, CellUtil.TOP_BORDER_COLOR, line, color);
            if ((multipleBorders & MultipleBorders.Bottom) != 0)
                Side(CellUtil.BORDER_BOTTOM, CellUtil.BOTTOM_BORDER_COLOR, line, color);
            if ((multipleBorders & MultipleBorders.Left) != 0)
                Side(CellUtil.BORDER_LEFT, CellUtil.LEFT_BORDER_COLOR, line, color);
            if ((multipleBorders & MultipleBorders.Right) != 0)
                Side(CellUtil.BORDER_RIGHT, CellUtil.RIGHT_BORDER_COLOR, line, color);
        }

        private void Side(string border, string borderColor, BorderStyle line, short color)
        {
            style.Set(border, line);
            style.Set(borderColor, color);
        }
    }
}
