// Stand-in for DevExpress.XtraRichEdit: the document model behind Document. A document is a list of
// sections; a section holds paragraphs and tables; a table holds rows of cells, each cell holding
// paragraphs; a paragraph holds runs of text that share one character format.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Text;
using DevExpress.XtraRichEdit.Utils;

namespace DevExpress.XtraRichEdit.API.Native
{
    /// <summary>A paragraph or a table: the blocks that sections and cells hold.</summary>
    internal interface IBlock
    {
    }

    internal sealed class CharFormat
    {
        public string FontName = "Calibri";
        public float FontSize = 11f;
        public bool Bold;
        public bool Italic;
        public UnderlineType Underline;
        /// <summary>Empty means automatic (black).</summary>
        public Color ForeColor = Color.Empty;

        public CharFormat Clone()
        {
            return (CharFormat)MemberwiseClone();
        }

        public bool SameAs(CharFormat o)
        {
            return FontName == o.FontName && FontSize == o.FontSize && Bold == o.Bold && Italic == o.Italic
                && Underline == o.Underline && ForeColor.ToArgb() == o.ForeColor.ToArgb() && ForeColor.IsEmpty == o.ForeColor.IsEmpty;
        }
    }

    internal sealed class ParaFormat
    {
        public ParagraphAlignment Alignment;
        public float SpacingBefore;
        public float SpacingAfter;
        public ParagraphLineSpacing LineSpacingType;
        public float LineSpacing;
        public float LeftIndent;
        public float RightIndent;
        public float FirstLineIndent;

        public ParaFormat Clone()
        {
            return (ParaFormat)MemberwiseClone();
        }
    }

    /// <summary>Text in one character format. An image is a run of the single character U+FFFC.</summary>
    internal sealed class Run
    {
        public const char ImageChar = '\uFFFC';
        public string Text;
        public CharFormat Format;
        public DocumentImage Image;

        public Run(string text, CharFormat format)
        {
            Text = text;
            Format = format;
        }

        public Run Clone()
        {
            Run r = new Run(Text, Format.Clone());
            r.Image = Image;
            return r;
        }
    }

    /// <summary>An inline picture, kept as PNG or JPEG bytes with its size in document units.</summary>
    public class DocumentImage
    {
        internal readonly byte[] Data;
        internal readonly string ContentType;
        internal float WidthDocs;
        internal float HeightDocs;

        internal DocumentImage(byte[] data, string contentType, float widthDocs, float heightDocs)
        {
            Data = data;
            ContentType = contentType;
            WidthDocs = widthDocs;
            HeightDocs = heightDocs;
        }

        internal static DocumentImage FromImage(Image image)
        {
            using (MemoryStream ms = new MemoryStream())
            {
                image.Save(ms, System.Drawing.Imaging.ImageFormat.Png);
                float dpiX = image.HorizontalResolution > 0 ? image.HorizontalResolution : 96f;
                float dpiY = image.VerticalResolution > 0 ? image.VerticalResolution : 96f;
                return new DocumentImage(ms.ToArray(), "image/png", image.Width * 300f / dpiX, image.Height * 300f / dpiY);
            }
        }

        public Image Image
        {
            get { return System.Drawing.Image.FromStream(new MemoryStream(Data)); }
        }

        public SizeF Size
        {
            get { return new SizeF(WidthDocs, HeightDocs); }
        }
    }

    public class DocumentImageCollection : IEnumerable<DocumentImage>
    {
        private readonly List<DocumentImage> items;

        internal DocumentImageCollection(List<DocumentImage> items)
        {
            this.items = items;
        }

        public int Count
        {
            get { return items.Count; }
        }

        public DocumentImage this[int index]
        {
            get { return items[index]; }
        }

        public IEnumerator<DocumentImage> GetEnumerator()
        {
            return items.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return items.GetEnumerator();
        }
    }

    public class Paragraph : IBlock
    {
        internal List<Run> Runs = new List<Run>();
        internal ParaFormat Format;
        /// <summary>Character format of the paragraph mark: the format of text typed into an empty paragraph.</summary>
        internal CharFormat MarkFormat;

        internal Paragraph(ParaFormat format, CharFormat markFormat)
        {
            Format = format;
            MarkFormat = markFormat;
        }

        /// <summary>
        /// Paragraph exposes only alignment, spacing and line spacing in this stub. DevExpress
        /// Paragraph also has public LeftIndent, RightIndent and FirstLineIndent properties, which
        /// this stub keeps internal in ParaFormat.
        /// </summary>
        public ParagraphAlignment Alignment
        {
            get { return Format.Alignment; }
            set { Format.Alignment = value; }
        }

        public float SpacingBefore
        {
            get { return Format.SpacingBefore; }
            set { Format.SpacingBefore = value; }
        }

        public float SpacingAfter
        {
            get { return Format.SpacingAfter; }
            set { Format.SpacingAfter = value; }
        }

        public ParagraphLineSpacing LineSpacingType
        {
            get { return Format.LineSpacingType; }
            set { Format.LineSpacingType = value; }
        }

        /// <summary>A multiplier for Multiple, a height in document units for Exactly and AtLeast.</summary>
        public float LineSpacing
        {
            get { return Format.LineSpacing; }
            set { Format.LineSpacing = value; }
        }

        internal int Length
        {
            get
            {
                int n = 0;
                foreach (Run r in Runs) n += r.Text.Length;
                return n;
            }
        }

        internal string Text
        {
            get
            {
                StringBuilder sb = new StringBuilder();
                foreach (Run r in Runs) sb.Append(r.Text);
                return sb.ToString();
            }
        }

        /// <summary>Splits the run that crosses offset, and returns the index of the first run at or after it.</summary>
        internal int SplitRunsAt(int offset)
        {
            int pos = 0;
            for (int i = 0; i < Runs.Count; i++)
            {
                Run r = Runs[i];
                if (offset == pos) return i;
                if (offset < pos + r.Text.Length)
                {
                    Run tail = r.Clone();
                    tail.Text = r.Text.Substring(offset - pos);
                    r.Text = r.Text.Substring(0, offset - pos);
                    Runs.Insert(i + 1, tail);
                    return i + 1;
                }
                pos += r.Text.Length;
            }
            return Runs.Count;
        }

        /// <summary>Cuts the paragraph at offset: this keeps the text before, the returned paragraph gets the rest and the same formats.</summary>
        internal Paragraph SplitAt(int offset)
        {
            int i = SplitRunsAt(offset);
            Paragraph tail = new Paragraph(Format.Clone(), MarkFormat.Clone());
            tail.Runs.AddRange(Runs.Skip(i));
            Runs.RemoveRange(i, Runs.Count - i);
            return tail;
        }

        internal void InsertRuns(int offset, IEnumerable<Run> runs)
        {
            int i = SplitRunsAt(offset);
            Runs.InsertRange(i, runs.Select(r => r.Clone()));
            Normalize();
        }

        internal void Delete(int from, int to)
        {
            int a = SplitRunsAt(from);
            int b = SplitRunsAt(to);
            Runs.RemoveRange(a, b - a);
            Normalize();
        }

        internal string GetText(int from, int to)
        {
            string t = Text;
            from = Math.Max(0, Math.Min(from, t.Length));
            to = Math.Max(from, Math.Min(to, t.Length));
            return t.Substring(from, to - from);
        }

        /// <summary>The runs that lie within [from, to), split at both ends.</summary>
        internal List<Run> RunsIn(int from, int to)
        {
            int a = SplitRunsAt(from);
            int b = SplitRunsAt(to);
            return Runs.GetRange(a, b - a);
        }

        /// <summary>The format of the text at offset: the character before it, else the first run, else the paragraph mark.</summary>
        internal CharFormat FormatAt(int offset)
        {
            int pos = 0;
            foreach (Run r in Runs)
            {
                if (offset > pos && offset <= pos + r.Text.Length) return r.Format;
                pos += r.Text.Length;
            }
            return Runs.Count > 0 ? Runs[0].Format : MarkFormat;
        }

        /// <summary>Drops empty runs and joins neighbours of the same format.</summary>
        internal void Normalize()
        {
            for (int i = Runs.Count - 1; i >= 0; i--)
            {
                if (Runs[i].Text.Length == 0)
                {
                    Runs.RemoveAt(i);
                }
                else if (i + 1 < Runs.Count && Runs[i].Image == null && Runs[i + 1].Image == null && Runs[i].Format.SameAs(Runs[i + 1].Format))
                {
                    Runs[i].Text += Runs[i + 1].Text;
                    Runs.RemoveAt(i + 1);
                }
            }
        }
    }

    public class ParagraphCollection : IEnumerable<Paragraph>
    {
        private readonly List<Paragraph> items;

        internal ParagraphCollection(List<Paragraph> items)
        {
            this.items = items;
        }

        public int Count
        {
            get { return items.Count; }
        }

        public Paragraph this[int index]
        {
            get { return items[index]; }
        }

        public IEnumerator<Paragraph> GetEnumerator()
        {
            return items.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return items.GetEnumerator();
        }
    }

    public class Section
    {
        internal Document Doc;
        internal List<IBlock> Blocks = new List<IBlock>();
        private readonly SectionPage page = new SectionPage();
        private readonly SectionMargins margins = new SectionMargins();
        private readonly SectionColumns columns;

        internal Section(Document doc)
        {
            Doc = doc;
            columns = new SectionColumns(this);
        }

        public SectionPage Page
        {
            get { return page; }
        }

        public SectionMargins Margins
        {
            get { return margins; }
        }

        public SectionColumns Columns
        {
            get { return columns; }
        }

        /// <summary>Every paragraph of the section in document order, those in table cells included.</summary>
        public ParagraphCollection Paragraphs
        {
            get { return new ParagraphCollection(Document.ParagraphsOf(Blocks).ToList()); }
        }

        /// <summary>Width between the margins, in document units.</summary>
        internal float TextWidth
        {
            get { return page.Width - margins.Left - margins.Right; }
        }

        /// <summary>A new empty section with the same page, margins and columns.</summary>
        internal Section CloneSettings(Document doc)
        {
            Section s = new Section(doc);
            s.page.PaperWidth = page.PaperWidth;
            s.page.PaperHeight = page.PaperHeight;
            s.page.Landscape = page.Landscape;
            s.margins.Left = margins.Left;
            s.margins.Right = margins.Right;
            s.margins.Top = margins.Top;
            s.margins.Bottom = margins.Bottom;
            s.columns.Count = columns.Count;
            s.columns.Spacing = columns.Spacing;
            return s;
        }
    }

    /// <summary>Page size; PaperWidth and PaperHeight are the portrait sides, Width and Height follow the orientation.</summary>
    public class SectionPage
    {
        // A4 in document units.
        internal float PaperWidth = 2480.3f;
        internal float PaperHeight = 3507.9f;

        public bool Landscape { get; set; }

        /// <summary>
        /// In this stub, Width and Height are read-only and swap PaperWidth and PaperHeight
        /// according to Landscape. In DevExpress SectionPage, Width and Height can also be set.
        /// </summary>
        public float Width
        {
            get { return Landscape ? PaperHeight : PaperWidth; }
        }

        public float Height
        {
            get { return Landscape ? PaperWidth : PaperHeight; }
        }
    }

    public class SectionMargins
    {
        public SectionMargins()
        {
            // 2.5 cm on every side.
            Left = Right = Top = Bottom = 295.28f;
        }

        public float Left { get; set; }
        public float Right { get; set; }
        public float Top { get; set; }
        public float Bottom { get; set; }
    }

    public class SectionColumn
    {
        public float Width { get; set; }
        public float Spacing { get; set; }
    }

    public class SectionColumnCollection : List<SectionColumn>
    {
    }

    public class SectionColumns
    {
        private readonly Section owner;
        internal int Count = 1;
        internal float Spacing;

        internal SectionColumns(Section owner)
        {
            this.owner = owner;
        }

        /// <summary>count columns of equal width with spacing (document units) between them.</summary>
        public SectionColumnCollection CreateUniformColumns(SectionPage page, float spacing, int count)
        {
            SectionColumnCollection cols = new SectionColumnCollection();
            float width = (page.Width - owner.Margins.Left - owner.Margins.Right - spacing * (count - 1)) / count;
            for (int i = 0; i < count; i++)
                cols.Add(new SectionColumn { Width = width, Spacing = i < count - 1 ? spacing : 0f });
            return cols;
        }

        public void SetColumns(SectionColumnCollection columns)
        {
            // This stub drops the width of each column and keeps only the column count and the
            // spacing of the first column. An empty collection gives one column. DevExpress
            // SectionColumns.SetColumns applies the width and spacing of each column.
            Count = Math.Max(1, columns.Count);
            Spacing = columns.Count > 1 ? columns[0].Spacing : 0f;
        }
    }

    public class SectionCollection : IEnumerable<Section>
    {
        private readonly List<Section> items;

        internal SectionCollection(List<Section> items)
        {
            this.items = items;
        }

        public int Count
        {
            get { return items.Count; }
        }

        public Section this[int index]
        {
            get { return items[index]; }
        }

        public IEnumerator<Section> GetEnumerator()
        {
            return items.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return items.GetEnumerator();
        }
    }

    /// <summary>Character formatting of a range: a value read is null where the range mixes values;
    /// values set are applied by Document.EndUpdateCharacters.</summary>
    public class CharacterProperties
    {
        internal readonly DocumentRange Range;
        internal readonly List<Action<CharFormat>> Changes = new List<Action<CharFormat>>();
        private string fontName;
        private float? fontSize;
        private bool? bold;
        private bool? italic;
        private UnderlineType? underline;
        private Color? foreColor;

        internal CharacterProperties(DocumentRange range, List<CharFormat> formats)
        {
            Range = range;
            fontName = Uniform(formats, f => f.FontName);
            fontSize = UniformValue(formats, f => f.FontSize);
            bold = UniformValue(formats, f => f.Bold);
            italic = UniformValue(formats, f => f.Italic);
            underline = UniformValue(formats, f => f.Underline);
            foreColor = UniformValue(formats, f => f.ForeColor.IsEmpty ? Color.Black : f.ForeColor);
        }

        private static T Uniform<T>(List<CharFormat> formats, Func<CharFormat, T> get) where T : class
        {
            if (formats.Count == 0) return null;
            T v = get(formats[0]);
            return formats.All(f => Equals(get(f), v)) ? v : null;
        }

        private static T? UniformValue<T>(List<CharFormat> formats, Func<CharFormat, T> get) where T : struct
        {
            if (formats.Count == 0) return null;
            T v = get(formats[0]);
            return formats.All(f => Equals(get(f), v)) ? v : (T?)null;
        }

        /// <summary>
        /// This stub covers only font name, size, bold, italic, underline and fore color.
        /// DevExpress CharacterProperties also has other properties, such as Strikeout, BackColor,
        /// Subscript and Superscript, that this stub does not imitate.
        /// </summary>
        public string FontName
        {
            get { return fontName; }
            set { fontName = value; if (value != null) Changes.Add(f => f.FontName = value); }
        }

        public float? FontSize
        {
            get { return fontSize; }
            set { fontSize = value; if (value != null) Changes.Add(f => f.FontSize = value.Value); }
        }

        public bool? Bold
        {
            get { return bold; }
            set { bold = value; if (value != null) Changes.Add(f => f.Bold = value.Value); }
        }

        public bool? Italic
        {
            get { return italic; }
            set { italic = value; if (value != null) Changes.Add(f => f.Italic = value.Value); }
        }

        public UnderlineType? Underline
        {
            get { return underline; }
            set { underline = value; if (value != null) Changes.Add(f => f.Underline = value.Value); }
        }

        public Color? ForeColor
        {
            get { return foreColor; }
            set { foreColor = value; if (value != null) Changes.Add(f => f.ForeColor = value.Value); }
        }
    }

    /// <summary>Paragraph formatting of a range, read and written like CharacterProperties.</summary>
    public class ParagraphProperties
    {
        internal readonly DocumentRange Range;
        internal readonly List<Action<ParaFormat>> Changes = new List<Action<ParaFormat>>();
        private ParagraphAlignment? alignment;

        internal ParagraphProperties(DocumentRange range, List<ParaFormat> formats)
        {
            Range = range;
            if (formats.Count > 0 && formats.All(f => f.Alignment == formats[0].Alignment))
                alignment = formats[0].Alignment;
        }

        /// <summary>
        /// Alignment is the only property this stub exposes. DevExpress ParagraphProperties also
        /// offers indents, spacing before and after, and line spacing type and value.
        /// </summary>
        public ParagraphAlignment? Alignment
        {
            get { return alignment; }
            set { alignment = value; if (value != null) Changes.Add(f => f.Alignment = value.Value); }
        }
    }
}
