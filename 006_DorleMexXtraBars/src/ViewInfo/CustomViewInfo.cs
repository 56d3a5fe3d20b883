using System;
using System.Drawing;

namespace DorleMex.XtraBars.ViewInfo {
	public enum ArrowDirection { Up, Down, Left, Right }
	/// <summary>
	/// The edge of an opened link that is left open because its menu touches it there.
	/// </summary>
	public enum DrawEmptyLinkBorder { None, Up, Down }
	public enum RectInfoType { BarBackGround, SubMenuBackGround }
	/// <summary>
	/// Which laid-out links a search looks at: all of them, or only those shown whole.
	/// </summary>
	public enum LinkViewInfoRange { All, Visible }

	/// <summary>
	/// An extra rectangle of a link that is filled with the background of its type.
	/// </summary>
	public class RectInfo {
		public object Info;
		public Rectangle Rect;
		public RectInfoType Type;
		public RectInfo(object info, Rectangle rect, RectInfoType type) {
			this.Info = info;
			this.Rect = rect;
			this.Type = type;
		}
	}

	/// <summary>
	/// Geometry of one painted element, computed by CalcViewInfo for a source object and a rectangle.
	/// </summary>
	public class CustomViewInfo {
		BarDrawParameters drawParameters;
		CustomViewInfo parentViewInfo;
		object sourceObject;
		protected bool ready;
		public CustomViewInfo(BarDrawParameters parameters) { this.drawParameters = parameters; }
		public BarDrawParameters DrawParameters { get { return drawParameters; } }
		public CustomViewInfo ParentViewInfo { get { return parentViewInfo; } set { parentViewInfo = value; } }
		public object SourceObject { get { return sourceObject; } set { sourceObject = value; } }
		public bool IsReady { get { return ready; } }
		public virtual void Clear() { ready = false; }
		public virtual void CalcViewInfo(Graphics g, object sourceObject, Rectangle r) {
			SourceObject = sourceObject;
			ready = true;
		}
	}

	/// <summary>
	/// The links under the mouse, pressed, selected for customization and being edited; the painters
	/// draw each link in the state these name.
	/// </summary>
	public class BarSelectionInfo {
		BarItemLink hotTrackLink, pressedLink, selectedLink, editingLink, dropSelectedLink;
		public BarItemLink HotTrackLink { get { return hotTrackLink; } set { Swap(ref hotTrackLink, value); } }
		public BarItemLink PressedLink { get { return pressedLink; } set { Swap(ref pressedLink, value); } }
		public BarItemLink SelectedLink { get { return selectedLink; } set { Swap(ref selectedLink, value); } }
		public BarItemLink EditingLink { get { return editingLink; } set { Swap(ref editingLink, value); } }
		/// <summary>
		/// The link a dragged link would be dropped before.
		/// </summary>
		public BarItemLink DropSelectedLink { get { return dropSelectedLink; } set { Swap(ref dropSelectedLink, value); } }
		void Swap(ref BarItemLink field, BarItemLink value) {
			if(field == value) return;
			BarItemLink old = field;
			field = value;
			if(old != null && !old.IsDisposed) old.Invalidate();
			if(value != null) value.Invalidate();
		}
		internal void Clear() {
			HotTrackLink = null;
			PressedLink = null;
			DropSelectedLink = null;
		}
	}
}
