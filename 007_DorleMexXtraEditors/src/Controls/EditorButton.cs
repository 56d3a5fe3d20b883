using System;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using DorleMex.Utils;
using DorleMex.Utils.Drawing;
using DorleMex.XtraEditors.DXErrorProvider;
using System.Drawing.Drawing2D;
using DorleMex.Utils.Paint;
using DorleMex.Data;
using DorleMex.XtraEditors.Design;
using DorleMex.Utils.WXPaint;
using DorleMex.Utils.Drawing.Helpers;
using DorleMex.Utils.Text;
using System.ComponentModel;

namespace DorleMex.XtraEditors.Controls {
	/// <summary>
	/// Represent the button placed on the editor holder.
	/// </summary>
	[TypeConverter("DorleMex.XtraEditors.TypeConverters.EditorButtonTypeConverter, DorleMex.XtraEditors.Design")]
	public partial class EditorButton {
		const int glyphTextSpace = 2;
		protected StringFormat stringFormat;
		bool isExpanded;
		bool autoWidth = true;
		Borders borderStyle;
		Rectangle bounds;
		HorizontalAlignment glyphAlignment = HorizontalAlignment.Center;
		Image image;
		string caption;
		protected bool enabled;
		Keys shortcut = Keys.None;
		ButtonPredefines kind;
		bool isLeft;
		protected ButtonStates state;
		internal Borders realBorderStyle;
		bool useXPPaint;
		Color backColor;
		Color foreColor;
		Font font;
		Rectangle textRect = Rectangle.Empty;
		Rectangle imageRect = Rectangle.Empty;
		int blockChanges = 0;
		int realId = -1;
		bool doubleSize = false;
		bool needTextRectRecalc = true;
		Size textSize = Size.Empty;
		
		/// <summary>
		/// Occurs when button or its properties are changed.
		/// </summary>
		public event EventHandler Changed;

		/// <summary>
		/// Gets whether the button displays its caption.
		/// </summary>
		public bool UseCaption {
			// The caption is shown only when it is non-empty and Kind is not negative. Negative
			// kinds never show text, even when Caption is set.
			get { return Caption != null && Caption.Length != 0 && !(Kind < 0); }
		}

		/// <summary>
		/// Indicates that BackColor option is not default and should be serialized.
		/// </summary>
		internal bool ShouldSerializeBackColor() { return !backColor.IsEmpty; }
		/// <summary>
		/// Gets or sets background color of the button.
		/// </summary>
		public Color BackColor {
			get { return backColor; }
			set {
				if(backColor != value) {
					backColor = value;
					LayoutChanged();
				}
			}
		}
		/// <summary>
		/// Indicates that ForeColor option is not default and should be serialized.
		/// </summary>
		internal bool ShouldSerializeForeColor() { return foreColor != SystemColors.WindowText; }
		/// <summary>
		/// Gets or sets font color of the button.
		/// </summary>
		public Color ForeColor {
			get { return foreColor; }
			set {
				if(foreColor != value) {
					foreColor = value;
					LayoutChanged();
				}
			}
		}
		/// <summary>
		/// Indicates that Font option is not default and should be serialized.
		/// </summary>
		internal bool ShouldSerializeFont() { return !font.Equals(Control.DefaultFont); }
		/// <summary>
		/// Gets or sets the font of button.
		/// </summary>
		public Font Font {
			get { return font; }
			set {
				// This is a reference comparison. An equal but distinct Font instance still counts
				// as a change and forces the caption to be measured again.
				if((object)font != (object)value) {
					font = value;
					needTextRectRecalc = true;
					LayoutChanged();
				}
			}
		}
		/// <summary>
		/// Gets or sets whether this button uses Xp paint styles.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
		public bool UseXPPaint {
			get { return useXPPaint; }
			set {
				if(useXPPaint != value) {
					useXPPaint = value;
					LayoutChanged();
				}
			}
		}
		/// <summary>
		/// Gets or sets whether this button is expanded.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
		public bool IsExpanded {
			get { return isExpanded; }
			set {
				if(isExpanded != value) {
					isExpanded = value;
					LayoutChanged();
				}
			}
		}
		/// <summary>
		/// Gets or sets whether this button uses automatic width calculation.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
		public bool AutoWidth {
			get { return autoWidth; }
			set {
				if(autoWidth != value) {
					autoWidth = value;
					LayoutChanged();
				}
			}
		}
		/// <summary>
		/// Gets or sets the bounds of the <see cref="EditorButton"/>.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
		public Rectangle Bounds {
			get { return this.bounds; }
			set {
				if(bounds != value) {
					bounds = value;
					LayoutChanged();
				}
			}
		}
		/// <summary>
		/// Gets or sets state of the item.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
		public ButtonStates State {
			get { return state; }
			set {
				if(state != value) {
					state = value;
					LayoutChanged();
				}
			}
		}
		/// <summary>
		/// Gets or sets the ID for the button.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
		public int RealId {
			get { return realId; }
			set { realId = value; }
		}
		/// <summary>
		/// Gets or sets the position of the button relative to its caption.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content), DefaultValue(HorizontalAlignment.Center)]
		public HorizontalAlignment GlyphAlignment {
			get { return glyphAlignment; }
			set {
				if(glyphAlignment != value) {
					glyphAlignment = value;
					LayoutChanged();
				}
			}
		}
		/// <summary>
		/// Gets or sets the shortcut associated with the button.
		/// </summary>
		[DefaultValue(Keys.None)]
		public Keys Shortcut {
			// A disabled button reports no shortcut, so its key combination cannot trigger it. The
			// stored value survives and comes back once the button is enabled.
			get { return Enabled ? shortcut : Keys.None; }
			set { shortcut = value; }
		}
		/// <summary>
		/// Gets or sets border style for the button.
		/// </summary>
		[DefaultValue(BorderStyles.NoBorder)]
		public BorderStyles BorderStyle {
			get { return borderStyle.Value; }
			set {
				// realBorderStyle keeps the last style other than NoBorder. It is not cleared when
				// NoBorder is chosen, so drawing and sizing still use that earlier border.
				if(borderStyle.Value != value) {
					borderStyle.Value = value;
					if(borderStyle.Value != BorderStyles.NoBorder)
						realBorderStyle.Value = borderStyle.Value;
					LayoutChanged();
				}
			}
		}
		/// <summary>
		/// Gets or sets the Left coordinate of this button's bounds.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
		public int Left {
			get { return Bounds.Left; }
			set {
				if(Left != value)
					Bounds = new Rectangle(value, Bounds.Top, Bounds.Width, Bounds.Height);
			}
		}
		/// <summary>
		/// Gets or sets the Top coordinate of this button's bounds.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
		public int Top {
			get { return Bounds.Top; }
			set {
				if(Top != value)
					Bounds = new Rectangle(Bounds.Left, value, Bounds.Width, Bounds.Height);
			}
		}
		/// <summary>
		/// Gets or sets the height of the button.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
		public int Height {
			get { return this.Bounds.Height; }
			set {
				if(Height != value)
					Bounds = new Rectangle(Bounds.Left, Bounds.Top, Bounds.Width, value);
			}
		}
		/// <summary>
		/// Gets or sets the width of button.
		/// </summary>
		[DefaultValue(-1)]
		public int Width {
			get {
				// -1 means the width is computed automatically. Bounds.Width may still hold a
				// value, but it is not reported.
				if(autoWidth) return -1;
				return Bounds.Width;
			}
			set {
				// This also runs when the width is unchanged but auto width is on, so setting an
				// explicit width always turns auto width off.
				if(Bounds.Width != value || autoWidth) {
					// Batching the updates means that setting Bounds and autoWidth together raises
					// only one layout change.
					BeginUpdates();
					if(value == -1) {
						if(!autoWidth) autoWidth = true;
					}
					else {
						// Negative widths other than -1 are clamped to 0 and still switch auto
						// width off.
						Bounds = new Rectangle(Bounds.Left, Bounds.Top, value < 0 ? 0 : value, Bounds.Height);
						autoWidth = false;
					}
					EndUpdates();
				}
			}
		}
		/// <summary>
		/// The measurement is cached until Caption or Font changes. The flag is cleared even if
		/// measuring fails, so a failure leaves an empty size until the next change.
		/// </summary>
		Size CalcTextSize() {
			if(needTextRectRecalc) {
				textSize = Size.Empty;
				Graphics g = null;
				if(UseCaption) {
					try {
						// This measures against a screen device context, because the button has no
						// control of its own to measure with.
						g = Graphics.FromHwnd(IntPtr.Zero);
						// A 10000-pixel layout width keeps the caption on one line in practice.
						// The extra pixel widens the result so the measured text fits again when
						// drawn into a rect of that size.
						textSize = g.MeasureString(Caption, Font, 10000, stringFormat).ToSize();
						textSize.Width += 1;
					}
					catch { }
					finally {
						if(g != null) g.Dispose();
					}
				}
				needTextRectRecalc = false;
			}
			return textSize;
		}
		Size CalcGlyphMinSize() {
			Size glyphSize = CalcGlyphSize();
			// A non-empty glyph is given at least 9 pixels of width so small arrows still get a
			// usable button. An empty glyph stays empty.
			if(!glyphSize.IsEmpty && glyphSize.Width < 9) glyphSize.Width = 9;
			return glyphSize;
		}
		Size CalcGlyphSize() {
			Size glyphSize = Size.Empty;
			switch(Kind) {
				case ButtonPredefines.FloatLeft:
				case ButtonPredefines.FloatRight:
					glyphSize = new Size(3, 5);
					break;
				case ButtonPredefines.FloatUp:
				case ButtonPredefines.FloatDown:
					glyphSize = new Size(5, 3);
					break;
				case ButtonPredefines.FloatNext:
					glyphSize = new Size(7, 4);
					break;
				case ButtonPredefines.Left:
				case ButtonPredefines.Right:
					glyphSize = new Size(4, 7);
					break;
				case ButtonPredefines.Down:
				case ButtonPredefines.Up:
					glyphSize = new Size(7, 4);
					break;
				case ButtonPredefines.Glyph:
					if(this.image != null)
						glyphSize = this.image.Size;
					break;
				case ButtonPredefines.Ellipsis:
					glyphSize = new Size(10, 2);
					break;
				case ButtonPredefines.Combo:
					glyphSize = new Size(8, 7);
					break;
				case ButtonPredefines.Delete:
					glyphSize = new Size(7, 7);
					break;
				case ButtonPredefines.Plus:
					glyphSize = new Size(6, 6);
					break;
				case ButtonPredefines.Minus:
					glyphSize = new Size(7, 2);
					break;
				case ButtonPredefines.Redo:
				case ButtonPredefines.Undo:
					glyphSize = new Size(8, 8);
					break;
			}
			return glyphSize;
		}
		/// <summary>
		/// Calculates minimum size for the button
		/// </summary>
		public Size CalcMinSize() {
			Size textSize = Size.Empty;
			if(UseCaption) {
				textSize = CalcTextSize();
			}
			// With XP painting, the measured text is inflated to the bounds the native painter
			// needs around it.
			if(!textSize.IsEmpty && useXPPaint) {
				NativeControlPaintArgs args = new NativeControlPaintArgs(null, new Rectangle(Point.Empty, textSize), ButtonPredefines.Glyph, this.State, null, this.Enabled);
				textSize = Painter.CalcButtonBounds(args).Size;
			}
			Size bounds = textSize;
			// A centred glyph next to a caption takes no width of its own, so only the text size
			// counts. In every other case the glyph adds to it.
			if(!(GlyphAlignment == HorizontalAlignment.Center && UseCaption)) {
				Size glyphSize = CalcGlyphMinSize();
				if(!glyphSize.IsEmpty) {
					if(useXPPaint) {
						NativeControlPaintArgs args = new NativeControlPaintArgs(null, new Rectangle(Point.Empty, glyphSize), Kind, this.State, null, this.Enabled);
						// Negative kinds ask the painter for a minimum size. Other kinds ask it
						// for the full bounds around the glyph.
						if(Kind < 0)
							glyphSize = Painter.CalcButtonMinSize(args);
						else
							glyphSize = Painter.CalcButtonBounds(args).Size;
					}
					// The glyph and caption are laid side by side, with glyphTextSpace between
					// them only when there is text. For example, a 9x7 glyph and 40x13 text give 9
					// + 40 + 2 = 51 wide and max(7, 13) = 13 high. With DoubleSize the glyph
					// counts twice: 18 + 40 + 2 = 60.
					bounds = new Size(glyphSize.Width * ( DoubleSize ? 2 : 1 ) + textSize.Width + (textSize.IsEmpty ? 0 : glyphTextSpace), Math.Max(glyphSize.Height, textSize.Height));
				}
			}
			if(!useXPPaint) {
				// Without XP painting, the border and one pixel of padding are added on each side.
				// For a border width of 2, a 51x13 content becomes 57x19.
				bounds.Width += (realBorderStyle.Width + 1) * 2;
				bounds.Height += (realBorderStyle.Width + 1) * 2;
			}
			return bounds;
		}
		/// <summary>
		/// Sets new border style for buttons.
		/// </summary>
		public void SetRealBorderStyle(Borders style) {
			if(style == null) return;
			if(realBorderStyle.Value != style.Value) {
				realBorderStyle.Value = style.Value;
				LayoutChanged();
			}
		}
		void SetImage(Image img) {
			image = img;
			// An image that is not a Bitmap gives null here. The exception is swallowed and the
			// image is kept unchanged.
			try {
				(image as Bitmap).MakeTransparent();
			}
			catch { }
			// Assigning null raises no layout change here. The Image setter raises one itself
			// afterwards.
			if(image != null)
				LayoutChanged();
		}
		/// <summary>
		/// Indicates, that updates continue.
		/// </summary>
		public void BeginUpdates() { blockChanges++;	}
		/// <summary>
		/// Indicates, that updates cancel.
		/// </summary>
		public void EndUpdates() {
			// Surplus EndUpdates calls are clamped at zero. Each call that brings the count to
			// zero or below raises a layout change.
			blockChanges--;
			if(blockChanges <= 0) {
				blockChanges = 0;
				LayoutChanged();
			}
		}
		/// <summary>
		/// Gets or sets the image displayed on the button.
		/// </summary>
		public Image Image {
			get { return image; }
			set {
				if((object)image != (object)value) {
					SetImage(value);
					// Setting any image, including null, switches the button to the Glyph kind.
					Kind = ButtonPredefines.Glyph;
					LayoutChanged();
				}
			}
		}
		/// <summary>
		/// Gets or sets the text associated with the button.
		/// </summary>
		public string Caption {
			get { return caption; }
			set {
				if(caption != value) {
					caption = value;
					needTextRectRecalc = true;
					LayoutChanged();
				}
			}
		}
		/// <summary>
		/// Gets or sets a value indicating whether the <see cref="EditorButton"/> is enabled.
		/// </summary>
		[DefaultValue(true)]
		public bool Enabled {
			get { return enabled; }
			set {
				if(enabled != value) {
					enabled = value;
					LayoutChanged();
				}
			}
		}
		/// <summary>
		/// Gets or sets the appearance of predefinied button.
		/// </summary>
		[DefaultValue(ButtonPredefines.Ellipsis)]
		public ButtonPredefines Kind {
			get { return kind; }
			set {
				if(kind != value) {
					kind = value;
					LayoutChanged();
				}
			}
		}
		/// <summary>
		/// Gets or sets the button on the left side of edit box.
		/// </summary>
		[DefaultValue(false)]
		public bool IsLeft {
			get { return isLeft; }
			set { 
				if(isLeft != value) {
					isLeft = value;
					LayoutChanged();
				}
			}
		}

		/// <summary>
		/// Initializes a new instance of the EditorButton class.
		/// </summary>
		public EditorButton() : this("", false, ButtonPredefines.Ellipsis, null, -1, HorizontalAlignment.Center, null) { }
		/// <summary>
		/// Initializes a new instance of the EditorButton class with the specified button caption.
		/// </summary>
		public EditorButton(string caption) : this(caption, false, ButtonPredefines.Ellipsis, null, -1, HorizontalAlignment.Center, null) { }
		/// <summary>
		/// Initializes a new instance of the EditorButton class with the specified caption and position.
		/// </summary>
		public EditorButton(string caption, bool isLeft) : this(caption, isLeft, ButtonPredefines.Ellipsis, null, -1, HorizontalAlignment.Center, null) { }
		/// <summary>
		/// Initializes a new instance of the EditorButton class with the specified caption button and predefined appearance.
		/// </summary>
		public EditorButton(string caption, bool isLeft, ButtonPredefines kind) : this(caption, isLeft, kind, null, -1, HorizontalAlignment.Center, null) { }
		/// <summary>
		/// Initializes a new instance of the EditorButton class with the specified caption button and image.
		/// </summary>
		public EditorButton(string caption, bool isLeft, Image image) : this(caption, isLeft, ButtonPredefines.Ellipsis, image, -1, HorizontalAlignment.Center, null) { }
		/// <summary>
		/// Initializes a new instance of the EditorButton class with the specified caption and appearance button.
		/// </summary>
		public EditorButton(string caption, ButtonPredefines kind) : this(caption, false, kind, null, -1, HorizontalAlignment.Center, null) { }
		/// <summary>
		/// Initializes a new instance of the EditorButton class with the specified caption, appearance button, and image.
		/// </summary>
		public EditorButton(string caption, ButtonPredefines kind, Image image) : this(caption, false, kind, image, -1, HorizontalAlignment.Center, null) { }
		/// <summary>
		///  Initializes a new instance of the EditorButton classwith the specified caption button and image.
		/// </summary>
		public EditorButton(string caption, Image image) : this(caption, false, ButtonPredefines.Ellipsis, image, -1, HorizontalAlignment.Center, null) { }
		/// <summary>
		/// Initializes a new instance of the EditorButton class with the specified position button.
		/// </summary>
		public EditorButton(bool isLeft) : this("", isLeft, ButtonPredefines.Ellipsis, null, -1, HorizontalAlignment.Center, null) { }
		/// <summary>
		/// Initializes a new instance of the EditorButton class with the specified position and appearance button.
		/// </summary>
		public EditorButton(bool isLeft, ButtonPredefines kind) : this("", isLeft, kind, null, -1, HorizontalAlignment.Center, null) { }
		/// <summary>
		/// Initializes a new instance of the EditorButton class with the specified position and image button.
		/// </summary>
		public EditorButton(bool isLeft, Image image) : this("", isLeft, ButtonPredefines.Ellipsis, image, -1, HorizontalAlignment.Center, null) { }
		/// <summary>
		/// Initializes a new instance of the EditorButton class with the specified appearance button.
		/// </summary>
		public EditorButton(ButtonPredefines kind) : this("", false, kind, null, -1, HorizontalAlignment.Center, null) { }
		/// <summary>
		/// Initializes a new instance of the EditorButton class with the specified appearance and image button.
		/// </summary>
		public EditorButton(ButtonPredefines kind, Image image) : this("", false, kind, image, -1, HorizontalAlignment.Center, null) { }
		/// <summary>
		/// Initializes a new instance of the EditorButton class with the specified image.
		/// </summary>
		public EditorButton(Image image) : this("", false, ButtonPredefines.Ellipsis, image, -1, HorizontalAlignment.Center, null) { }
		/// <summary>
		/// Initializes a new instance of the EditorButton class with the specified appearance, width, style, and halign
		/// </summary>
		public EditorButton(string caption, bool isLeft, ButtonPredefines kind, Image image, int width, HorizontalAlignment halign, ViewStyle newStyle) : this(caption, isLeft, kind, image, width, halign, newStyle, Keys.None) { }
		/// <summary>
		/// Initializes a new instance of the EditorButton class with the specified appearance, width, style, halign, and shortcut.
		/// </summary>
		public EditorButton(string caption, bool isLeft, ButtonPredefines kind, Image image, int width, HorizontalAlignment halign, ViewStyle newStyle, Keys shortCut) : this(caption, isLeft, kind, image, width, halign, newStyle, shortCut, BorderStyles.NoBorder) { }
		/// <summary>
		/// Initializes a new instance of the EditorButton class with the specified appearance, width, style, halign, and shortcut.
		/// </summary>
		public EditorButton(string caption, bool isLeft, ButtonPredefines kind, Image image, int width, HorizontalAlignment halign, ViewStyle newStyle, Keys shortCut, BorderStyles borderStyle)
			: this(caption, isLeft, kind, image, width, halign, newStyle == null ? null : newStyle.Font, newStyle == null ? Color.Empty : newStyle.ForeColor, newStyle == null || newStyle.BackColor == SystemColors.Control ? Color.Empty : newStyle.BackColor, shortCut, borderStyle) {
		}
		/// <summary>
		/// Initializes a new instance of the EditorButton class with the specified appearance, width, style, halign, and shortcut.
		/// </summary>
		public EditorButton(string caption, bool isLeft, ButtonPredefines kind, Image image, int width, HorizontalAlignment halign, Font font, Color foreColor, Color backColor, Keys shortCut) 
			: this(caption, isLeft, kind, image, width, halign, font, foreColor, backColor, shortCut, BorderStyles.NoBorder) { }

		/// <summary>
		/// Initializes a new instance of the EditorButton class with the specified appearance, width, style, halign, and shortcut.
		/// </summary>
		public EditorButton(string caption, bool isLeft, ButtonPredefines kind, Image image, int width, HorizontalAlignment halign, Font font, Color foreColor, Color backColor, Keys shortCut, BorderStyles borderStyle) {
			// Every setter called during construction is batched, so the button raises a single
			// layout change at the end.
			BeginUpdates();
			InitializeComponent();
			if(!foreColor.IsEmpty) this.foreColor = foreColor;
			if(!backColor.IsEmpty) this.backColor = backColor;
			if(font != null) this.font = font;
			else this.font = Control.DefaultFont;
			Shortcut = shortCut;
			Width = width;
			glyphAlignment = halign;
			this.caption = caption;
			this.image = image;
			BorderStyle = borderStyle;
			// A supplied image overrides the requested kind, so the image is shown.
			if(image == null) Kind = kind;
			else Kind = ButtonPredefines.Glyph;
			this.isLeft = isLeft;
			EndUpdates();
			
		}
		/// <summary>
		/// Initializes a new instance of the EditorButton class.
		/// </summary>
		EditorButton(EditorButton b) {
			InitializeComponent();
			Assign(b);
		}
		/// <summary>
		/// Creates the copy of this button.
		/// </summary>
		public EditorButton Clone() {
			return new EditorButton(this);
		}

		/// <summary>
		/// Copies values from the specified button.
		/// </summary>
		public virtual void Assign(EditorButton b) {
			if(b == null)
				return;
			isExpanded = b.isExpanded;
			useXPPaint = b.useXPPaint;
			autoWidth = b.autoWidth;
			doubleSize = b.doubleSize;
			this.bounds = b.bounds;
			this.image = b.image;
			this.caption = b.caption;
			this.enabled = b.enabled;
			this.kind = b.kind;
			this.isLeft = b.isLeft;
			this.glyphAlignment = b.glyphAlignment;
			this.borderStyle.Value = b.borderStyle.Value;
			this.realBorderStyle.Value = b.realBorderStyle.Value;
			this.state = b.state;
			// The field is read directly. Reading the property would give Keys.None for a disabled
			// source and would lose its shortcut.
			Shortcut = b.shortcut;
			this.textRect = b.textRect;
			this.imageRect = b.imageRect;
			this.realId = b.realId;
			this.doubleSize = b.doubleSize;
			// The cached text size and its recalculation flag are copied together, so the copy
			// does not measure again when the source had already measured.
			this.needTextRectRecalc = b.needTextRectRecalc;
			this.textSize = b.textSize;
			this.backColor = b.BackColor;
			this.foreColor = b.ForeColor;
			this.font = b.Font;
		}
		protected virtual Rectangle CalcArrowRect(Rectangle arrowRect, ButtonPredefines icon) {
			Size glyphSize = Size.Empty;
			switch(icon) {
			case ButtonPredefines.FloatLeft:
			case ButtonPredefines.FloatRight:
			case ButtonPredefines.FloatUp:
			case ButtonPredefines.FloatDown:
			case ButtonPredefines.FloatNext:
				glyphSize = CalcGlyphSize();
				break;
			case ButtonPredefines.Right:
			case ButtonPredefines.Left:
				// Side arrows are sized from the space available. The height is the smaller of
				// twice the width minus one and the rect height, but at least 5. It is forced odd
				// so the tip sits on a single centre row. For example, a 6x20 rect gives min(11,
				// 20) = 11 rows.
				glyphSize.Height = Math.Max(5, Math.Min(arrowRect.Width * 2 - 1, arrowRect.Height));
				if(glyphSize.Height % 2 == 0) glyphSize.Height = glyphSize.Height - 1;
				// The width is half the odd height, rounded up, so 11 rows need 6 columns and each
				// column shrinks by one row at the top and one at the bottom.
				glyphSize.Width = (glyphSize.Height + 1) / 2;
				break;
			case ButtonPredefines.Down:
			case ButtonPredefines.Up:
				// This mirrors the side-arrow rule on the other axis. The width is odd and at
				// least 5, and the height is (width + 1) / 2. For example, a 20x4 rect gives
				// min(7, 20) = 7 wide and 4 high.
				glyphSize.Width = Math.Max(5, Math.Min(arrowRect.Height * 2 - 1, arrowRect.Width));
				if(glyphSize.Width % 2 == 0) glyphSize.Width = glyphSize.Width - 1;
				glyphSize.Height = (glyphSize.Width + 1) / 2;
				break;
			}
			// The glyph is centred in the given rect. With integer division an odd leftover pixel
			// falls to the right or bottom.
			return new Rectangle(new Point(arrowRect.X + (arrowRect.Width - glyphSize.Width) / 2, arrowRect.Y + (arrowRect.Height - glyphSize.Height) / 2), glyphSize);
		}
		protected void DrawArrow(Graphics g, Brush fBrush, Rectangle rect, ButtonPredefines arrow) {
			rect = CalcArrowRect(rect, arrow);
			int delta = 0, iter, curv;
			switch(arrow) {
			case ButtonPredefines.FloatLeft:
			case ButtonPredefines.Left:
				curv = rect.Top; iter = rect.Height; delta = rect.Left;
				// Each step draws one column, moves the start down by one and cuts the length by
				// two, so it draws a filled triangle. Both limits stop the loop if the rect is
				// narrower than the triangle needs.
				while(delta < rect.Right && iter > 0) {
					XPaint.Graphics.FillRectangle(g, fBrush, delta, curv, 1, iter);
					delta++; curv++; iter -= 2;
				}
				break;
			case ButtonPredefines.FloatRight:
			case ButtonPredefines.Right:
				// This starts at the last pixel column inside the rect, because Right is
				// exclusive, and walks left.
				curv = rect.Top; iter = rect.Height; delta = rect.Right - 1;
				while(delta >= rect.Left && iter > 0) {
					XPaint.Graphics.FillRectangle(g, fBrush, delta, curv, 1, iter);
					delta--; curv++; iter -= 2;
				}
				break;
			case ButtonPredefines.FloatNext:
			case ButtonPredefines.Up:
			case ButtonPredefines.FloatUp:
				curv = rect.Left; iter = rect.Width; delta = rect.Top;
				while(delta < rect.Bottom && iter > 0) {
					XPaint.Graphics.FillRectangle(g, fBrush, curv, delta, iter, 1);
					delta++; curv++; iter -= 2;
				}
				break;
			case ButtonPredefines.FloatDown:
			case ButtonPredefines.Down:
				// Bottom is exclusive, so drawing starts one row above it and walks upward.
				curv = rect.Left; iter = rect.Width; delta = rect.Bottom - 1;
				while(delta >= rect.Top && iter > 0) {
					XPaint.Graphics.FillRectangle(g, fBrush, curv, delta, iter, 1);
					delta--; curv++; iter -= 2;
				}
				break;
			}
		}
		protected virtual bool IsGlyph(ButtonPredefines icon) {
			return icon == ButtonPredefines.Glyph;
		}
		protected virtual void DrawImage(Graphics g, Rectangle rect, ButtonStates bState, ButtonPredefines icon, Brush fillBrush) {
			if(IsGlyph(icon)) {
				if(image == null) return;
				// The source rect takes the size of imageRect at the origin, so the image is drawn
				// at the laid-out size from its top-left corner.
				XPaint.Graphics.DrawImage(g, image, rect, new Rectangle(0, 0, imageRect.Width, imageRect.Height), enabled);
				return;
			}
			Point p = rect.Location;
			switch(icon) {
			case ButtonPredefines.FloatLeft:
			case ButtonPredefines.FloatUp:
			case ButtonPredefines.FloatRight:
			case ButtonPredefines.FloatDown:
			case ButtonPredefines.FloatNext:
			case ButtonPredefines.Right:
			case ButtonPredefines.Left:
			case ButtonPredefines.Down:
			case ButtonPredefines.Up:
				DrawArrow(g, fillBrush, rect, icon);
				break;
			case ButtonPredefines.Ellipsis:
				// Three 2x2 dots at 4-pixel steps span 10x2 pixels, matching the Ellipsis glyph
				// size.
				int size = 2;
				for(int i = 0; i < 3; i++) {
					Rectangle r = new Rectangle(p.X + i * size * 2, p.Y, size, size);
					XPaint.Graphics.FillRectangle(g, fillBrush, r);
				}
				break;
			case ButtonPredefines.Combo:
				XPaint.Graphics.FillRectangle(g, fillBrush, new Rectangle(p.X, p.Y, 2, 1));
				XPaint.Graphics.FillRectangle(g, fillBrush, new Rectangle(p.X + 6, p.Y, 2, 1));
				XPaint.Graphics.FillRectangle(g, fillBrush, new Rectangle(p.X + 1, p.Y + 1, 2, 1));
				XPaint.Graphics.FillRectangle(g, fillBrush, new Rectangle(p.X + 5, p.Y + 1, 2, 1));
				XPaint.Graphics.FillRectangle(g, fillBrush, new Rectangle(p.X + 2, p.Y + 2, 4, 1));
				XPaint.Graphics.FillRectangle(g, fillBrush, new Rectangle(p.X + 3, p.Y + 3, 2, 1));
				XPaint.Graphics.FillRectangle(g, fillBrush, new Rectangle(p.X + 2, p.Y + 4, 4, 1));
				XPaint.Graphics.FillRectangle(g, fillBrush, new Rectangle(p.X + 1, p.Y + 5, 2, 1));
				XPaint.Graphics.FillRectangle(g, fillBrush, new Rectangle(p.X + 5, p.Y + 5, 2, 1));
				XPaint.Graphics.FillRectangle(g, fillBrush, new Rectangle(p.X, p.Y + 6, 2, 1));
				XPaint.Graphics.FillRectangle(g, fillBrush, new Rectangle(p.X + 6, p.Y + 6, 2, 1));
				break;
			case ButtonPredefines.Delete:
				XPaint.Graphics.FillRectangle(g, fillBrush, new Rectangle(p.X, p.Y + 2, 1, 3));
				XPaint.Graphics.FillRectangle(g, fillBrush, new Rectangle(p.X + 1, p.Y + 3, 1, 3));
				XPaint.Graphics.FillRectangle(g, fillBrush, new Rectangle(p.X + 2, p.Y + 4, 1, 3));
				XPaint.Graphics.FillRectangle(g, fillBrush, new Rectangle(p.X + 3, p.Y + 3, 1, 3));
				XPaint.Graphics.FillRectangle(g, fillBrush, new Rectangle(p.X + 4, p.Y + 2, 1, 3));
				XPaint.Graphics.FillRectangle(g, fillBrush, new Rectangle(p.X + 5, p.Y + 1, 1, 3));
				XPaint.Graphics.FillRectangle(g, fillBrush, new Rectangle(p.X + 6, p.Y, 1, 3));
				break;
			case ButtonPredefines.Plus:
				XPaint.Graphics.FillRectangle(g, fillBrush, new Rectangle(rect.X, rect.Y + 2, 6, 2));
				XPaint.Graphics.FillRectangle(g, fillBrush, new Rectangle(rect.X + 2, rect.Y, 2, 6));
				break;
			case ButtonPredefines.Minus:
				XPaint.Graphics.FillRectangle(g, fillBrush, new Rectangle(rect.X, rect.Y, 6, 2));
				break;
			case ButtonPredefines.Redo:
				XPaint.Graphics.FillRectangle(g, fillBrush, new Rectangle(p.X + 1, p.Y + 2, 7, 1));
				XPaint.Graphics.FillRectangle(g, fillBrush, new Rectangle(p.X + 6, p.Y + 1, 1, 3));
				XPaint.Graphics.FillRectangle(g, fillBrush, new Rectangle(p.X + 5, p.Y, 1, 5));
				XPaint.Graphics.FillRectangle(g, fillBrush, new Rectangle(p.X, p.Y + 3, 1, 4));
				XPaint.Graphics.FillRectangle(g, fillBrush, new Rectangle(p.X + 1, p.Y + 7, 4, 1));
				break;
			case ButtonPredefines.Undo:
				XPaint.Graphics.FillRectangle(g, fillBrush, new Rectangle(p.X, p.Y + 2, 7, 1));
				XPaint.Graphics.FillRectangle(g, fillBrush, new Rectangle(p.X + 1, p.Y + 1, 1, 3));
				XPaint.Graphics.FillRectangle(g, fillBrush, new Rectangle(p.X + 2, p.Y, 1, 5));
				XPaint.Graphics.FillRectangle(g, fillBrush, new Rectangle(p.X + 7, p.Y + 3, 1, 4));
				XPaint.Graphics.FillRectangle(g, fillBrush, new Rectangle(p.X + 3, p.Y + 7, 4, 1));
				break;
			}
		}
		
		
		/// <summary>
		/// Moves this button by the specified distance.
		/// </summary>
		public void Offset(int x, int y) {
			// Moving the button raises no layout change. The bounds and both cached rects move
			// together, so they stay aligned.
			bounds.Offset(x, y);
			textRect.Offset(x, y);
			imageRect.Offset(x, y);
		}
		/// <summary>
		/// Draws the background of button.
		/// </summary>
		/// <param name="g">Graphics</param>
		/// <param name="bounds">Drawing's bounds</param>
		/// <param name="state">Button's state</param>
		/// <param name="layerColor">Color of a layer</param>
		protected virtual bool DrawSurface(Graphics g, Rectangle bounds, ButtonStates state, Color layerColor) {
			bool result = false;
			BrushSet bs = BrushSetCollection.GetItem(layerColor);
			if(useXPPaint) {
				// A centred caption on a non-negative kind is passed as Glyph, so the native
				// painter draws no predefined symbol over the text.
				NativeControlPaintArgs args = new NativeControlPaintArgs(g, Bounds, Kind >= 0 && UseCaption && GlyphAlignment == HorizontalAlignment.Center ? ButtonPredefines.Glyph : kind, state, bs.Normal.Brush, Enabled);
				XPaint.Graphics.FillRectangle(g, args.BackBrush, Bounds);
				bounds = NativeControlPaint.DrawControl(args);
				// KindDrawn tells DoDraw that the painter already drew the symbol, so DoDraw must
				// not draw it again.
				if(args.KindDrawn) result = true;
			}
			else {
				Color surfaceColor = Color.Empty;
				Brush surfaceBrush = null;
				ButtonStates btnState = State;
				surfaceColor = BackColor;
				surfaceBrush = BrushSetCollection.GetItem(BackColor).Normal.Brush;
				if(!UseXPPaint) {
					// Flat and HotFlat styles change the surface colour and brush by state. Other
					// styles keep the back colour.
					if(realBorderStyle.Value == BorderStyles.Flat || realBorderStyle.Value == BorderStyles.HotFlat) {
						BrushSet tempBrushes = BrushSetCollection.GetItem(surfaceColor);
						if(realBorderStyle.Value == BorderStyles.Flat) {
							if(btnState != ButtonStates.Normal) {
								// The system control colour is swapped for the highlight colour.
								// The Pressed and Checked branches test for that highlight to pick
								// the flat bar brushes.
								if(surfaceColor == SystemColors.Control) surfaceColor = SystemColors.Highlight;
								else
									surfaceColor = tempBrushes.Dark.Color;
							}
							else surfaceColor = layerColor;
						}
						switch(btnState) {
						case ButtonStates.Pressed:
							if(realBorderStyle.Value == BorderStyles.HotFlat) {
								surfaceColor = tempBrushes.Normal.Color;
								surfaceBrush = tempBrushes.Dark.Brush;
							}
							else {
								if(surfaceColor == SystemColors.Highlight)
									surfaceBrush = BrushSetCollection.GetItem(ColorUtils.FlatBarItemHighLightBackColor).Normal.Brush;
								else surfaceBrush = tempBrushes.LightLight.Brush;
							} break;
						case ButtonStates.Checked:
							if(realBorderStyle.Value == BorderStyles.HotFlat) {
								surfaceColor = tempBrushes.Normal.Color;
								surfaceBrush = tempBrushes.DarkDark.Brush; 
							} else
								if(surfaceColor == SystemColors.Highlight) surfaceBrush = BrushSetCollection.GetItem(ColorUtils.FlatBarItemPressedBackColor).Normal.Brush;
								else {
									surfaceBrush = tempBrushes.Light.Brush;
								}
							break;
						}
					}
				}
				Borders.DrawBorder3D(g, bounds, BorderSide.All, realBorderStyle.Value, 
					Enabled ? state : ButtonStates.Normal, surfaceColor);
				// The inner fill is shrunk by the border width, so it does not paint over the
				// border just drawn.
				bounds.Inflate( -realBorderStyle.Width, -realBorderStyle.Width);
				XPaint.Graphics.FillRectangle(g, surfaceBrush, bounds);
			}
			return result;
		}
		/// <summary>
		/// Renders this button.
		/// </summary>
		virtual public void DoDraw(Graphics g, Color backColor) {
			if(g == null) return;
			BrushSet bs = BrushSetCollection.GetItem(ForeColor);
			Brush fillBrush = bs.Normal.Brush;
			// The inverted brush keeps the glyph and text readable on the darker surfaces used for
			// these states.
			if(state == ButtonStates.Checked || state == ButtonStates.Pressed) {
				if(realBorderStyle.Value == BorderStyles.HotFlat && !useXPPaint) fillBrush = bs.Inverted.Brush;
			}
			if(state == ButtonStates.Checked) {
				if(realBorderStyle.Value == BorderStyles.Flat || useXPPaint) fillBrush = bs.Inverted.Brush;
			}
			// The disabled colour is chosen last, so it overrides every state-based choice above.
			if(!enabled) fillBrush = BrushSetCollection.GetItem(SystemColors.ControlDark).Normal.Brush;
			// The glyph is drawn only when the surface painter did not already draw the kind and a
			// layout rect exists.
			if(!DrawSurface(g, Bounds, state, backColor) && !imageRect.IsEmpty)
				DrawImage(g, imageRect, state, kind, fillBrush);
			if(!textRect.IsEmpty) 
				XPaint.Graphics.DrawString(g, Caption, Font, fillBrush, textRect, stringFormat);
		}
		/// <summary>
		/// Creates new instance of this class.
		/// </summary>
		protected virtual EditorButton createButton() {
			return new EditorButton();
		}
		/// <summary>
		/// Compares values of this button with another one.
		/// </summary>
		virtual public bool CompareAppearance(EditorButton b) {
			// The colours, font and state are compared, but not the image or shortcut.
			return b != null && 
				Bounds == b.Bounds &&
				BorderStyle == b.BorderStyle &&
				realBorderStyle.Value == b.realBorderStyle.Value &&
				Caption == b.Caption &&
				Enabled == b.Enabled &&
				foreColor == b.ForeColor &&
				BackColor == b.BackColor &&
				Font.Equals(b.Font) &&
				GlyphAlignment == b.GlyphAlignment &&
				IsLeft == b.IsLeft &&
				Kind == b.Kind &&
				IsExpanded == b.IsExpanded &&
				State == b.State;
		}

		/// <summary>
		/// Gets or sets whether the glyph width is doubled when the width is calculated automatically.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
		public bool DoubleSize {
			// Doubling applies only to automatic width. With a fixed width the flag is kept but
			// reads as false.
			get { return doubleSize && autoWidth; }
			set {
				if(doubleSize != value) {
					doubleSize = value;
					// With a fixed width, changing the flag does not change layout, so no change
					// is raised.
					if(autoWidth) LayoutChanged();
				}
			}
		}
	}
}
