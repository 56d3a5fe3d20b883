using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DorleMex.XtraBars.Controls;

namespace DorleMex.XtraBars {
	/// <summary>
	/// A toolbar, main menu or status bar of a manager. It is shown by a control in the dock control of
	/// its DockStyle, or in a floating window when DockStyle is None.
	/// </summary>
	[ToolboxItem(false), DesignTimeVisible(false)]
	public class Bar : IDockableObject, IBarLinksOwner, IDisposable {
		BarManager manager;
		string barName;
		BarDockStyle dockStyle, lastDockStyle;
		BarOptionFlags options;
		BarCanDockStyle canDockStyle;
		Color barColor;
		Brush barColorBrush;
		int dockRow, dockCol, offset, dockedWidth, dockedHeight;
		BarItemLinks itemLinks;
		LinksInfo linksPersistInfo;
		internal Point floatLocation;
		internal Size floatSize;
		internal bool canCloseMenu;
		bool isDragging, disposed;
		CustomBarControl barControl;
		DockedBarControl dockedControl;
		FloatFormBarControl floatControl;

		public Bar() : this(null, "") { }
		public Bar(BarManager manager, string barName)
			: this(manager, barName, BarDockStyle.Top, BarOptionFlags.None, Rectangle.Empty, null, Point.Empty, 0, BarCanDockStyle.All, Color.Empty, -1, -1) { }
		/// <summary>
		/// The form the designer writes: dockPos is the column (X) and row (Y) in the dock control,
		/// floatRect the window of the floating bar, dockedWidth and dockedHeight a fixed size of the
		/// docked bar (-1 sizes it to its links).
		/// </summary>
		public Bar(BarManager manager, string barName, BarDockStyle dockStyle, BarOptionFlags options, Rectangle floatRect, LinksInfo linksInfo, Point dockPos, int offset, BarCanDockStyle canDockStyle, Color barColor, int dockedWidth, int dockedHeight) {
			this.itemLinks = new BarItemLinks(this);
			this.barName = barName == null ? "" : barName;
			this.dockStyle = dockStyle;
			this.lastDockStyle = dockStyle == BarDockStyle.None ? BarDockStyle.Top : dockStyle;
			this.options = options;
			this.floatLocation = floatRect.Location;
			this.floatSize = floatRect.Size;
			this.dockCol = dockPos.X;
			this.dockRow = dockPos.Y;
			this.offset = offset;
			this.canDockStyle = canDockStyle;
			this.barColor = barColor;
			this.dockedWidth = dockedWidth;
			this.dockedHeight = dockedHeight;
			this.canCloseMenu = true;
			this.linksPersistInfo = linksInfo;
			if(manager != null) manager.Bars.Add(this);
		}
		public BarManager Manager { get { return manager; } }
		internal void SetManager(BarManager manager) { this.manager = manager; }
		public string BarName { get { return barName; } set { barName = value == null ? "" : value; if(BarControl != null) BarControl.Invalidate(); } }
		public string Name { get { return BarName; } set { BarName = value; } }
		public BarDockStyle DockStyle {
			get { return dockStyle; }
			set {
				if(dockStyle == value) return;
				if(value != BarDockStyle.None) lastDockStyle = value;
				dockStyle = value;
				UpdateDocking();
			}
		}
		public BarOptionFlags Options {
			get { return options; }
			set {
				if(options == value) return;
				options = value;
				UpdateDocking();
				if(BarControl != null) BarControl.LayoutChanged();
			}
		}
		public BarCanDockStyle CanDockStyle { get { return canDockStyle; } set { canDockStyle = value; } }
		public int DockRow { get { return dockRow; } set { dockRow = value; } }
		public int DockCol { get { return dockCol; } set { dockCol = value; } }
		public int Offset { get { return offset; } set { offset = value; } }
		public int DockedWidth { get { return dockedWidth; } }
		public int DockedHeight { get { return dockedHeight; } }
		public Color BarColor {
			get { return barColor; }
			set {
				barColor = value;
				if(barColorBrush != null) barColorBrush.Dispose();
				barColorBrush = null;
				if(BarControl != null) BarControl.Invalidate();
			}
		}
		/// <summary>
		/// The brush of the bar's background: its own colour, else the manager's.
		/// </summary>
		public Brush RealBackBrush {
			get {
				if(barColor.IsEmpty) return Manager.DrawParameters.BarBackBrush;
				if(barColorBrush == null) barColorBrush = new SolidBrush(barColor);
				return barColorBrush;
			}
		}
		public Point FloatLocation { get { return floatLocation; } set { floatLocation = value; } }
		public Size FloatSize { get { return floatSize; } }
		/// <summary>
		/// Shown bar; the value is the Hidden option reversed.
		/// </summary>
		public bool Visible {
			get { return (Options & BarOptionFlags.Hidden) == 0; }
			set { Options = value ? Options & ~BarOptionFlags.Hidden : Options | BarOptionFlags.Hidden; }
		}
		public bool IsMainMenu { get { return (Options & BarOptionFlags.IsMainMenu) != 0; } }
		public bool MultiLine { get { return (Options & BarOptionFlags.MultiLine) != 0; } }
		public bool UseWholeRow { get { return (Options & BarOptionFlags.UseWholeRow) != 0; } }
		public bool DrawDragBorder { get { return (Options & BarOptionFlags.DrawDragBorder) != 0; } }
		public bool AllowQuickCustomization { get { return (Options & BarOptionFlags.AllowQuickCustomization) != 0; } }
		public bool DisableClose { get { return (Options & BarOptionFlags.DisableClose) != 0; } }
		public BarItemLinks ItemLinks { get { return itemLinks; } }
		public int LinkCount { get { return ItemLinks.Count; } }
		public LinksInfo LinksPersistInfo {
			get { return linksPersistInfo; }
			set {
				linksPersistInfo = value;
				if(Manager != null && !Manager.IsInitializing) CreateLinks();
			}
		}
		internal void CreateLinks() {
			if(linksPersistInfo != null) linksPersistInfo.CreateLinks(ItemLinks);
		}
		public BarItemLink AddItem(BarItem item) { return ItemLinks.Add(item); }
		public BarItemLink InsertItem(BarItemLink beforeLink, BarItem item) { return ItemLinks.Insert(beforeLink, item); }
		public void ClearLinks() { ItemLinks.Clear(); }
		/// <summary>
		/// The control that shows the bar now, docked or floating.
		/// </summary>
		public CustomBarControl BarControl { get { return barControl; } }
		internal bool IsDragging {
			get { return isDragging; }
			set {
				if(isDragging == value) return;
				isDragging = value;
				if(!isDragging) EndMoving();
			}
		}
		bool IDockableObject.UseWholeRow { get { return UseWholeRow; } }
		public bool CanUseSameRowAs(IDockableObject dockObject) {
			if(dockObject == this) return true;
			return !UseWholeRow && !dockObject.UseWholeRow;
		}
		BarManager IBarLinksOwner.Manager { get { return Manager; } }
		bool IBarLinksOwner.IsLinksInMenu { get { return false; } }
		void IBarLinksOwner.OnLinksChanged() { if(BarControl != null) BarControl.LayoutChanged(); }

		/// <summary>
		/// Floats a docked bar, or docks a floating one back where it was.
		/// </summary>
		public void SwitchDockStyle() {
			if(DockStyle == BarDockStyle.None) {
				if(CanDock(lastDockStyle)) DockStyle = lastDockStyle;
				return;
			}
			if((CanDockStyle & BarCanDockStyle.Floating) == 0) return;
			if(BarControl != null && BarControl.IsHandleCreated) floatLocation = BarControl.PointToScreen(Point.Empty);
			DockStyle = BarDockStyle.None;
		}
		internal bool CanDock(BarDockStyle style) {
			switch(style) {
				case BarDockStyle.Left: return (CanDockStyle & BarCanDockStyle.Left) != 0;
				case BarDockStyle.Top: return (CanDockStyle & BarCanDockStyle.Top) != 0;
				case BarDockStyle.Right: return (CanDockStyle & BarCanDockStyle.Right) != 0;
				case BarDockStyle.Bottom: return (CanDockStyle & BarCanDockStyle.Bottom) != 0;
			}
			return (CanDockStyle & BarCanDockStyle.Floating) != 0;
		}
		/// <summary>
		/// The floating window is being dragged; when the drag ends over a dock control the bar may use,
		/// the bar docks there.
		/// </summary>
		public void StartMoving(Form form) {
			IsDragging = true;
		}
		void EndMoving() {
			if(Manager == null || DockStyle != BarDockStyle.None || !Manager.DockingEnabled) return;
			Point p = Control.MousePosition;
			foreach(BarDockControl dc in Manager.DockControls) {
				if(!dc.IsHandleCreated || !dc.Visible || !CanDock(dc.DockStyle)) continue;
				Rectangle r = dc.RectangleToScreen(dc.ClientRectangle);
				// An empty dock control still takes a bar dropped along its edge.
				r.Inflate(dc.IsVertical ? 8 : 0, dc.IsVertical ? 0 : 8);
				if(!r.Contains(p)) continue;
				Point pc = dc.PointToClient(p);
				this.dockRow = dc.GetRowIndexAt(pc);
				this.dockCol = int.MaxValue;
				DockStyle = dc.DockStyle;
				return;
			}
		}
		/// <summary>
		/// Puts the bar where its DockStyle and Visible say: into a row of its dock control or into a
		/// floating window. The docked control and the floating window are kept for the next switch,
		/// as the switch may come from one of their own events.
		/// </summary>
		internal void UpdateDocking() {
			if(Manager == null || Manager.IsInitializing || disposed) return;
			if(Manager.Form == null) return;
			if(DockStyle == BarDockStyle.None) {
				if(dockedControl != null && dockedControl.DockControl != null) {
					dockedControl.CloseMenu();
					dockedControl.DockControl.RemoveBar(this);
				}
				if(floatControl == null && Visible) floatControl = new FloatFormBarControl(Manager, this, this);
				barControl = floatControl;
				if(floatControl != null) floatControl.DoSetVisible(Visible);
				return;
			}
			if(floatControl != null) {
				floatControl.CloseMenu();
				floatControl.DoSetVisible(false);
			}
			BarDockControl dc = Manager.DockControls[DockStyle];
			if(dc == null) return;
			if(dockedControl == null) dockedControl = new DockedBarControl(Manager, this);
			if(dockedControl.DockControl != dc) {
				if(dockedControl.DockControl != null) dockedControl.DockControl.RemoveBar(this);
				dc.AddBar(this, dockedControl);
			}
			barControl = dockedControl;
			dockedControl.Visible = Visible;
			dc.LayoutChanged();
		}
		internal void DestroyBarControl() {
			barControl = null;
			if(dockedControl != null) {
				dockedControl.CloseMenu();
				if(dockedControl.DockControl != null) dockedControl.DockControl.RemoveBar(this);
				dockedControl.Dispose();
				dockedControl = null;
			}
			if(floatControl != null) {
				floatControl.CloseMenu();
				if(floatControl.HasForm) floatControl.Form.Dispose();
				floatControl.Dispose();
				floatControl = null;
			}
		}
		public void Dispose() {
			if(disposed) return;
			DestroyBarControl();
			disposed = true;
			ItemLinks.Clear();
			if(Manager != null) Manager.Bars.Remove(this);
			if(barColorBrush != null) barColorBrush.Dispose();
		}
		public override string ToString() { return BarName; }
	}

	/// <summary>
	/// The bars of a manager, in the order they were added.
	/// </summary>
	public class Bars : CollectionBase {
		BarManager manager;
		internal Bars(BarManager manager) { this.manager = manager; }
		public Bar this[int index] { get { return (Bar)List[index]; } }
		public Bar this[string name] {
			get {
				foreach(Bar bar in this) if(bar.BarName == name) return bar;
				return null;
			}
		}
		/// <summary>
		/// A bar made with this manager is in the list already and is not added twice.
		/// </summary>
		public int Add(Bar bar) {
			if(List.Contains(bar)) return List.IndexOf(bar);
			return List.Add(bar);
		}
		public void AddRange(Bar[] bars) { foreach(Bar bar in bars) Add(bar); }
		public void Remove(Bar bar) { if(List.Contains(bar)) List.Remove(bar); }
		public bool Contains(Bar bar) { return List.Contains(bar); }
		public int IndexOf(Bar bar) { return List.IndexOf(bar); }
		protected override void OnInsertComplete(int index, object value) {
			Bar bar = (Bar)value;
			bar.SetManager(manager);
			if(!manager.IsInitializing) {
				bar.CreateLinks();
				bar.UpdateDocking();
			}
		}
		protected override void OnRemoveComplete(int index, object value) {
			((Bar)value).DestroyBarControl();
		}
	}
}
