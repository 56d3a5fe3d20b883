/*
 * Declares the enums, event delegates and small interfaces shared by the editor controls. Of
 * these, the spin editor code reads SpinStyles, and the second namespace adds the progress bar's
 * orientation and style choices. Most are plain value lists with no behaviour of their own.
 */
namespace DorleMex.XtraEditors.Controls {
	using System;
	using DorleMex.XtraEditors;
	using DorleMex.XtraEditors.Persistent;
	using DorleMex.XtraEditors.ViewInfo;
	using System.Drawing;

	/// <summary>
	/// Horizontal stacks the spin halves as up over down. Vertical splits them side by side as left
	/// and right and gives the button double size.
	/// </summary>
	public enum SpinStyles { Horizontal, Vertical }
	public enum TextEditStyles { Standard, DisableTextEditor }
	public enum CheckStyles { 
		Standard = -2, Radio = -1, 
		Style1 = 0, Style2 = 1, Style3 = 2, Style4 = 3, Style5 = 4, 
		Style6 = 5, Style7 = 6, Style8 = 7, Style9 = 8, Style10 = 9,
		Style11 = 10, Style12 = 11, Style13 = 12, Style14 = 13, Style15 = 14, Style16 = 15,
		UserDefined = 16 
	}
	public enum CheckAlignStyles { RightText, NoText, LeftText }
	public enum StyleIndeterminate { Unchecked = 0, Inactive = 1, InactiveChecked = 2 }
	public enum CalcButtonStyle { Standard, Soft, Flat }
	public enum DateOnError { Undo, Today }
	public enum CellViewStyle { Standard, Flat, UltraFlat }

	public enum PictureSizeMode { Clip, Stretch, Zoom, StretchHorizontal, StretchVertical } 

	public enum ShowDropDown { Never = 0, SingleClick = 1, DoubleClick = 2 }

	public enum ButtonTypes { Default, Spin }

	/// <summary>
	/// Values other than None are distinct powers of two, so they can be combined with a bitwise or
	/// and tested one at a time.
	/// </summary>
	internal enum MaskDirectives{ None = 0, ReverseDir = 1, LowerCase = 2, UpperCase = 4 }

	public enum MaskType { None, Simple, Regular }
	public delegate void ChangeEventHandler(object sender, ChangeEventArgs e);
	public delegate void ButtonClickEventHandler(object sender, ButtonClickEventArgs e);
	public delegate void ButtonPressedEventHandler(object sender, ButtonPressedEventArgs e);
	public delegate void ProcessNewValueEventHandler(object sender, ProcessNewValueEventArgs e);
	public delegate void GetNotInListValueEventHandler(object sender, GetNotInListValueEventArgs e);
	public delegate void CloseUpEventHandler(object sender, CloseUpEventArgs e);
	public delegate void RefreshFocusEventHandler(EventArgs e);

	public enum LookUpFormatType { None, DateTime, Numeric}

	public interface IPictureMenu{
		Image Image { get; set; }
	}
	public interface IPersisters {
		PersistentBaseEdit Properties { get; }
	}

	/// <summary>
	/// With no access modifier, this enum is internal.
	/// </summary>
	enum ItemState { Unchanged, Deleted, Added }
	internal delegate void  TabChangedEventHandler(TabPageInfo old, TabPageInfo cur); 
}
namespace DorleMex.XtraEditors.Persistent {
	public enum ProgressKind { Horizontal, Vertical }
	public enum ProgressViewStyle { Solid, Broken }
}
