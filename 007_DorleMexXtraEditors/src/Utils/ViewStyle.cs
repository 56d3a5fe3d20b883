using System;
using System.Drawing;
using System.ComponentModel;

namespace DorleMex.Utils {
	/// <summary>
	/// Which members of a style are in use. The values are the ones the designers store: 1023 is
	/// every option, 187 is StyleEnabled, back and fore colour, focus frame, font and image.
	/// </summary>
	[Flags]
	public enum StyleOptions {
		StyleEnabled = 1, UseBackColor = 2, UseDrawEndEllipsis = 4, UseDrawFocusRect = 8, UseFont = 16,
		UseForeColor = 32, UseHorzAlignment = 64, UseImage = 128, UseVertAlignment = 256, UseWordWrap = 512
	}
	public enum HorzAlignment { Default, Near, Center, Far }
	public enum VertAlignment { Default, Top, Center, Bottom }
	/// <summary>
	/// Whether the buttons and check marks of an editor are drawn as native controls. Default and
	/// Enabled draw them natively; Disabled draws the suite's flat look.
	/// </summary>
	public enum XPThemeSupport { Default, Disabled, Enabled }

	/// <summary>
	/// Colours, font, alignment and string format of an editor or a popup, with the brushes and the
	/// text drawing that the painters use. Every change raises Changed.
	/// </summary>
	public class AppearanceObject {
		Font font;
		Color backColor, foreColor;
		Image image;
		HorzAlignment hAlignment = HorzAlignment.Default;
		VertAlignment vAlignment = VertAlignment.Default;
		StyleOptions options = (StyleOptions)1023;
		bool drawEndEllipsis = true, drawFocusRect, wordWrap;
		StringFormat strFormat;
		SolidBrush backBrush, foreBrush;
		public event EventHandler Changed;

		public AppearanceObject() {
			font = Control_DefaultFont;
			backColor = SystemColors.Window;
			foreColor = SystemColors.WindowText;
			strFormat = new StringFormat();
			strFormat.LineAlignment = StringAlignment.Center;
			strFormat.FormatFlags |= StringFormatFlags.NoWrap;
			strFormat.Trimming = StringTrimming.EllipsisCharacter;
			strFormat.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.None;
		}
		static Font Control_DefaultFont { get { return System.Windows.Forms.Control.DefaultFont; } }
		protected void OnChanged() {
			if(Changed != null) Changed(this, EventArgs.Empty);
		}
		public Font Font {
			get { return font; }
			set {
				if(value == null) value = Control_DefaultFont;
				if(font == value) return;
				font = value; OnChanged();
			}
		}
		public Color BackColor {
			get { return backColor; }
			set {
				if(backColor == value) return;
				backColor = value; backBrush = null; OnChanged();
			}
		}
		public Color ForeColor {
			get { return foreColor; }
			set {
				if(foreColor == value) return;
				foreColor = value; foreBrush = null; OnChanged();
			}
		}
		public Image Image {
			get { return image; }
			set { if(image == value) return; image = value; OnChanged(); }
		}
		public StyleOptions Options {
			get { return options; }
			set { if(options == value) return; options = value; OnChanged(); }
		}
		/// <summary>
		/// Near, Center and Far also set the alignment of StrFormat; Default leaves it as the
		/// editor set it.
		/// </summary>
		public HorzAlignment HAlignment {
			get { return hAlignment; }
			set {
				if(hAlignment == value) return;
				hAlignment = value;
				switch(value) {
					case HorzAlignment.Near: strFormat.Alignment = StringAlignment.Near; break;
					case HorzAlignment.Center: strFormat.Alignment = StringAlignment.Center; break;
					case HorzAlignment.Far: strFormat.Alignment = StringAlignment.Far; break;
				}
				OnChanged();
			}
		}
		public VertAlignment VAlignment {
			get { return vAlignment; }
			set {
				if(vAlignment == value) return;
				vAlignment = value;
				switch(value) {
					case VertAlignment.Top: strFormat.LineAlignment = StringAlignment.Near; break;
					case VertAlignment.Bottom: strFormat.LineAlignment = StringAlignment.Far; break;
					default: strFormat.LineAlignment = StringAlignment.Center; break;
				}
				OnChanged();
			}
		}
		public bool DrawEndEllipsis {
			get { return drawEndEllipsis; }
			set {
				if(drawEndEllipsis == value) return;
				drawEndEllipsis = value;
				strFormat.Trimming = value ? StringTrimming.EllipsisCharacter : StringTrimming.Character;
				OnChanged();
			}
		}
		public bool DrawFocusRect {
			get { return drawFocusRect; }
			set { if(drawFocusRect == value) return; drawFocusRect = value; OnChanged(); }
		}
		public bool WordWrap {
			get { return wordWrap; }
			set {
				if(wordWrap == value) return;
				wordWrap = value;
				if(value) strFormat.FormatFlags &= ~StringFormatFlags.NoWrap;
				else strFormat.FormatFlags |= StringFormatFlags.NoWrap;
				OnChanged();
			}
		}
		[Browsable(false)]
		public StringFormat StrFormat { get { return strFormat; } }
		[Browsable(false)]
		public Brush BackBrush {
			get {
				if(backBrush == null) backBrush = new SolidBrush(BackColor);
				return backBrush;
			}
		}
		[Browsable(false)]
		public Brush ForeBrush {
			get {
				if(foreBrush == null) foreBrush = new SolidBrush(ForeColor);
				return foreBrush;
			}
		}
		public virtual void CreateResources() {
			if(backBrush == null) backBrush = new SolidBrush(BackColor);
			if(foreBrush == null) foreBrush = new SolidBrush(ForeColor);
		}
		/// <summary>
		/// The brushes are rebuilt on the next use, so colours changed meanwhile take effect.
		/// </summary>
		public virtual void ReleaseResources() {
			backBrush = null;
			foreBrush = null;
		}
		/// <summary>
		/// Width 0 measures the text on one line.
		/// </summary>
		public SizeF CalcTextSize(Graphics g, string s, int width) {
			if(s == null) s = "";
			if(s.Length == 0) s = " ";
			if(width > 0) return g.MeasureString(s, Font, width, StrFormat);
			return g.MeasureString(s, Font, new PointF(0, 0), StrFormat);
		}
		public void DrawString(Graphics g, string s, Rectangle bounds) {
			DrawString(g, s, bounds, Font, ForeBrush, StrFormat);
		}
		public void DrawString(Graphics g, string s, Rectangle bounds, Brush foreBrush) {
			DrawString(g, s, bounds, Font, foreBrush, StrFormat);
		}
		public void DrawString(Graphics g, string s, Rectangle bounds, StringFormat format) {
			DrawString(g, s, bounds, Font, ForeBrush, format);
		}
		public void DrawString(Graphics g, string s, Rectangle bounds, Font font, Brush foreBrush, StringFormat format) {
			DorleMex.Utils.Paint.XPaint.Graphics.DrawString(g, s, font, foreBrush, bounds, format);
		}
		public virtual void Assign(AppearanceObject source) {
			if(source == null) return;
			font = source.font;
			backColor = source.backColor;
			foreColor = source.foreColor;
			image = source.image;
			hAlignment = source.hAlignment;
			vAlignment = source.vAlignment;
			options = source.options;
			drawEndEllipsis = source.drawEndEllipsis;
			drawFocusRect = source.drawFocusRect;
			wordWrap = source.wordWrap;
			strFormat = (StringFormat)source.strFormat.Clone();
			ReleaseResources();
			OnChanged();
		}
		public void AssignTo(AppearanceObject dest) {
			if(dest != null) dest.Assign(this);
		}
	}

	/// <summary>
	/// A named appearance. The designers create it with the thirteen-argument constructor; the
	/// parent name tells which style it derives from ("BaseEdit" for editors).
	/// </summary>
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public class ViewStyle : AppearanceObject {
		string styleName, parentName, imageListName;
		public ViewStyle() : this("", "") { }
		public ViewStyle(string styleName) : this(styleName, "") { }
		public ViewStyle(string styleName, string parentName) {
			this.styleName = styleName == null ? "" : styleName;
			this.parentName = parentName == null ? "" : parentName;
			this.imageListName = "";
		}
		public ViewStyle(string styleName, string parentName, Font font, string imageListName, StyleOptions options,
			bool drawEndEllipsis, bool drawFocusRect, bool wordWrap, HorzAlignment hAlignment, VertAlignment vAlignment,
			Image image, Color backColor, Color foreColor) : this(styleName, parentName) {
			this.imageListName = imageListName == null ? "" : imageListName;
			Font = font;
			Options = options;
			DrawEndEllipsis = drawEndEllipsis;
			DrawFocusRect = drawFocusRect;
			WordWrap = wordWrap;
			HAlignment = hAlignment;
			VAlignment = vAlignment;
			Image = image;
			BackColor = backColor;
			ForeColor = foreColor;
		}
		public string StyleName {
			get { return styleName; }
			set { styleName = value == null ? "" : value; }
		}
		public string ParentName {
			get { return parentName; }
			set { parentName = value == null ? "" : value; }
		}
		public string ImageListName {
			get { return imageListName; }
			set { imageListName = value == null ? "" : value; }
		}
		public override string ToString() { return StyleName; }
	}
}
