/*
 * Implements the drop-down of a color editor with three tabs. The Custom tab paints an 8-by-8 grid
 * of color cells itself, and the Web and System tabs share one ColorListBox with a companion
 * vertical scroll bar. The first 48 cells hold fixed preset colors and the last 16 mirror
 * Properties.CustomColors, which a right-click can edit through a ColorDialog. Mouse, keyboard and
 * tab switches all act on FocusedCell or on the list box selection; StoreResult copies the chosen
 * color into the editor, and RaiseCloseUp ends the popup with an accept flag. On ShowPopup the
 * editor's value is looked up in the System, Web and Custom sets, in that order, to pick the
 * starting tab and item.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Resources;
using DorleMex.XtraEditors.Controls;
using DorleMex.XtraEditors;
using DorleMex.Utils;
using DorleMex.Utils.Paint;
using DorleMex.XtraEditors.Persistent;

namespace DorleMex.XtraEditors.Controls
{
	public partial class ColorPopup : PopupBaseControl
	{
		ColorListBox lbColors;
		TabControl tabControl;
		XtraVScrollBar vScrollBar;
		/// <summary>
		/// Cell that carries the focus rectangle on the Custom tab; null means no cell is focused,
		/// for example after a click between cells.
		/// </summary>
		private CustomColorItem focusedCell;
		/// <summary>
		/// Backing value for the Color property; only the right-click ColorDialog path assigns it.
		/// </summary>
		private Color color;
		/// <summary>
		/// Requested cell size after the clamping done in the CellSize setter.
		/// </summary>
		private System.Drawing.Size cellSize;

		protected override void FocusEditor()
		{
			editor.Focus();
		}


		public ColorPopup(PopupBase be) : base(be)
		{
		}

		/// <summary>
		/// Detaches the list box, tab control and scroll bar handlers this popup listens with, so
		/// those controls no longer call back into it.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			base.Dispose (disposing);
			if(disposing)
			{
				lbColors.SelectedIndexChanged -= new EventHandler(this.OnListBoxSelectedIndexChanged);
				lbColors.CloseUp -= new CloseUpEventHandler(this.listBoxCloseUp);
				tabControl.TabChanged -= new TabChangedEventHandler(this.OnTabChanged);
				vScrollBar.Scroll -= new ScrollEventHandler(this.OnVScroll);
				vScrollBar.QueryXPThemeSupport -= new QueryXPThemeSupportEventHandler(this.OnScrollBarQueryXPThemeSupport);
			}
		}

		/// <summary>
		/// Lets the scroll bar follow the editor's theme setting; with no editor the event
		/// arguments keep their default.
		/// </summary>
		protected virtual void OnScrollBarQueryXPThemeSupport(object sender, QueryXPThemeSupportEventArgs e) {
			if(editor != null) e.XPThemeSupport = editor.Properties.RaiseQueryXPThemeSupport();
		}

		/// <summary>
		/// Forwards the list box's close-up to the popup, keeping its accept flag.
		/// </summary>
		protected virtual void listBoxCloseUp(object sender, CloseUpEventArgs e) {
			RaiseCloseUp(e.AcceptValue);
		}


		/// <summary>
		/// Builds the three fixed palettes. CustomClrs holds exactly 48 entries, which fill grid
		/// rows 0 to 5 in row-major order.
		/// </summary>
		private void InitColors() {
			CustomClrs = new Color[] {
										 Color.FromArgb(255, 255, 255),
										 Color.FromArgb(255, 192, 192),
										 Color.FromArgb(255, 224, 192),
										 Color.FromArgb(255, 255, 192),
										 Color.FromArgb(192, 255, 192),
										 Color.FromArgb(192, 255, 255),
										 Color.FromArgb(192, 192, 255),
										 Color.FromArgb(255, 192, 255),
										 Color.FromArgb(224, 224, 224),
										 Color.FromArgb(255, 128, 128),
										 Color.FromArgb(255, 192, 128),

										 Color.FromArgb(255, 255, 128),
										 Color.FromArgb(128, 255, 128),
										 Color.FromArgb(128, 255, 255),
										 Color.FromArgb(128, 128, 255),
										 Color.FromArgb(255, 128, 255),
										 Color.FromArgb(192, 192, 192),
										 Color.FromArgb(255, 0, 0),
										 Color.FromArgb(255, 128, 0),
										 Color.FromArgb(255, 255, 0),
										 Color.FromArgb(0, 255, 0),
										 Color.FromArgb(0, 255, 255),

										 Color.FromArgb(0, 0, 255),
										 Color.FromArgb(255, 0, 255),
										 Color.FromArgb(128, 128, 128),
										 Color.FromArgb(192, 0, 0),
										 Color.FromArgb(192, 64, 0),
										 Color.FromArgb(192, 192, 0),
										 Color.FromArgb(0, 192, 0),
										 Color.FromArgb(0, 192, 192),
										 Color.FromArgb(0, 0, 192),
										 Color.FromArgb(192, 0, 192),
										 Color.FromArgb(64, 64, 64),

										 Color.FromArgb(128, 0, 0),
										 Color.FromArgb(128, 64, 0),
										 Color.FromArgb(128, 128, 0),
										 Color.FromArgb(0, 128, 0),
										 Color.FromArgb(0, 128, 128),
										 Color.FromArgb(0, 0, 128),
										 Color.FromArgb(128, 0, 128),
										 Color.FromArgb(0, 0, 0),
										 Color.FromArgb(64, 0, 0),
										 Color.FromArgb(128, 64, 64),
										 Color.FromArgb(64, 64, 0),

										 Color.FromArgb(0, 64, 0),
										 Color.FromArgb(0, 64, 64),
										 Color.FromArgb(0, 0, 64),
										 Color.FromArgb(64, 0, 64)
									 };

			// Named web colors in the order the Web tab lists them; KnowColor also matches integer
			// edit values against this table.
			WebClrs = new Color[] {
									  Color.Transparent, Color.Black, Color.DimGray, Color.Gray, Color.DarkGray,
									  Color.Silver,	Color.LightGray, Color.Gainsboro, Color.WhiteSmoke,	Color.White,
									  Color.RosyBrown, Color.IndianRed, Color.Brown, Color.Firebrick, Color.LightCoral,
									  Color.Maroon, Color.DarkRed, Color.Red, Color.Snow, Color.MistyRose,
									  Color.Salmon, Color.Tomato, Color.DarkSalmon, Color.Coral, Color.OrangeRed,
									  Color.LightSalmon, Color.Sienna, Color.SeaShell, Color.Chocolate, Color.SaddleBrown,
									  Color.SandyBrown, Color.PeachPuff, Color.Peru, Color.Linen, Color.Bisque,
									  Color.DarkOrange, Color.BurlyWood, Color.Tan, Color.AntiqueWhite, Color.NavajoWhite,
									  Color.BlanchedAlmond, Color.PapayaWhip, Color.Moccasin, Color.Orange, Color.Wheat,
									  Color.OldLace, Color.FloralWhite, Color.DarkGoldenrod, Color.Goldenrod,
									  Color.Cornsilk, Color.Gold, Color.Khaki,
									  Color.LemonChiffon, Color.PaleGoldenrod, Color.DarkKhaki,
									  Color.Beige, Color.LightGoldenrodYellow, Color.Olive, Color.Yellow, Color.LightYellow,
									  Color.Ivory, Color.OliveDrab, Color.YellowGreen, Color.DarkOliveGreen,
									  Color.GreenYellow, Color.Chartreuse, Color.LawnGreen,
									  Color.DarkSeaGreen, Color.ForestGreen,
									  Color.LimeGreen, Color.LightGreen, Color.PaleGreen, Color.DarkGreen, Color.Green,
									  Color.Lime, Color.Honeydew, Color.SeaGreen,
									  Color.MediumSeaGreen, Color.SpringGreen,
									  Color.MintCream, Color.MediumSpringGreen, Color.MediumAquamarine,
									  Color.Aquamarine, Color.Turquoise, Color.LightSeaGreen,
									  Color.MediumTurquoise, Color.DarkSlateGray, Color.PaleTurquoise, Color.Teal,
									  Color.DarkCyan, Color.Aqua, Color.Cyan,
									  Color.LightCyan, Color.Azure, Color.DarkTurquoise, Color.CadetBlue,
									  Color.PowderBlue, Color.LightBlue, Color.DeepSkyBlue, Color.SkyBlue, Color.LightSkyBlue,
									  Color.SteelBlue, Color.AliceBlue, Color.DodgerBlue,
									  Color.SlateGray, Color.LightSlateGray, Color.LightSteelBlue, Color.CornflowerBlue,
									  Color.RoyalBlue, Color.MidnightBlue, Color.Lavender,
									  Color.Navy, Color.DarkBlue, Color.MediumBlue, Color.Blue, Color.GhostWhite,
									  Color.SlateBlue, Color.DarkSlateBlue,
									  Color.MediumSlateBlue, Color.MediumPurple,
									  Color.BlueViolet, Color.Indigo, Color.DarkOrchid, Color.DarkViolet,
									  Color.MediumOrchid, Color.Thistle, Color.Plum, Color.Violet,
									  Color.Purple, Color.DarkMagenta, Color.Magenta, Color.Fuchsia, Color.Orchid,
									  Color.MediumVioletRed, Color.DeepPink, Color.HotPink,
									  Color.LavenderBlush, Color.PaleVioletRed,
									  Color.Crimson, Color.Pink, Color.LightPink
								  };

			// Color values read from SystemColors, listed on the System tab.
			SystemClrs = new Color[] {
										 System.Drawing.SystemColors.ActiveBorder,
										 System.Drawing.SystemColors.ActiveCaption,
										 System.Drawing.SystemColors.ActiveCaptionText,
										 System.Drawing.SystemColors.AppWorkspace,
										 System.Drawing.SystemColors.Control,
										 System.Drawing.SystemColors.ControlDark,
										 System.Drawing.SystemColors.ControlDarkDark,
										 System.Drawing.SystemColors.ControlLight,
										 System.Drawing.SystemColors.ControlLightLight,
										 System.Drawing.SystemColors.ControlText,
										 System.Drawing.SystemColors.Desktop,
										 System.Drawing.SystemColors.GrayText,
										 System.Drawing.SystemColors.Highlight,
										 System.Drawing.SystemColors.HighlightText,
										 System.Drawing.SystemColors.HotTrack,
										 System.Drawing.SystemColors.InactiveBorder,
										 System.Drawing.SystemColors.InactiveCaption,
										 System.Drawing.SystemColors.InactiveCaptionText,
										 System.Drawing.SystemColors.Info,
										 System.Drawing.SystemColors.InfoText,
										 System.Drawing.SystemColors.Menu,
										 System.Drawing.SystemColors.MenuText,
										 System.Drawing.SystemColors.ScrollBar,
										 System.Drawing.SystemColors.Window,
										 System.Drawing.SystemColors.WindowFrame,
										 System.Drawing.SystemColors.WindowText
									 };
		}

		/// <summary>
		/// Creates all 64 cells at index 8 * row + column. Only rows 0 to 5 (indices 0 to 47) take
		/// a preset here; rows 6 and 7 are filled by RefreshCustomColors.
		/// </summary>
		private void InitCustomColorsTab()
		{
			customColors = new CustomColorItem[64];
			for(int j = 0; j < 8; j++)
				for(int i = 0; i < 8; i++)
				{
					customColors[8 * i + j] = new CustomColorItem();
					// i is the row, so i < 6 covers preset indices 0 to 47, matching the length of
					// CustomClrs.
					if(i < 6)
						customColors[8 * i + j].Color = CustomClrs[8 * i + j];
				}

			RefreshCustomColors();
			// Assigns the field directly instead of FocusedCell, so no focus rectangle is drawn on
			// screen at this point.
			focusedCell = customColors[0];
		}
		/// <summary>
		/// Copies the 16 user colors into the last two rows; cell 48 takes CustomColors[0] and cell
		/// 50 takes CustomColors[2].
		/// </summary>
		internal void RefreshCustomColors() {
			for(int i = 48; i < 64; i++)
				customColors[i].Color = Properties.CustomColors[i - 48];
		}

		/// <summary>
		/// Tab headers are drawn on every paint; the cell grid is drawn only while the Custom tab
		/// is active.
		/// </summary>
		protected override void OnPaint(PaintEventArgs e)
		{
			base.OnPaint(e);

			Graphics g = e.Graphics;
			XPaint.Graphics.BeginPaint(g);
			try {
				tabControl.Draw(g);
				if(IsCustomTab)
					DrawCustomTab(g);
			}
			finally {
				XPaint.Graphics.EndPaint(g);
			}
		}
			protected override void OnPaintBackground(PaintEventArgs e)
			{
				Graphics g = e.Graphics;
				XPaint.Graphics.BeginPaint(g);
				try {
					// DrawBorder returns the area inside the border, which is filled with the
					// Control system color; the FocusedCell setter erases old focus frames with
					// the same color.
					Rectangle clientRect = DrawBorder(g);
					XPaint.Graphics.FillRectangle(g, SystemBrushes.Control, clientRect);
				}
				finally {
					XPaint.Graphics.EndPaint(g);
				}
			}

			/// <summary>
			/// Only the left button does anything. A click on a tab header switches tabs and
			/// returns early, so base.OnMouseDown is not called for it.
			/// </summary>
			protected override void OnMouseDown(MouseEventArgs e)
			{
				if((e.Button & MouseButtons.Left) == 0)
					return;
				Point mouse = new Point(e.X, e.Y);
				TabPageInfo tpi = tabControl.CalcHitTest(mouse);
				if (tpi != null)
				{
					tabControl.ActiveTab =  tpi;
					return;
				}

				// leftClick is always true here, because other buttons returned above.
				if(IsCustomTab)
					InCustomPageDown(mouse, (e.Button & MouseButtons.Left) != 0);

				base.OnMouseDown(e);
			}

		/// <summary>
		/// A left click moves the focus to the hit cell, or clears it when the point is between
		/// cells. Mouse capture starts only when a cell was hit, so later moves keep tracking the
		/// drag.
		/// </summary>
		protected virtual void InCustomPageDown(Point mouse, bool leftClick)
		{
			int index = -1;
			CustomColorItem ci = CalcCustomTabHitTest(mouse,ref index);
			if(leftClick)
				FocusedCell = ci;
			if(ci == null)
				return;
			Capture = leftClick;
		}

		/// <summary>
		/// While a left-button drag is captured on the Custom tab, the focus follows the pointer
		/// from cell to cell and becomes null over gaps.
		/// </summary>
		protected override void OnMouseMove(MouseEventArgs e) {
			base.OnMouseMove (e);
			if(!Capture)
				return;
			if((e.Button & MouseButtons.Left) == 0)
				return;
			if(!IsCustomTab)
				return;

			// Points inside a rectangle of the tab control's minimum size, anchored at its
			// top-left corner, are ignored while dragging.
			Rectangle clientRect = new Rectangle(tabControl.ClientRect.Left, tabControl.ClientRect.Top, tabControl.MinSize.Width, tabControl.MinSize.Height);
			Point p = new Point(e.X, e.Y);
			if(clientRect.Contains(p))
				return;
			int index = -1;
			CustomColorItem ci = CalcCustomTabHitTest(p, ref index);
			if((e.Button & MouseButtons.Left) != 0)
				FocusedCell = ci;
		}

		/// <summary>
		/// Releases capture, then acts only if the button was released over a cell.
		/// </summary>
		protected override void OnMouseUp(MouseEventArgs e) {
			base.OnMouseUp (e);
			if(!IsCustomTab)
				return;
			Capture = false;
			int index = -1;
			CustomColorItem ci = CalcCustomTabHitTest(new Point(e.X, e.Y),ref index);
			if(ci == null)
				return;
			// Indices 48 to 63 are the two user-editable rows.
			bool custom = (index >= 48);
			// A left release accepts the cell that has the focus and closes the popup.
			if((e.Button & MouseButtons.Left) != 0) {
				RaiseCloseUp(true);
				return;
			}
			// A right release opens a color dialog only for user cells; right-clicking a preset
			// cell does nothing.
			if((e.Button & MouseButtons.Right) != 0) {
				if(custom) {
					ColorDialog dlg = new ColorDialog();
					dlg.FullOpen = true;
					FocusedCell = ci;
					dlg.Color = FocusedCell.Color;
					if(dlg.ShowDialog() == DialogResult.OK) {
						FocusedCell.Color = dlg.Color;
						Color = dlg.Color;
						// Index 48 maps to CustomColors[0], so the new color persists in the
						// editor's properties as well as in the grid.
						Properties.CustomColors[index - 48] = Color;
                        RaiseCloseUp(true);
					}
				}
			}
		}

		/// <summary>
		/// Layout runs only once the tab control exists. The tab area is the client area shrunk by
		/// BorderWidth on every side, and then the cells and the list box are placed inside it.
		/// </summary>
		protected override void OnResize(EventArgs e) {
			base.OnResize (e);
			if(tabControl != null) {
				tabControl.ClientRect = Rectangle.Inflate(ClientRectangle, -BorderWidth, -BorderWidth);
				RecalcColorCells();
				FitListBox();
			}
		}

		private void FitListBox() {
			// Header band is the tab control's minimum height plus 16 pixels; with MinSize.Height
			// 20 it is 36.
			int tabHeaderHeight = tabControl.MinSize.Height + 14 + 2;
			Rectangle clientRect = tabControl.ClientRect;
			lbColors.Size = new Size(clientRect.Width - 6, clientRect.Height - tabHeaderHeight);
			// Grows the list by one item when the gap above it would stay larger than the header
			// minus 10. With client height 200, header 36 and ItemHeight 16, the list is 164 high;
			// 200 - 164 - 16 = 20 is not above 26, so it stays 164.
			if(clientRect.Height - lbColors.Size.Height - lbColors.ItemHeight > tabHeaderHeight - 10)
				lbColors.Size = new Size(lbColors.Size.Width, lbColors.Size.Height + lbColors.ItemHeight);
			lbColors.Location = new Point(clientRect.Left + 3, clientRect.Bottom - lbColors.Size.Height);
			// Scroll bar sits inside the list's right edge, inset by the 3D border on top, bottom
			// and right.
			vScrollBar.Size = new System.Drawing.Size(SystemInformation.HorizontalScrollBarArrowWidth,
				lbColors.ClientRectangle.Height - 2 * SystemInformation.Border3DSize.Height);
			vScrollBar.Location = new Point(lbColors.Right - vScrollBar.Width - SystemInformation.Border3DSize.Width, lbColors.Top + SystemInformation.Border3DSize.Height);
		}

		protected override void OnKeyDown(KeyEventArgs e) {
			base.OnKeyDown (e);
			// Keys count as handled unless a page handler clears the flag.
			e.Handled = true;
			// Tab and Shift+Tab cycle through the tab pages instead of moving focus out of the
			// popup.
			if(e.KeyCode == Keys.Tab) {
				if((ModifierKeys & Keys.Shift) != 0)
					tabControl.Prev();
				else
					tabControl.Next();
				return;
			}
			if(IsCustomTab)
				CustomTabPageKeyDown(e);
			else
				ColorBoxKeyDown(e);
		}

		/// <summary>
		/// Arrow keys move the focused cell through MoveFocusedCell; Escape cancels and Enter
		/// closes.
		/// </summary>
		private void CustomTabPageKeyDown(KeyEventArgs e)
		{
			int dX = 0;
			int dY = 0;

			switch(e.KeyCode)
			{   
				case Keys.Left :
					dX = -1;
					break;
				case Keys.Right :
					dX = 1;
					break;
				case Keys.Up :
					dY = -1;
					break;
				case Keys.Down :
					dY = 1;
					break;
				case Keys.Escape :
					OnExit();
					return;
				case Keys.Enter :
					// Enter accepts only when a cell is focused; otherwise the popup closes
					// without accepting.
					RaiseCloseUp(focusedCell != null);
					return;
				default:
					// Unlisted keys are handed back as unhandled.
					e.Handled = false;
					break;
			}

			if(dX != 0 || dY != 0)
				MoveFocusedCell(dX, dY);
		}

		/// <summary>
		/// Arrow keys step one item, and page keys step one visible page less one item. From index
		/// 3 with RowsCount 10, PageUp gives 3 - 9 = -6, which is clamped to 0.
		/// </summary>
		private void ColorBoxKeyDown(KeyEventArgs e)
		{
			int newIndex = lbColors.SelectedIndex;
			int rows = lbColors.RowsCount - 1;

			switch(e.KeyCode)
			{   
				case Keys.Right :
				case Keys.Down :
					newIndex ++;
					break;
				case Keys.Left :
				case Keys.Up :
					newIndex --;
					break;
				case Keys.PageDown :
					newIndex += rows;
					break;
				case Keys.PageUp :
					newIndex -= rows;
					break;
				case Keys.End :
					// End and Home jump only while IsVisible is true; otherwise they leave the
					// index unchanged.
					if(IsVisible) newIndex = lbColors.Items.Count - 1;
					break;
				case Keys.Home :
					if(IsVisible) newIndex = 0;
					break;
				// Enter stores the selected list color before closing with acceptance.
				case Keys.Enter :
					StoreResult();
					RaiseCloseUp(true);
                    return;
				case Keys.Escape :
					OnExit();
					return;
			}

			// e.Handled is still true from OnKeyDown here, and keys that change nothing leave
			// newIndex equal to the current selection, so no selection is set.
			if(lbColors.Items.Count > 0 && e.Handled)
			{
				if(newIndex != lbColors.SelectedIndex)
				{
					if (newIndex > lbColors.Items.Count - 1)
						newIndex = lbColors.Items.Count - 1;
					if (newIndex < 0)
						newIndex = 0;
					lbColors.SetSelected(newIndex, true);
					// When IsVisible is false, each new selection is written to the editor at
					// once.
					if(!IsVisible)
						StoreResult();
				}
			}
		}

		/// <summary>
		/// Styles differ in border and inset: Standard draws a sunken 3D frame and fills 2 pixels
		/// in, while Flat and UltraFlat fill 1 pixel in. Any other style paints nothing for the
		/// cell.
		/// </summary>
		internal void DrawCustomCell(Graphics g, CustomColorItem ci) {
			switch (Properties.CellViewStyle) {
				case CellViewStyle.Standard :
					ControlPaint.DrawBorder3D(g, ci.Rect, Border3DStyle.Sunken);
					XPaint.Graphics.FillRectangle(g, new SolidBrush(ci.Color), Rectangle.Inflate(ci.Rect, -2, -2));
					break;
				case CellViewStyle.Flat:
					ControlPaint.DrawBorder3D(g, ci.Rect, Border3DStyle.SunkenOuter);
					XPaint.Graphics.FillRectangle(g, new SolidBrush(ci.Color), Rectangle.Inflate(ci.Rect, -1, -1));
					break;
				case CellViewStyle.UltraFlat:
					ControlPaint.DrawBorder3D(g, ci.Rect, Border3DStyle.Flat);
					XPaint.Graphics.FillRectangle(g, new SolidBrush(ci.Color), Rectangle.Inflate(ci.Rect, -1, -1));
					break;
			}
		}
		/// <summary>
		/// Paints every cell, then draws the focus frame 2 pixels outside the focused cell,
		/// matching what the FocusedCell setter draws.
		/// </summary>
		protected virtual void DrawCustomTab(Graphics g)
		{
			foreach (CustomColorItem ci in customColors)
				DrawCustomCell(g, ci);

			// A cell whose rectangle is empty has not been laid out yet, so no frame is drawn for
			// it.
			if (FocusedCell != null && !FocusedCell.Rect.IsEmpty)
				ControlPaint.DrawFocusRectangle(g, Rectangle.Inflate(focusedCell.Rect, 2, 2));
		}

		/// <summary>
		/// Linear scan that returns the first cell containing the point and its array index; when
		/// no cell is hit it returns null with index -1.
		/// </summary>
		internal CustomColorItem CalcCustomTabHitTest(Point pt,ref int index)
		{
			index = - 1;
			for(int i = 0; i < customColors.Length; i++)
			{
				CustomColorItem ci = customColors[i];
				if(ci.Rect.Contains(pt))
				{
					index = i;
					return ci;
				}
			}
			return null;
		}

		/// <summary>
		/// Refills the shared list box with the palette named by the tab and resets scrolling to
		/// the top. Layout is suspended so the whole refill is laid out once.
		/// </summary>
		protected virtual void ResetListBox(string tabName)
		{
			lbColors.SuspendLayout();
			Color[] clrs;

			if(tabName == WebTabName)
				clrs = WebClrs;
			else
				if(tabName == SystemTabName)
				clrs = SystemClrs;
			else
			{
				// Any other tab name, such as the Custom tab, hides the list and scroll bar and
				// leaves their items in place.
				clrs = null;
				lbColors.Visible = false;
				vScrollBar.Visible = false;
			}

			if(clrs != null)
			{
				lbColors.Items.Clear();

				for(int i = clrs.GetLowerBound(0); i <= clrs.GetUpperBound(0); i ++)
					lbColors.Items.Add(new ColorListBoxItem(clrs[i], clrs[i].Name));

				lbColors.TopIndex = 0;
				vScrollBar.Value = 0;
				vScrollBar.Minimum = 0;
				vScrollBar.LargeChange = lbColors.RowsCount;
				// Scroll range ends at the item count minus the visible rows; for 26 system colors
				// with RowsCount 10, Maximum is 16.
				vScrollBar.Maximum = lbColors.Items.Count - lbColors.RowsCount;
				lbColors.Visible = true;
				vScrollBar.Visible = true;
			}

			lbColors.ResumeLayout();
		}

		/// <summary>
		/// Color.Empty marks that nothing is chosen. The Custom tab uses the focused cell and the
		/// list tabs use the selected item. An empty result leaves the editor's value unchanged,
		/// including for a cell whose color is empty.
		/// </summary>
		protected override void StoreResult()
		{
			Color newResult = Color.Empty;
			if(IsCustomTab)
			{
				if(FocusedCell != null)
					newResult = FocusedCell.Color;
			}
			else
				if(lbColors != null && lbColors.SelectedItem != null && lbColors.SelectedItem is ColorListBoxItem)
					newResult = (lbColors.SelectedItem as ColorListBoxItem).Color;
			if(newResult.IsEmpty) return;
			editor.EditValueCore = newResult;
		}

		protected virtual void OnExit()
		{
			RaiseCloseUp(false);
		}

		protected virtual void OnRefreshListBoxFocus(EventArgs e)
		{
		}

		/// <summary>
		/// Keeps the scroll bar on the list's top row when a change of selection scrolls the list.
		/// </summary>
		protected virtual void OnListBoxSelectedIndexChanged(object sender, EventArgs e)
		{
			if(lbColors.TopIndex != vScrollBar.Value)
				vScrollBar.Value = lbColors.TopIndex;
		}

		/// <summary>
		/// Reloads or hides the list for the new tab and repaints the whole client area, so the
		/// cell grid appears or disappears.
		/// </summary>
		protected virtual void OnTabChanged(TabPageInfo tpiOld, TabPageInfo tpiNew)
		{
			ResetListBox(tpiNew.tabName);
			Invalidate(ClientRectangle);
		}

		/// <summary>
		/// Moves the list to the scrolled position only when that position differs from both the
		/// current scroll value and the list's top row.
		/// </summary>
		protected virtual void OnVScroll(object sender, ScrollEventArgs e)
		{
			RefreshParentsTitle();
			if(e.NewValue != vScrollBar.Value && lbColors.TopIndex != e.NewValue)
				lbColors.TopIndex = e.NewValue;
		}

		/// <summary>
		/// Moves the focus on the 8-by-8 grid and wraps at every edge; with no focused cell it
		/// starts from cell 0.
		/// </summary>
		private void MoveFocusedCell(int stepX, int stepY)
		{
			int newIndex = focusedCell == null ? 0 : Array.IndexOf(customColors, focusedCell);

			// Horizontal steps run along the row-major index, so moving right from column 7 goes
			// to column 0 of the next row.
			if(stepX != 0)
				newIndex += stepX;

			if(stepY != 0)
			{
				int row = newIndex / 8;
				int col = newIndex - 8 * row;

				// Going down past row 7 wraps to row 0 of the next column, and going up past row 0
				// wraps to row 7 of the previous column. Cell 61 (row 7, column 5) moving down
				// becomes cell 6, and cell 0 moving up becomes cell 63.
				if((row + stepY) > 7)
				{
					row = 0;
					col = (col + 1) % 8;
				}
				else
					if((row + stepY) < 0)
				{
					row = 7;
					col = (8 + col - 1) % 8;
				}
				else
					row += stepY;
					
				newIndex = 8 * row + col;
			}
			// Wraps the index into 0 to 63; moving left from cell 0 gives (64 - 1) % 64 = 63.
			newIndex = (customColors.Length + newIndex) % customColors.Length;
			FocusedCell = customColors[newIndex];
		}

		/// <summary>
		/// Chooses the tab and item for a color, checking System first, then Web, then the custom
		/// grid. System.Drawing Color equality also compares known-color identity, so a color built
		/// from ARGB values does not equal the named color. With no match the Custom tab opens and
		/// the focus stays where it was.
		/// </summary>
		protected virtual void LocateColorValue(Color clr)
		{
			// The index is checked against the list's item count before it is selected.
			for(int i = SystemClrs.GetLowerBound(0); i <= SystemClrs.GetUpperBound(0); i ++)
				if(SystemClrs[i] == clr)
				{
					tabControl.ActiveTab = tabControl[SystemTabName];
					if(i < lbColors.Items.Count)
						lbColors.SelectedIndex = i;
					return;
				}
			for(int i = WebClrs.GetLowerBound(0); i <= WebClrs.GetUpperBound(0); i ++)
				if(WebClrs[i] == clr)
				{
					tabControl.ActiveTab = tabControl[WebTabName];
					if(i < lbColors.Items.Count)
						lbColors.SelectedIndex = i;
					return;
				}
			for(int i = customColors.GetLowerBound(0); i <= customColors.GetUpperBound(0); i ++)
				if(customColors[i].Color == clr)
				{
					tabControl.ActiveTab = tabControl[CustomTabName];
					FocusedCell = customColors[i];
					return;
				}
			tabControl.ActiveTab = tabControl[CustomTabName];
		}

		/// <summary>
		/// Null and DBNull values skip the lookup, so the popup opens on its current tab. A Color
		/// value is located as it is; any other value is first mapped through KnowColor.
		/// </summary>
		public override void ShowPopup() {
			if(editor.EditValue != null && editor.EditValue != DBNull.Value) {
				if(editor.EditValue is System.Drawing.Color)
					LocateColorValue(((DorleMex.XtraEditors.ColorEdit)editor).Color);
				else
					LocateColorValue(KnowColor((ColorEdit)editor));
			}
			base.ShowPopup ();
		}

		/// <summary>
		/// Maps an edit value that equals a web color's ARGB integer to that named color. For
		/// example, Color.Red.ToArgb() (-65536) returns Color.Red, so LocateColorValue can find it
		/// in WebClrs; otherwise the editor's Color is returned.
		/// </summary>
		internal Color KnowColor(ColorEdit ceditor) {
			foreach(Color clr in WebClrs) {
				if(ceditor.EditValue.Equals(clr.ToArgb()))
					return clr;
			}
			return ceditor.Color;
		}

		/// <summary>
		/// False when no tab is active.
		/// </summary>
		private bool IsCustomTab
		{
			get { return tabControl.ActiveTab == null ? false : tabControl.ActiveTab.tabName == CustomTabName; }
		}
		internal Color Color {
			get { return color; }
			set { color = value; }
		}
		private PersistentColorEdit Properties{
			get { return editor.Properties as PersistentColorEdit; }
		}

		/// <summary>
		/// A changed width is raised until 8 cells plus 31 pixels of padding reach the tab
		/// control's minimum width, and both sides are capped at 25 before the cells are
		/// recalculated. With MinSize.Width 200 and a requested width of 10, 111 &lt; 200, so the
		/// width becomes 169 / 8 + 1 = 22.
		/// </summary>
		public System.Drawing.Size CellSize
		{
			get { return cellSize; }
			set
			{
				if(cellSize != value)
				{
					if(8 * value.Width + 21 + 10 < tabControl.MinSize.Width)
						value.Width = (tabControl.MinSize.Width - 31)/ 8  + 1;
					if(value.Width > 25)
						value.Width = 25;
					if(value.Height > 25)
						value.Height = 25;

					cellSize = value;
					RecalcColorCells();
				}
			}
		}

		/// <summary>
		/// Repaints only the two focus frames instead of the whole control: it erases the old frame
		/// in the Control color, then draws a focus rectangle around the new cell.
		/// </summary>
		private CustomColorItem FocusedCell
		{
			get { return focusedCell; }
			set
			{
				if(focusedCell != value)
				{
					Graphics g = null;
					try
					{
						g = CreateGraphics();
						XPaint.Graphics.BeginPaint(g);
						if (focusedCell != null && !focusedCell.Rect.IsEmpty)
						{
							Rectangle rr = Rectangle.Inflate(focusedCell.Rect, 2, 2);
							// DrawRectangle outlines one pixel past the given width and height, so
							// shrinking by one covers the same pixels that DrawFocusRectangle
							// drew.
							rr.Width -= 1;
							rr.Height -= 1;
							g.DrawRectangle(SystemPens.Control, rr);
						}

						// The field changes between the erase and the draw, so each step uses the
						// right cell.
						focusedCell = value;

						if (focusedCell != null && !focusedCell.Rect.IsEmpty)
							ControlPaint.DrawFocusRectangle(g, Rectangle.Inflate(focusedCell.Rect, 2, 2));
					}
					finally
					{
						if(g != null)
						{
							XPaint.Graphics.EndPaint(g);
							g.Dispose();
						}
					}
				}
			}
		}
		private string CustomTabName{ get { return "Custom"; } }
		private string WebTabName { get { return "Web"; } }
		private string SystemTabName { get { return "System"; } }

		/// <summary>
		/// Palettes stay null until InitColors fills them.
		/// </summary>
		private Color[] CustomClrs = null;
		private Color[] WebClrs = null;
		private Color[] SystemClrs = null;

		/// <summary>
		/// All 64 grid cells in row-major order, index 8 * row + column; indices 48 to 63 mirror
		/// Properties.CustomColors.
		/// </summary>
		private CustomColorItem[] customColors;
	}
}
