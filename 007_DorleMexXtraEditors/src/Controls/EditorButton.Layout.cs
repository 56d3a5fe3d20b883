using System;
using System.Drawing;
using System.Windows.Forms;

namespace DorleMex.XtraEditors.Controls {
	public partial class EditorButton {
		/// <summary>
		/// Starting values of a new button: an enabled Ellipsis button in the default font that
		/// takes its width from its content.
		/// </summary>
		void InitializeComponent() {
			stringFormat = CreateStringFormat();
			borderStyle = new Borders(BorderStyles.NoBorder);
			realBorderStyle = new Borders(BorderStyles.Style3D);
			enabled = true;
			state = ButtonStates.Normal;
			caption = "";
			kind = ButtonPredefines.Ellipsis;
			foreColor = SystemColors.WindowText;
			backColor = Color.Empty;
			font = Control.DefaultFont;
			autoWidth = true;
		}
		static StringFormat CreateStringFormat() {
			StringFormat sf = new StringFormat();
			sf.Alignment = StringAlignment.Center;
			sf.LineAlignment = StringAlignment.Center;
			sf.FormatFlags |= StringFormatFlags.NoWrap;
			sf.Trimming = StringTrimming.EllipsisCharacter;
			sf.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.Show;
			return sf;
		}
		/// <summary>
		/// Measures the buttons drawn as native controls.
		/// </summary>
		protected NativeControlPaint Painter { get { return NativeControlPaint.Default; } }
		/// <summary>
		/// Lays the glyph and the caption out in the bounds and tells the Changed handlers. Nothing
		/// happens while updates are open; EndUpdates does it once at the end.
		/// </summary>
		protected void LayoutChanged() {
			if(blockChanges > 0) return;
			if(stringFormat == null) stringFormat = CreateStringFormat();
			CalcRects();
			if(Changed != null) Changed(this, EventArgs.Empty);
		}
		/// <summary>
		/// The glyph is centred, or put beside the caption by GlyphAlignment; a centred caption
		/// hides the glyph. Arrows get the whole inner area and size themselves in it.
		/// </summary>
		void CalcRects() {
			imageRect = textRect = Rectangle.Empty;
			if(bounds.Width <= 0 || bounds.Height <= 0) return;
			int indent = useXPPaint ? 3 : realBorderStyle.Width + 1;
			Rectangle inner = Rectangle.Inflate(bounds, -indent, -indent);
			if(inner.Width <= 0 || inner.Height <= 0) return;
			bool arrow = false;
			switch(kind) {
				case ButtonPredefines.FloatLeft: case ButtonPredefines.FloatRight: case ButtonPredefines.FloatUp:
				case ButtonPredefines.FloatDown: case ButtonPredefines.FloatNext: case ButtonPredefines.Left:
				case ButtonPredefines.Right: case ButtonPredefines.Up: case ButtonPredefines.Down:
					arrow = true; break;
			}
			Size glyph = arrow ? inner.Size : CalcGlyphSize();
			if(!UseCaption) {
				if(!glyph.IsEmpty) imageRect = CenterIn(inner, glyph);
				return;
			}
			Size text = CalcTextSize();
			if(glyphAlignment == HorizontalAlignment.Center || glyph.IsEmpty || kind < 0) {
				textRect = inner;
				return;
			}
			if(arrow) glyph = new Size(Math.Min(inner.Width, 9), inner.Height);
			int total = Math.Min(inner.Width, glyph.Width + glyphTextSpace + text.Width);
			int left = inner.Left + (inner.Width - total) / 2;
			Rectangle content = new Rectangle(left, inner.Top, total, inner.Height);
			if(glyphAlignment == HorizontalAlignment.Left) {
				imageRect = CenterIn(new Rectangle(content.Left, content.Top, glyph.Width, content.Height), glyph);
				textRect = Rectangle.FromLTRB(content.Left + glyph.Width + glyphTextSpace, content.Top, content.Right, content.Bottom);
			}
			else {
				imageRect = CenterIn(new Rectangle(content.Right - glyph.Width, content.Top, glyph.Width, content.Height), glyph);
				textRect = Rectangle.FromLTRB(content.Left, content.Top, content.Right - glyph.Width - glyphTextSpace, content.Bottom);
			}
		}
		static Rectangle CenterIn(Rectangle r, Size s) {
			s = new Size(Math.Min(s.Width, r.Width), Math.Min(s.Height, r.Height));
			return new Rectangle(r.X + (r.Width - s.Width) / 2, r.Y + (r.Height - s.Height) / 2, s.Width, s.Height);
		}
	}
}
