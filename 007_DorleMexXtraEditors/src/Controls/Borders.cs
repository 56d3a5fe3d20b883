/*
 * Measures and paints the borders of editors and buttons. Width depends only on the style, but
 * ClientRectangle, TransformRectangle and DrawEdges take it off just the sides named in Sides, so
 * layout and painting agree on one inner area. DrawEdges and Draw accept a null Graphics and then
 * only compute that area, which lets layout code call them without painting. The static
 * DrawBorder3D works from its arguments alone and never reads the instance's Value or Sides.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace DorleMex.XtraEditors.Controls {
	/// <summary>
	/// A border style with its width and drawing. DrawEdges draws the frame of an editor (a
	/// Style3D frame is sunken), DrawBorder3D the frame of a button (raised, sunken when pressed).
	/// Flat kinds change colour when hot; the hot-tracked ones show nothing while idle.
	/// </summary>
	public class Borders {
		BorderStyles value;
		/// <summary>
		/// Defaults to all four sides, so a border made with the one-argument constructor frames
		/// the whole rectangle.
		/// </summary>
		BorderSide sides = BorderSide.All;
		public Borders(BorderStyles value) { this.value = value; }
		public Borders(BorderStyles value, BorderSide sides) : this(value) { this.sides = sides; }
		public BorderStyles Value {
			get { return value; }
			set { this.value = value; }
		}
		public BorderSide Sides {
			get { return sides; }
			set { sides = value; }
		}
		public int Width { get { return WidthOf(value); } }
		/// <summary>
		/// Style3D and Default take two pixels per side, NoBorder none, and every other style one.
		/// </summary>
		static int WidthOf(BorderStyles style) {
			switch(style) {
				case BorderStyles.NoBorder: return 0;
				case BorderStyles.Style3D:
				case BorderStyles.Default: return 2;
				default: return 1;
			}
		}
		public bool IsExpandable { get { return value == BorderStyles.Flat || value == BorderStyles.HotFlat || value == BorderStyles.UltraFlat; } }
		public bool IsHotTracked { get { return value == BorderStyles.HotFlat || value == BorderStyles.UltraFlat; } }

		/// <summary>
		/// Left and Top move the origin and shrink the size; Right and Bottom only shrink it. For
		/// example, (0,0,100,20) with width 2 on all sides gives (2,2,96,16), and on Left only
		/// gives (2,0,98,20). A size pushed below zero is clamped to 0.
		/// </summary>
		static Rectangle Deflate(Rectangle r, BorderSide sides, int width) {
			if((sides & BorderSide.Left) != 0) { r.X += width; r.Width -= width; }
			if((sides & BorderSide.Top) != 0) { r.Y += width; r.Height -= width; }
			if((sides & BorderSide.Right) != 0) r.Width -= width;
			if((sides & BorderSide.Bottom) != 0) r.Height -= width;
			if(r.Width < 0) r.Width = 0;
			if(r.Height < 0) r.Height = 0;
			return r;
		}
		public Rectangle ClientRectangle(Rectangle bounds) {
			return Deflate(bounds, sides, Width);
		}
		/// <summary>
		/// The client area shrunk by indent on each side.
		/// </summary>
		public Rectangle TransformRectangle(Rectangle bounds, int indent) {
			Rectangle r = ClientRectangle(bounds);
			// A negative Inflate shrinks every side by indent. If indent is more than half the
			// inner size, the result would be negative, hence the clamps below; a 10-pixel-wide
			// client with indent 6 ends up 0 wide.
			r.Inflate(-indent, -indent);
			if(r.Width < 0) r.Width = 0;
			if(r.Height < 0) r.Height = 0;
			return r;
		}
		/// <summary>
		/// The size without the border, grown by indent on each side (a negative indent shrinks
		/// it further).
		/// </summary>
		public Size TransformSize(Size size, int indent) {
			// Removes the border from both ends of each axis whatever Sides holds. For example,
			// 100x20 with Single (width 1) and indent 3 gives 100-2+6 = 104 by 20-2+6 = 24.
			return new Size(Math.Max(0, size.Width - 2 * Width + 2 * indent), Math.Max(0, size.Height - 2 * Width + 2 * indent));
		}
		static void DrawFrame(Graphics g, Rectangle r, BorderSide sides, Color color) {
			// Lines are drawn with a plain one-pixel pen, so an empty rectangle is skipped before
			// anything is drawn.
			if(r.Width <= 0 || r.Height <= 0) return;
			using(Pen pen = new Pen(color)) {
				// Right and Bottom are one past the last pixel, so the -1 keeps each line inside
				// r.
				if((sides & BorderSide.Left) != 0) g.DrawLine(pen, r.Left, r.Top, r.Left, r.Bottom - 1);
				if((sides & BorderSide.Top) != 0) g.DrawLine(pen, r.Left, r.Top, r.Right - 1, r.Top);
				if((sides & BorderSide.Right) != 0) g.DrawLine(pen, r.Right - 1, r.Top, r.Right - 1, r.Bottom - 1);
				if((sides & BorderSide.Bottom) != 0) g.DrawLine(pen, r.Left, r.Bottom - 1, r.Right - 1, r.Bottom - 1);
			}
		}
		static Border3DSide ToBorder3DSide(BorderSide sides) {
			// Starts with no sides and adds only those named, so BorderSide.None maps to no sides.
			Border3DSide res = 0;
			if((sides & BorderSide.Left) != 0) res |= Border3DSide.Left;
			if((sides & BorderSide.Top) != 0) res |= Border3DSide.Top;
			if((sides & BorderSide.Right) != 0) res |= Border3DSide.Right;
			if((sides & BorderSide.Bottom) != 0) res |= Border3DSide.Bottom;
			return res;
		}
		static bool IsActive(ButtonStates state) {
			return state == ButtonStates.Hot || state == ButtonStates.Pressed || state == ButtonStates.Checked || state == ButtonStates.Highlighted;
		}
		/// <summary>
		/// Draws the frame of an editor and returns the area inside it.
		/// </summary>
		public Rectangle DrawEdges(Graphics g, Rectangle bounds, ButtonStates state, Color backColor) {
			// With a null Graphics or no sides nothing is drawn, but the inner area is still
			// returned.
			if(g != null && sides != BorderSide.None) {
				switch(value) {
					case BorderStyles.NoBorder: break;
					case BorderStyles.Style3D:
					case BorderStyles.Default:
						ControlPaint.DrawBorder3D(g, bounds, Border3DStyle.Sunken, ToBorder3DSide(sides));
						break;
					case BorderStyles.Single:
						DrawFrame(g, bounds, sides, SystemColors.WindowFrame);
						break;
					case BorderStyles.Flat:
						DrawFrame(g, bounds, sides, IsActive(state) ? SystemColors.ControlDarkDark : SystemColors.ControlDark);
						break;
					case BorderStyles.HotFlat:
						DrawFrame(g, bounds, sides, IsActive(state) ? SystemColors.ControlDark : SystemColors.ControlLight);
						break;
					case BorderStyles.UltraFlat:
						DrawFrame(g, bounds, sides, IsActive(state) ? SystemColors.Highlight : SystemColors.ControlDark);
						break;
					default:
						DrawFrame(g, bounds, sides, SystemColors.ControlDark);
						break;
				}
			}
			return ClientRectangle(bounds);
		}
		/// <summary>
		/// Draws the frame and fills the area inside with backColor; returns that area.
		/// </summary>
		public Rectangle Draw(Graphics g, Rectangle bounds, ButtonStates state, Color backColor) {
			Rectangle r = DrawEdges(g, bounds, state, backColor);
			// The fill is skipped when the border leaves no area inside, for example a 3x3 bounds
			// with Style3D on all sides.
			if(g != null && r.Width > 0 && r.Height > 0)
				DorleMex.Utils.Paint.XPaint.Graphics.FillRectangle(g, DorleMex.Utils.Drawing.BrushSetCollection.GetItem(backColor).Normal.Brush, r);
			return r;
		}
		/// <summary>
		/// Draws the frame of a button in the given state.
		/// </summary>
		public static void DrawBorder3D(Graphics g, Rectangle bounds, BorderSide sides, BorderStyles style, ButtonStates state, Color color) {
			if(g == null || bounds.Width <= 0 || bounds.Height <= 0 || sides == BorderSide.None) return;
			// Checked is drawn like Pressed, so a toggled button stays sunk after release.
			bool pressed = state == ButtonStates.Pressed || state == ButtonStates.Checked;
			switch(style) {
				case BorderStyles.NoBorder: break;
				case BorderStyles.Style3D:
				case BorderStyles.Default:
					ControlPaint.DrawBorder3D(g, bounds, pressed ? Border3DStyle.Sunken : Border3DStyle.Raised, ToBorder3DSide(sides));
					break;
				case BorderStyles.HotFlat:
					// HotFlat has three looks: sunken outer edge when pressed, raised inner edge
					// when hot or highlighted, and otherwise a flat frame in the caller's color.
					if(pressed) ControlPaint.DrawBorder3D(g, bounds, Border3DStyle.SunkenOuter, ToBorder3DSide(sides));
					else if(IsActive(state)) ControlPaint.DrawBorder3D(g, bounds, Border3DStyle.RaisedInner, ToBorder3DSide(sides));
					else DrawFrame(g, bounds, sides, color);
					break;
				case BorderStyles.Flat:
				case BorderStyles.UltraFlat:
					// When idle, Flat uses ControlDark and ignores color, while UltraFlat uses the
					// caller's color; both turn Highlight when active.
					DrawFrame(g, bounds, sides, IsActive(state) ? SystemColors.Highlight : (style == BorderStyles.Flat ? SystemColors.ControlDark : color));
					break;
				case BorderStyles.Single:
					DrawFrame(g, bounds, sides, SystemColors.WindowFrame);
					break;
				default:
					DrawFrame(g, bounds, sides, SystemColors.ControlDark);
					break;
			}
		}
		public override string ToString() { return value.ToString(); }
	}
}
