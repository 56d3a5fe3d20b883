using System;
using System.Drawing;

namespace DorleMex.XtraBars {
	/// <summary>
	/// Side of the form a bar is docked to; None means the bar floats in its own window.
	/// </summary>
	public enum BarDockStyle { None, Left, Top, Right, Bottom }
	/// <summary>
	/// Places a bar may go to. All is the value 31 that the designer writes.
	/// </summary>
	[Flags]
	public enum BarCanDockStyle { None = 0, Floating = 1, Left = 2, Top = 4, Right = 8, Bottom = 16, All = 31 }
	/// <summary>
	/// Options of a bar as the designer writes them, e.g. 54 for a main menu (IsMainMenu, UseWholeRow,
	/// DisableClose, MultiLine) and 80 for a toolbar (DisableClose, AllowQuickCustomization).
	/// </summary>
	[Flags]
	public enum BarOptionFlags {
		None = 0, Hidden = 1, IsMainMenu = 2, UseWholeRow = 4, DrawDragBorder = 8,
		DisableClose = 16, MultiLine = 32, AllowQuickCustomization = 64
	}
	public enum BarButtonStyle { Default, Check, DropDown }
	/// <summary>
	/// Standard shows the glyph alone on a bar when the item has one and the caption everywhere else.
	/// </summary>
	public enum BarItemPaintStyle { Standard, Caption, CaptionGlyph, CaptionInMenu }
	public enum BarItemVisibility { Always, Never, OnlyInCustomizing, OnlyInRuntime }
	public enum BarItemBorderStyle { None, Lowered }
	/// <summary>
	/// None keeps the item's Width, Content sizes it to its caption, Spring lets it take the free
	/// space of its row.
	/// </summary>
	public enum BarStaticItemSize { None, Content, Spring }

	public delegate void ItemClickEventHandler(object sender, ItemClickEventArgs e);

	/// <summary>
	/// Lets a handler replace a value the view info is about to use; Value starts as the computed one.
	/// </summary>
	public class BarLinkGetValueEventArgs : EventArgs {
		object value;
		public BarLinkGetValueEventArgs(object value) { this.value = value; }
		public object Value { get { return this.value; } set { this.value = value; } }
	}
	public delegate void BarLinkGetValueEventHandler(object sender, BarLinkGetValueEventArgs e);

	/// <summary>
	/// Something a dock row can hold.
	/// </summary>
	public interface IDockableObject {
		bool UseWholeRow { get; }
		bool CanUseSameRowAs(IDockableObject dockObject);
	}
	/// <summary>
	/// Windows and controls of the bar system; a click inside one of them leaves the open menus open
	/// unless CloseMenuOnClick says otherwise.
	/// </summary>
	public interface IBarObject {
		bool IsBarObject { get; }
		BarManager Manager { get; }
		bool CloseMenuOnClick(Point p);
	}
}
