/*
 * Holds one row of dockable objects inside a dock control and finds each object's bar control
 * among that dock control's child controls by matching its Bar. Add, Insert and Remove ignore
 * duplicates and absent objects, and each real change calls the dock control's DockRowChanged so
 * it can lay the row out again. Replace swaps an entry in place without that notification.
 * CanAddDockable decides whether a new object may share the row.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using DorleMex.XtraBars;
using DorleMex.Utils;
using DorleMex.XtraBars.Utils;
using DorleMex.XtraBars.Controls;

namespace DorleMex.XtraBars.Docking {
	public class DockRow {
		ArrayList objects;
		BarDockControl dockControl;
		internal Rectangle rowRect;
		ArrayList objectRects;
		internal DockRow(BarDockControl dockControl) { this.dockControl = dockControl; this.rowRect = Rectangle.Empty; this.objects = new ArrayList(); this.objectRects = new ArrayList(); }
		public ArrayList ObjectRects { get { return this.objectRects; } }
		public Rectangle RowRect { get { return this.rowRect; } }
		public IDockableObject this[int index] { get { return this.objects[index] as IDockableObject; } }
		public BarDockControl DockControl { get { return this.dockControl; } }
		/// <summary>
		/// Empty when the object isn't in this row or has no matching bar control; the bounds are
		/// read from the control itself.
		/// </summary>
		public Rectangle GetDockableRectangle(IDockableObject dockObject) { CustomBarControl barControl = GetBarControl(dockObject); if(barControl == null) return Rectangle.Empty; return barControl.Bounds; }
		public void SetDockableRectangle(IDockableObject dockObject, Rectangle newRect) { CustomBarControl barControl = GetBarControl(dockObject); if(barControl == null) return; barControl.Bounds = newRect; }
		public CustomBarControl GetBarControl(IDockableObject dockObject) {
			if(!Contains(dockObject)) return null;
			// The object casts make this a reference comparison, so a control matches only when
			// its Bar is the very same object.
			foreach(CustomBarControl res in DockControl.Controls) if((object)res.Bar == (object)dockObject) return res;
			return null;
		}
		/// <summary>
		/// An empty row accepts anything; a row whose first object uses the whole row accepts
		/// nothing; otherwise the first object and the newcomer must both agree to share.
		/// </summary>
		public bool CanAddDockable(IDockableObject dockObject) {
			if(this.objects.Count == 0) return true;
			if(this[0].UseWholeRow) return false;
			if(Contains(dockObject)) return false;
			if(this[0].CanUseSameRowAs(dockObject) && dockObject.CanUseSameRowAs(this[0])) return true;
			return false;
		}
		public int ObjectCount { get { return this.objects.Count; } }
		public int Add(IDockableObject dockObject) { if(Contains(dockObject)) return IndexOf(dockObject); int res = this.objects.Add(dockObject); Changed(); return res; }
		public void Remove(IDockableObject dockObject) { if(!Contains(dockObject)) return; this.objects.Remove(dockObject); Changed(); }
		public void Insert(int index, IDockableObject dockObject) { if(Contains(dockObject)) return; this.objects.Insert(index, dockObject); Changed(); }
		public bool Contains(IDockableObject dockObject) { return this.objects.Contains(dockObject); }
		public int IndexOf(IDockableObject dockObject) { return this.objects.IndexOf(dockObject); }
		internal void Replace(IDockableObject dockObject, IDockableObject newObject) { int index = IndexOf(dockObject); if(index < 0) return; this.objects[index] = newObject; }
		protected virtual void Changed() { DockControl.DockRowChanged(this); }
	}
}
