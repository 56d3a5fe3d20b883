using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using DorleMex.Utils;
using DorleMex.Utils.Paint;
using DorleMex.XtraEditors;
using DorleMex.XtraEditors.Controls;
using DorleMex.XtraEditors.Persistent;

namespace DorleMex.XtraEditors.Controls {
	public class CalcButton {
		public Rectangle place;
		public bool pressed;
		public bool flat;
		public bool rndRect;
		public bool focused;
		public Color faceColor, textColor;
		public string caption;
		public long userData;
		/// <summary>
		/// Initializes a new instance of the <see cref="T:CalcButton"></see> class.
		/// </summary>
		public CalcButton() : this(Rectangle.Empty) {
		}
		/// <summary>
		/// Initializes a new instance of the <see cref="T:CalcButton"></see> class.
		/// </summary>
		/// <param name="l">A Int32 representing the left canvas coordinate of the calculator button.</param>
		/// <param name="t">A Int32 representing the top canvas coordinate of the calculator button.</param>
		/// <param name="w">A Int32 representing the calculator button width.</param>
		/// <param name="h">A Int32 representing the calculator button height.</param>
		public CalcButton(int l, int t, int w, int h) : this(new Rectangle(l, t, w, h)) {
		}
		/// <summary>
		/// Initializes a new instance of the <see cref="T:CalcButton"></see> class.
		/// </summary>
		/// <param name="r">A System.Drawing.Rectangle representing the location of the calcutation button.</param>
		public CalcButton(Rectangle r) {
			place = r;
			pressed = false;
			rndRect = false;
			// New buttons are flat and focused, so DrawButton draws the thin border by default.
			focused = true;
			flat = true;
			faceColor = SystemColors.Control;
			textColor = SystemColors.ControlText;
			userData = 0;
			caption = "";
		}
		/// <summary>
		/// Provides the appearance and layout for the <see cref="P:CalcButton"></see>.
		/// </summary>
		/// <param name="g">The Graphics used to paint the item.</param>
		/// <param name="font">An object describing the text formatting when a cell is painted (the font that is used to display the value if no cell style is selected).</param>
		public void OnDraw(Graphics g, Font font) {
            DrawButton(g, font);
		}
		/// <summary>
		/// Provides the appearance and layout that is determined by a specific style.
		/// </summary>
		///<param name="g">The Graphics used to paint the item.</param>
		/// <param name="pen">The pen object that is used to style a border.</param>
		/// <param name="r">The bounds where the border should be styled.</param>
		/// <param name="w">An Int32 representing the border width.</param>
		/// <param name="h">An Int32 representing the border height.</param>
		public static void RoundRect(Graphics g, Pen pen, Rectangle r, int w, int h) {
			// Nothing is drawn if the corners cannot fit. For example, w=5 needs r.Width of at
			// least 10.
			if(2*w > r.Width || 2*h > r.Height)
				return;
			Rectangle[] r1 = new Rectangle[4];
			// The four 1-pixel edge strips leave w or h free at each end for the arcs. For
			// example, with r of 20x10 and w=h=3, the side strips are 4 high and the top and
			// bottom strips are 14 wide.
			r1[0] = new Rectangle(r.Left, r.Top + h, 1, r.Height - 2*h);
			r1[1] = new Rectangle(r.Right - 1, r.Top + h, 1, r.Height - 2*h);
			r1[2] = new Rectangle(r.Left + w, r.Top, r.Width - 2*w, 1);
			r1[3] = new Rectangle(r.Left + w, r.Bottom - 1, r.Width - 2*w, 1);
			g.FillRectangles(new SolidBrush(pen.Color), r1);
			g.DrawArc(pen, r.Left, r.Top, 2*w, 2*h, 180, 90);
			g.DrawArc(pen, r.Right - 2*w, r.Top, 2*w, 2*h, 270, 90);
			// The bottom arcs start one pixel higher so that they meet the bottom strip at
			// r.Bottom-1.
			g.DrawArc(pen, r.Right - 2*w, r.Bottom - 2*h - 1, 2*w, 2*h, 0, 90);
			g.DrawArc(pen, r.Left, r.Bottom - 2*h - 1, 2*w, 2*h, 90, 90);
		}
		/// <summary>
		/// Provides the appearance and layout for the <see cref="P:CalcButton"></see>.
		/// </summary>
		/// <param name="g">The Graphics used to paint the item.</param>
		/// <param name="font">An object describing the text formatting when a cell is painted (the font that is used to display the value if no cell style is selected).</param>
		protected virtual void DrawButton(Graphics g, Font font) {
			// An empty place means the button is not laid out, so nothing is painted.
			if(place.IsEmpty)
				return;
			XPaint.Graphics.FillRectangle(g, new SolidBrush(faceColor), place);
			// Raised buttons get a full 3D border. Flat buttons get a light one only when focused.
			if(!flat)
				ControlPaint.DrawBorder3D(g, place, pressed ? Border3DStyle.Sunken : Border3DStyle.Raised);
			else if(focused)
				ControlPaint.DrawBorder3D(g, place, pressed ? Border3DStyle.SunkenOuter : Border3DStyle.RaisedInner);
			Rectangle trect;
			// A pressed caption is shifted right and down to look sunken.
			if (pressed) 
				trect = new Rectangle(place.Left + 1, place.Top + 2,
					place.Width - 1, place.Height - 2);
			else
				trect = new Rectangle(place.Left - 1, place.Top,
					place.Width + 1, place.Height);
			if(rndRect) {
				Rectangle r = Rectangle.Inflate(place, -3, -3);
				// The corner radius is half the shorter side, so the ends become semicircles. For
				// example, a 30x20 place inflates to 24x14, which gives d=7.
				int d = Math.Min(r.Width, r.Height)/2;
				if(pressed)
					r.Offset(1, 1);
				RoundRect(g, SystemPens.ControlDark, r, d, d);
			}
			StringFormat sf = new StringFormat();
			sf.Alignment = StringAlignment.Center;
			sf.LineAlignment = StringAlignment.Center;
			g.DrawString(caption, font, new SolidBrush(textColor), trect, sf);
		}
	}
}
