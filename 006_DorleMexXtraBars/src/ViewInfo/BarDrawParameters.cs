/*
 * Builds, at construction, the brushes, pens and string formats that a bar manager's painters and
 * view infos share. Their colours come from SystemColors, either directly or blended through
 * BarColors. The public int fields are the sizes the layouts read, and the string formats set how
 * captions and shortcuts are drawn. Dispose releases the brushes and pens made here.
 */
using System;
using System.Drawing;
using System.Drawing.Text;
using DorleMex.XtraBars.Styles;

namespace DorleMex.XtraBars.ViewInfo {
	/// <summary>
	/// Sizes, brushes and string formats the view infos and painters of one manager share, in a flat
	/// style made from the system colours: a light highlight framed with the selection colour and a
	/// shaded glyph column in menus.
	/// </summary>
	public class BarDrawParameters : IDisposable {
		BarManager manager;
		/// <summary>
		/// The selection state read through SelectionInfo is created with this object and lives as
		/// long as it does.
		/// </summary>
		BarSelectionInfo selectionInfo = new BarSelectionInfo();
		/// <summary>
		/// BarArrowWidth plus 2 is the length of the quick customization link on a bar.
		/// SubMenuArrowWidth is kept free at the right of every menu line.
		/// </summary>
		public int BarArrowWidth = 11, BarRealArrowWidth = 5, SubMenuArrowWidth = 12, SubMenuRealArrowWidth = 5;
		public int BarCaptionGlyphIndent = 3, SubMenuGlyphHorzIndent = 3, ImageShadowIndent = 1;
		public int BarItemHorzIndent = 4, BarItemVertIndent = 3, SubMenuItemHorzIndent = 6, SubMenuItemVertIndent = 3;
		public int BarControlFormBorderIndent = 3, FloatingShadowSize = 4;
		/// <summary>
		/// The bar layout starts links after BarIndent plus BarDragBorderWidth, 2 + 7 = 9 pixels
		/// when a drag border is shown. It puts BarSeparatorWidth before a link that begins a
		/// group, and menus use SubMenuSeparatorHeight and SubMenuShortCutIndent the same way.
		/// </summary>
		public int BarIndent = 2, BarDragBorderWidth = 7, BarSeparatorWidth = 6, SubMenuSeparatorHeight = 7, SubMenuBorderIndent = 2, SubMenuShortCutIndent = 20;
		public bool BarControlFormHasShadow = true;
		/// <summary>
		/// Each brush and pen is made in CreateResources and released in Dispose, so one added here
		/// has to go into both.
		/// </summary>
		public Brush BarBackBrush, BarItemForeBrush, BarItemDisabledForeBrush, BarItemHighLightBackBrush, BarItemPressedBackBrush,
			BarItemCheckedBackBrush, BarItemCheckedPressedBackBrush, BarNonRecentItemBackBrush, SubMenuBackGroundBrush,
			SubMenuGlyphBackGroundBrush, FloatingWindowBrush, FloatingCaptionBrush, FloatingCaptionForeBrush;
		public Pen BarItemHighLightBorderPen, FloatingBorderPen, BarExpandMarkPen, SeparatorPen, SeparatorLightPen, DragBorderPen, ItemBorderDarkPen, ItemBorderLightPen;
		public StringFormat SingleLineStringFormat, SingleLineVerticalStringFormat, ShortCutStringFormat;
		/// <summary>
		/// Resources are built at once, so their colours are those of the system scheme at that
		/// moment.
		/// </summary>
		public BarDrawParameters(BarManager manager) {
			this.manager = manager;
			CreateResources();
		}
		public BarManager Manager { get { return manager; } }
		public BarSelectionInfo SelectionInfo { get { return selectionInfo; } }
		void CreateResources() {
			Color control = SystemColors.Control, highlight = SystemColors.Highlight;
			BarBackBrush = new SolidBrush(control);
			BarItemForeBrush = new SolidBrush(SystemColors.ControlText);
			BarItemDisabledForeBrush = new SolidBrush(SystemColors.GrayText);
			// The state backgrounds are BarColors blends of the selection and window colours, for
			// example 30% selection for hot tracking and 50% for pressed.
			BarItemHighLightBackBrush = new SolidBrush(BarColors.HighLightBack);
			BarItemPressedBackBrush = new SolidBrush(BarColors.PressedBack);
			BarItemCheckedBackBrush = new SolidBrush(BarColors.CheckedBack);
			BarItemCheckedPressedBackBrush = new SolidBrush(BarColors.CheckedPressedBack);
			SubMenuBackGroundBrush = new SolidBrush(BarColors.MenuBack);
			// The menu glyph column uses the plain control colour against the blended menu
			// background.
			SubMenuGlyphBackGroundBrush = new SolidBrush(control);
			BarNonRecentItemBackBrush = new SolidBrush(BarColors.NonRecentBack);
			FloatingWindowBrush = new SolidBrush(BarColors.MenuBack);
			FloatingCaptionBrush = new SolidBrush(SystemColors.ControlDark);
			FloatingCaptionForeBrush = new SolidBrush(SystemColors.ControlLightLight);
			BarItemHighLightBorderPen = new Pen(highlight);
			FloatingBorderPen = new Pen(SystemColors.ControlDarkDark);
			BarExpandMarkPen = new Pen(SystemColors.ControlText);
			SeparatorPen = new Pen(SystemColors.ControlDark);
			SeparatorLightPen = new Pen(SystemColors.ControlLightLight);
			DragBorderPen = new Pen(SystemColors.ControlDark);
			ItemBorderDarkPen = new Pen(SystemColors.ControlDark);
			ItemBorderLightPen = new Pen(SystemColors.ControlLightLight);
			// UpdateFonts runs last; it only replaces the string formats.
			UpdateFonts();
		}
		/// <summary>
		/// Captions are one line, centred vertically, with the mnemonic underlined.
		/// </summary>
		internal void UpdateFonts() {
			SingleLineStringFormat = new StringFormat(StringFormatFlags.NoWrap);
			SingleLineStringFormat.LineAlignment = StringAlignment.Center;
			SingleLineStringFormat.HotkeyPrefix = HotkeyPrefix.Show;
			SingleLineStringFormat.Trimming = StringTrimming.EllipsisCharacter;
			// The vertical format is cloned from the finished single-line one. It keeps the
			// centring, the underlined mnemonic and the ellipsis, and only adds the vertical
			// direction.
			SingleLineVerticalStringFormat = (StringFormat)SingleLineStringFormat.Clone();
			SingleLineVerticalStringFormat.FormatFlags |= StringFormatFlags.DirectionVertical;
			// Shortcut text gets only no-wrap and vertical centring; with no hotkey prefix set, an
			// ampersand in it is drawn as it stands.
			ShortCutStringFormat = new StringFormat(StringFormatFlags.NoWrap);
			ShortCutStringFormat.LineAlignment = StringAlignment.Center;
		}
		public void Dispose() {
			foreach(Brush b in new Brush[] { BarBackBrush, BarItemForeBrush, BarItemDisabledForeBrush, BarItemHighLightBackBrush, BarItemPressedBackBrush,
				BarItemCheckedBackBrush, BarItemCheckedPressedBackBrush, BarNonRecentItemBackBrush, SubMenuBackGroundBrush, SubMenuGlyphBackGroundBrush,
				FloatingWindowBrush, FloatingCaptionBrush, FloatingCaptionForeBrush }) b.Dispose();
			foreach(Pen p in new Pen[] { BarItemHighLightBorderPen, FloatingBorderPen, BarExpandMarkPen, SeparatorPen, SeparatorLightPen, DragBorderPen, ItemBorderDarkPen, ItemBorderLightPen }) p.Dispose();
		}
	}
}
