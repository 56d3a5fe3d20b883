/*
 * Typed list of bar dock controls: the int indexer casts each entry, and the dock-style indexer
 * returns the first entry with that style, or null.
 */
using System.Windows.Forms;
using System.ComponentModel;
using System.Collections;

namespace DorleMex.XtraBars.Docking {
	[ToolboxItem(false), TypeConverter(typeof(ExpandableObjectConverter))]
	public class BarDockControls : ArrayList {
		public new BarDockControl this[int index] { get { return (BarDockControl)base[index]; } }
		public BarDockControl this[BarDockStyle dockStyle] {
			get {
				foreach(BarDockControl c in this) if(c.DockStyle == dockStyle) return c;
				return null;
			}
		}
		public BarDockControls() { }
	}
}
