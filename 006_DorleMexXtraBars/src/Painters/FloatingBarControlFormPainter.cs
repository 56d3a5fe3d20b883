/*
 * Adds no behavior of its own to BarControlFormPainter. FloatDockWindowControlFormPainter extends
 * it.
 */
using DorleMex.Utils.Drawing;
using System.Windows.Forms;
using DorleMex.XtraBars;
using DorleMex.XtraBars.ViewInfo;
using DorleMex.XtraBars.Internal;

namespace DorleMex.XtraBars.Painters {
	public class FloatingBarControlFormPainter : BarControlFormPainter {
		public FloatingBarControlFormPainter()
		{
		}
	}
}
