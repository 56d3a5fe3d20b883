using System;
using System.Drawing;

namespace DorleMex.XtraBars.Styles {
	/// <summary>
	/// The flat colours of the bars, mixed from the system colours so they follow the desktop scheme.
	/// </summary>
	public class BarColors {
		BarColors() { }
		/// <summary>
		/// part of a mixed with the rest of b: Blend(black, white, 0.25) is a light grey (191, 191, 191).
		/// </summary>
		public static Color Blend(Color a, Color b, double part) {
			return Color.FromArgb((int)(a.R * part + b.R * (1 - part)), (int)(a.G * part + b.G * (1 - part)), (int)(a.B * part + b.B * (1 - part)));
		}
		public static Color HighLightBack { get { return Blend(SystemColors.Highlight, SystemColors.Window, 0.3); } }
		public static Color PressedBack { get { return Blend(SystemColors.Highlight, SystemColors.Window, 0.5); } }
		public static Color CheckedBack { get { return Blend(SystemColors.Highlight, SystemColors.Window, 0.15); } }
		public static Color CheckedPressedBack { get { return Blend(SystemColors.Highlight, SystemColors.Window, 0.4); } }
		public static Color MenuBack { get { return Blend(SystemColors.Window, SystemColors.Control, 0.8); } }
		public static Color NonRecentBack { get { return Blend(SystemColors.ControlDark, SystemColors.Control, 0.4); } }
	}
}
