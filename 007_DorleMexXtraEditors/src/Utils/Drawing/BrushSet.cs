using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;

namespace DorleMex.Utils.Drawing {
	/// <summary>
	/// A colour with its solid brush.
	/// </summary>
	public class BrushInfo {
		Color color;
		Brush brush;
		public BrushInfo(Color color) { this.color = color; }
		public Color Color { get { return color; } }
		public Brush Brush {
			get {
				if(brush == null) brush = new SolidBrush(color);
				return brush;
			}
		}
	}
	/// <summary>
	/// The shades of one colour that buttons and borders are drawn with.
	/// </summary>
	public class BrushSet {
		public readonly BrushInfo Normal, Dark, DarkDark, Light, LightLight, Inverted;
		public BrushSet(Color color) {
			Normal = new BrushInfo(color);
			Dark = new BrushInfo(ControlPaint.Dark(color));
			DarkDark = new BrushInfo(ControlPaint.DarkDark(color));
			Light = new BrushInfo(ControlPaint.Light(color));
			LightLight = new BrushInfo(ControlPaint.LightLight(color));
			Inverted = new BrushInfo(Color.FromArgb(color.A, 255 - color.R, 255 - color.G, 255 - color.B));
		}
	}
	/// <summary>
	/// One BrushSet per colour, built on first use and kept.
	/// </summary>
	public class BrushSetCollection {
		static Hashtable sets = new Hashtable();
		public static BrushSet GetItem(Color color) {
			lock(sets) {
				BrushSet set = sets[color] as BrushSet;
				if(set == null) {
					set = new BrushSet(color);
					sets[color] = set;
				}
				return set;
			}
		}
	}
}
