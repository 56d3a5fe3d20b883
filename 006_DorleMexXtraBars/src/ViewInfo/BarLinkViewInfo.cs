/*
 * Computes the layout and display state of item links drawn on bars, in submenus and in the
 * customization form. BarLinkViewInfo holds the computed rectangles and flags. CalcViewInfo clears
 * them, refreshes the link flags from the source object, lays the link out horizontally or
 * vertically and then places the arrow. CalcLinkSize and CalcLinkHeight measure a link before
 * layout, and both refresh the same flags first. Highlight and pressed state come from the
 * selection info shared through the draw parameters, and subclasses adjust borders, indents,
 * arrows and highlighting for static, empty, container, right-arrow and system-button links.
 */
namespace DorleMex.XtraBars.ViewInfo {
	using System;
	using System.Drawing;
	using System.Collections;
	using System.Drawing.Drawing2D;
	using System.Windows.Forms;
	using DorleMex.XtraBars.Painters;
	using DorleMex.XtraBars.Customization;
	using DorleMex.XtraBars.Controls;

	public class BarLinkContainerLinkViewInfo : BarCustomContainerLinkViewInfo {
		public BarLinkContainerLinkViewInfo(BarDrawParameters parameters, BarItemLink link) : base(parameters, link) { }
	}

	public class BarCustomContainerLinkViewInfo : CustomBarLinkWithRightArrowInfo {
		public BarCustomContainerLinkViewInfo(BarDrawParameters parameters, BarItemLink link) : base(parameters, link) {}
		/// <summary>
		/// The checks run in order and the first match wins. A true base result is kept. While
		/// customizing, the selected container is not highlighted. An item that cannot highlight is
		/// not highlighted. Otherwise the container is highlighted when it is hot-tracked while any
		/// link is pressed, or when it is open and either is not the selected link during
		/// customization or the hot-tracked link is not one of its bar's visible links.
		/// </summary>
		public override bool IsShowLinkHighlighted { 
			get { 
				bool res = base.IsShowLinkHighlighted;
				if(res) return true;
				if(ItemLink.Manager.IsCustomizing && ItemLink == DrawParameters.SelectionInfo.SelectedLink) return false;
				if(!ItemLink.Item.CanShowHighlighted) return false;
				if(DrawParameters.SelectionInfo.PressedLink != null && 
					DrawParameters.SelectionInfo.HotTrackLink == ItemLink) return true;
				// The link must be a BarCustomContainerItemLink here, because the cast result is
				// dereferenced without a null check.
				BarCustomContainerItemLink link = ItemLink as BarCustomContainerItemLink;
				if(link.Opened) { 
					if(ItemLink.Manager.IsCustomizing && DrawParameters.SelectionInfo.SelectedLink != ItemLink) return true;
					// An opened container stays highlighted unless the hot-tracked link is another
					// link of the bar it is on.
					if(!link.BarControl.VisibleLinks2.Contains(DrawParameters.SelectionInfo.HotTrackLink)) return true;
				}
				// res is false at this point, because a true base result has already returned.
				return res;
			}
		}
	}

	public class BarLinkViewInfo : CustomViewInfo {
		public bool Visible, HighLight, AlwaysDrawGlyph;
		/// <summary>
		/// These are filled by CalcViewInfo in the coordinates of the rectangle passed to it;
		/// RealArrowRect is set only by the arrow calculations.
		/// </summary>
		public Rectangle LinkRect, GlyphRect, TextRect, ShortCutRect, ArrowRect, RealArrowRect, BorderRect;
		public Rectangle SelectRect;
		public BarItemLink ItemLink;
		public BarItemPaintStyle RealPaintStyle;
		public CustomPainter Painter;
		public bool IsLinkInMenu, IsVerticalLink, IsVertical, IsRecentLink;
		/// <summary>
		/// Extra background strips added by BarStaticLinkViewInfo.CalcRects for its left and right
		/// indents.
		/// </summary>
		public ArrayList Rectangles;
		public StringFormat LinkCaptionStringFormat;
		/// <summary>
		/// The painter is looked up by the item's runtime type. UpdateLinkInfo(null) sets the paint
		/// style and menu flag before any source object is known. IsRecentLink stays true unless a
		/// later UpdateLinkInfo call sees a SubMenuFormBarControl with a container link.
		/// </summary>
		public BarLinkViewInfo(BarDrawParameters parameters, BarItemLink link) : base(parameters) {
			this.Rectangles = new ArrayList();
			this.ItemLink = link;
			this.AlwaysDrawGlyph = false;
			this.IsLinkInMenu = false;
			this.IsRecentLink = true;
			this.Painter = (CustomPainter)link.Manager.LinkPainters[link.Item.GetType()];
			Clear();
			UpdateLinkInfo(null);
		}
		public virtual CustomBarControl BarControl {
			get { 
				if(BarControlInfo != null) return BarControlInfo.BarControl;
				return null;
			}
		}
		/// <summary>
		/// A link on a bar row has the row as its parent, so the lookup goes one level further up.
		/// The result is null when neither level is a CustomBarControlViewInfo.
		/// </summary>
		public virtual CustomBarControlViewInfo BarControlInfo {
			get {
				object info = ParentViewInfo;
				if(ParentViewInfo is BarControlViewInfo.BarRowViewInfo) info = (ParentViewInfo as BarControlViewInfo.BarRowViewInfo).ParentViewInfo;
				if(info is CustomBarControlViewInfo) return info as CustomBarControlViewInfo;
				return null;
			} 
		}
		/// <summary>
		/// The owning bar control's brush is preferred; without one, the submenu or bar background
		/// brush from the draw parameters is used.
		/// </summary>
		public virtual Brush BarBackBrush { 
			get {
				CustomBarControlViewInfo info = BarControlInfo;
				if(info != null) return info.BarBackBrush;
				if(IsLinkInMenu) return DrawParameters.SubMenuBackGroundBrush;
				return DrawParameters.BarBackBrush;
			}
		}
		// fires when BarLinkViewInfo.Update is called to allow to modify Glyph size
		public event BarLinkGetValueEventHandler GlyphSizeEvent; 

		public virtual bool IsShowArrowRect { get { return false; } }
		/// <summary>
		/// An explicit HighLight always wins, and customization mode suppresses highlighting.
		/// Otherwise the link is highlighted when it is hot-tracked, no other link is pressed (or
		/// the link is in a menu) and nothing is being edited. It is also highlighted while it is
		/// itself the editing link.
		/// </summary>
		public virtual bool IsShowLinkHighlighted { 
			get { 
				if(HighLight) return true;
				if(ItemLink.Manager.IsCustomizing) return false;
				if(!ItemLink.CanShowHighlighted) return false;
				if(DrawParameters.SelectionInfo.HotTrackLink == ItemLink && (
					(DrawParameters.SelectionInfo.PressedLink == null || DrawParameters.SelectionInfo.PressedLink == ItemLink || ItemLink.IsLinkInMenu) && 
					DrawParameters.SelectionInfo.EditingLink == null) || 
					DrawParameters.SelectionInfo.EditingLink == ItemLink) return true;
				return false;
			}
		}
		public virtual bool IsShowLinkPressed { get { return ItemLink.Item.CanShowPressed && !IsLinkInMenu && DrawParameters.SelectionInfo.PressedLink == ItemLink; } }
		/// <summary>
		/// With CaptionGlyph both the glyph and the caption show. CaptionInMenu shows only the
		/// glyph on a bar and only the caption in a menu, and Caption shows only the caption.
		/// AlwaysDrawGlyph can force the glyph in any case.
		/// </summary>
		public virtual bool IsShowGlyph { 
			get { 
				if(RealPaintStyle == BarItemPaintStyle.CaptionGlyph) return true;
				if(RealPaintStyle == BarItemPaintStyle.CaptionInMenu && IsLinkInMenu == false) return true;
				return this.AlwaysDrawGlyph;
			}
		}
		public virtual bool IsShowCaption { 
			get { 
				if(RealPaintStyle == BarItemPaintStyle.Caption || RealPaintStyle == BarItemPaintStyle.CaptionGlyph) return true;
				if(RealPaintStyle == BarItemPaintStyle.CaptionInMenu && IsLinkInMenu == true) return true;
				return false;
			}
		}
		public virtual bool IsShowRightArrow { get { return false; } }
		public virtual bool IsShowSmallRightArrow { get { return false; } }
		/// <summary>
		/// Shortcuts show in menus, in submenu forms, and in the customization form only in design
		/// mode.
		/// </summary>
		public virtual bool IsShowShortCut { 
			get { 
				if(IsLinkInMenu) return true;
				if(SourceObject is SubMenuFormBarControl || (SourceObject is CustomizationForm && ItemLink.Manager.IsDesignMode)) return true;
				return false;
			}
		}	

		/// <summary>
		/// Each handler receives the current size, and whatever value is left in e.Value becomes
		/// the result.
		/// </summary>
		protected virtual Size RaiseGlyphSizeEvent(Size size) {
			if(GlyphSizeEvent != null) { 
				BarLinkGetValueEventArgs e = new BarLinkGetValueEventArgs(size);
				GlyphSizeEvent(this, e);
				size = (Size)e.Value;
			}
			return size;
		}

		/// <summary>
		/// The glyph's own size beats the image list size, and a menu link with neither gets 16x16.
		/// The shadow indent is then added, so a 16x16 glyph with indent 1 gives 17x17. The event
		/// fires even when the result is then replaced by Size.Empty for a hidden glyph outside a
		/// menu.
		/// </summary>
		public virtual Size GlyphSize { 
			get { 
				Size result = Size.Empty;
				if(ItemLink.IsImageExist && ItemLink.Item.Glyph == null) result = ItemLink.Manager.Images.ImageSize;
				if(ItemLink.Item.Glyph != null) result = ItemLink.Item.Glyph.Size;
				if(result.IsEmpty && IsLinkInMenu) result = new Size(16, 16);
				if(!result.IsEmpty) { 
					result.Width += DrawParameters.ImageShadowIndent;
					result.Height += DrawParameters.ImageShadowIndent;
				}
				result = RaiseGlyphSizeEvent(result);
				if(IsShowGlyph == false && !IsLinkInMenu) return Size.Empty;
				return result;
			}
		}

		public virtual BarItemBorderStyle BorderStyle { get { return ItemLink.Item.BorderStyle; } }

		/// <summary>
		/// The rectangle is used as four border thicknesses, not a position: X is left, Y is top,
		/// Width is right and Height is bottom, as CalcRects applies them.
		/// </summary>
		public virtual Rectangle BorderSize { 
			get {
				Rectangle res = new Rectangle(0, 0, 0, 0);
				if(BorderStyle == BarItemBorderStyle.None) return res;
				return new Rectangle(1, 1, 1, 1);
			}
		}
		public override void Clear() {
			this.SelectRect = this.BorderRect = this.ArrowRect = this.ShortCutRect = this.TextRect = this.GlyphRect = this.LinkRect = Rectangle.Empty;
			this.IsLinkInMenu = false;
			this.IsVertical = false;
			this.IsVerticalLink = false;
			this.Visible = false; 
			this.HighLight = false;
			base.Clear();
		}
		/// <summary>
		/// Widens a menu link to the common submenu width. SelectRect and BorderRect grow by the
		/// difference, so LinkRect width 100 and linkWidth 150 add 50 to each. BarSubItem links get
		/// an arrow box at the right edge, inset by the horizontal indent and vertically centered,
		/// with the drawn arrow centered inside it. The shortcut is right-aligned just left of the
		/// arrow column.
		/// </summary>
		public virtual void UpdateLinkWidthInSubMenu(int linkWidth) {
			Rectangle r;
			int dif = linkWidth - LinkRect.Width;
			SelectRect.Width += dif;
			if(!BorderRect.IsEmpty) BorderRect.Width += dif;
			LinkRect.Width = linkWidth;
			if(ItemLink.Item is BarSubItem) { 
				r = LinkRect;
				r.X = LinkRect.Right - DrawParameters.SubMenuArrowWidth - ItemLink.RealBarItemHorzIndent;
				r.Y += (r.Height - DrawParameters.SubMenuArrowWidth) / 2;
				r.Width = r.Height = DrawParameters.SubMenuArrowWidth;
				ArrowRect = r;
				r.Width = r.Height = DrawParameters.SubMenuRealArrowWidth;
				r.X += (ArrowRect.Width - DrawParameters.SubMenuRealArrowWidth) / 2;
				r.Y += (ArrowRect.Height - DrawParameters.SubMenuRealArrowWidth) / 2;
				RealArrowRect = r;
			}
			if(!ShortCutRect.IsEmpty) { 
				ShortCutRect.X = LinkRect.Right - (ShortCutRect.Width + ItemLink.RealBarItemHorzIndent + DrawParameters.SubMenuArrowWidth);
			}
		}
		public virtual void UpdateViewInfo(Point mousePosition) {
		}
		// calc whole viewing info
		public override void CalcViewInfo(Graphics g, object sourceObject, Rectangle r) {
			// Clear must run first, because UpdateLinkInfo sets the menu and vertical flags only
			// on some branches and would otherwise keep stale values.
			Clear();
			SourceObject = sourceObject;
			UpdateLinkInfo(sourceObject);
			if(!IsLinkInMenu && IsVerticalLink) CalcVerticalViewInfo(g, sourceObject, ref r);
			else CalcHorizontalViewInfo(g, sourceObject, ref r);
			// The layout methods work on a copy, so r is still the whole link rectangle here. This
			// call replaces any arrow placed during the horizontal layout.
			CalcArrowRect(r);
			this.ready = true;
		}
		/// <summary>
		/// The menu flag comes from the link and is also forced on for submenu forms and the
		/// customization form. The vertical flags are taken only from a BarControlViewInfo parent
		/// and only outside menus. The caption format is the vertical one only for rotated links.
		/// </summary>
		protected virtual void UpdateLinkInfo(object sourceObject) {
			this.RealPaintStyle = ItemLink.RealPaintStyle;
			this.IsLinkInMenu = ItemLink.IsLinkInMenu;
			if(!IsLinkInMenu && BarControlInfo is BarControlViewInfo) { 
				BarControlViewInfo control = BarControlInfo as BarControlViewInfo;
				IsVerticalLink = control != null && control.IsRotateWhenVertical && control.IsVertical;
				IsVertical = control != null && control.IsVertical;
			}
			if(!IsLinkInMenu) { 
				if(sourceObject is SubMenuFormBarControl || sourceObject is CustomizationForm) IsLinkInMenu = true;
			}
			if(sourceObject is SubMenuFormBarControl) { 
				SubMenuFormBarControl control = sourceObject as SubMenuFormBarControl;
				if(control.ContainerLink != null) {
					IsRecentLink = !control.ContainerLink.IsNotRecentLink(ItemLink);
				}
			}
			LinkCaptionStringFormat = this.IsVerticalLink ? DrawParameters.SingleLineVerticalStringFormat : DrawParameters.SingleLineStringFormat;
		}
		protected virtual int CalcLinkHorzLeftIndent(Graphics g) {
			return ItemLink.RealBarItemHorzIndent; 
		}

		protected virtual int CalcLinkHorzRightIndent(Graphics g) { 
			return ItemLink.RealBarItemHorzIndent; 
		}

		protected virtual int CalcLinkVertIndent(Graphics g) {
			return ItemLink.RealBarItemVertIndent; 
		}

		protected virtual int CalcLinkContentsHeight(Graphics g) { 
			return 0;
		}

		/// <summary>
		/// Measures a rotated link along the bar. The glyph height plus caption height, 1 and the
		/// caption-glyph gap is raised to at least caption height + 1. The horizontal indent is
		/// added twice, because the link is turned, and then the top and bottom borders are added.
		/// </summary>
		public virtual int CalcVerticalLinkHeight(object sourceObject, Graphics g) { 
			bool destroy = g == null;
			int res = 0;
			if(IsShowGlyph || IsLinkInMenu) res = GlyphSize.Height;
			if(IsShowCaption || IsLinkInMenu) { 
				if(g == null) g = Graphics.FromHwnd(IntPtr.Zero);
				res += CalcCaptionSize(g).Height + 1 + DrawParameters.BarCaptionGlyphIndent;
				res = Math.Max(CalcCaptionSize(g).Height+1, res);
			}
			res += CalcLinkHorzLeftIndent(g) * 2;
			res += BorderSize.Height + BorderSize.Y;
			// The Graphics is disposed only when it was created here from the desktop handle,
			// never when the caller passed one in.
			if(g != null) if(destroy) g.Dispose();
			return res;
		}

		/// <summary>
		/// The height is the largest of glyph height, caption height + 1 and contents height, plus
		/// twice the vertical indent and the top and bottom borders, with a minimum of 8. For
		/// example, glyph 17, caption 13, indent 3 and a 1-pixel border give 17+6+2 = 25.
		/// </summary>
		public virtual int CalcHorizontalLinkHeight(object sourceObject, Graphics g) { 
			bool destroy = g == null;
			int res = 0;
			if(IsShowGlyph || IsLinkInMenu) res = GlyphSize.Height;
			if(IsShowCaption || IsLinkInMenu) { 
				if(g == null) g = Graphics.FromHwnd(IntPtr.Zero);
				res = Math.Max(CalcCaptionSize(g).Height+1, res);
			}
			res = Math.Max(CalcLinkContentsHeight(g), res);
			res += CalcLinkVertIndent(g) * 2;
			res += BorderSize.Height + BorderSize.Y;

			if(g != null) if(destroy) g.Dispose();
			if(res < 8) res = 8;
			return res;
		}
		/// <summary>
		/// The flags are refreshed first, so the chosen orientation matches the given source
		/// object.
		/// </summary>
		public virtual int CalcLinkHeight(object sourceObject, Graphics g) { 
			UpdateLinkInfo(sourceObject);
			if(!IsLinkInMenu && IsVerticalLink) { 
				return CalcVerticalLinkHeight(sourceObject, g);
			}
			return CalcHorizontalLinkHeight(sourceObject, g);
		}
		protected virtual Size CalcCaptionSize(Graphics g, string caption) {
			int maxCaptionWidth = 0;
			return BarUtils.CalcTextSize(g, caption, ItemLink.Font, maxCaptionWidth, LinkCaptionStringFormat).ToSize();
		}
		protected virtual Size CalcCaptionSize(Graphics g) {
			string caption = ItemLink.DisplayCaption;
			// An empty caption is measured as "Wg", so the link still gets the height of one text
			// line.
			if(caption == null || caption.Length == 0) caption = "Wg";
			return CalcCaptionSize(g, caption);
		}

		/// <summary>
		/// The width is summed from parts. A menu link gets its glyph plus the submenu glyph indent
		/// on both sides; a bar link gets its glyph plus the caption gap unless it is vertical.
		/// Caption and shortcut widths follow, then the indents and left and right borders. For
		/// example, glyph 17, gap 4, caption 40 and indents 2+2 give 17+4+41+4 = 66. The height
		/// comes from CalcLinkHeight.
		/// </summary>
		public virtual Size CalcLinkSize(object sourceObject, Graphics g) { 
			UpdateLinkInfo(sourceObject);
			bool destroy = g == null;
			Size res = new Size(0, 0);
			if(IsShowGlyph || IsLinkInMenu) {
				if(IsLinkInMenu) {
					res.Width += GlyphSize.Width + 2 * DrawParameters.SubMenuGlyphHorzIndent;
				}
				else {
					int glyphWidth = GlyphSize.Width;
					if(!IsVerticalLink) glyphWidth += DrawParameters.BarCaptionGlyphIndent;
					res.Width += glyphWidth;
				}
			}
			if(IsShowCaption || IsLinkInMenu) { 
				if(g == null) g = Graphics.FromHwnd(IntPtr.Zero);
				Size captSize = CalcCaptionSize(g);
				// An empty caption keeps the "Wg" height but contributes no width unless
				// FixedCaptionWidth is set.
				if(ItemLink.DisplayCaption == null || ItemLink.DisplayCaption.Length == 0) { 
					if(!ItemLink.FixedCaptionWidth) captSize.Width = 0;
				}
				if(!IsVerticalLink) res.Width += captSize.Width + 1;
				else res.Width = Math.Max(captSize.Width+1, res.Width);
				if(IsShowShortCut && ItemLink.ShortCut != System.Windows.Forms.Keys.None) {
					res.Width += BarUtils.CalcTextSize(g, ItemLink.ShortCutDisplayText, ItemLink.Font, 0, DrawParameters.ShortCutStringFormat).ToSize().Width + 1;
				}
			}
			if(IsVerticalLink) res.Width += CalcLinkHorzLeftIndent(g);
			res.Width += CalcLinkHorzLeftIndent(g) + CalcLinkHorzRightIndent(g);
			res.Width += (BorderSize.Width + BorderSize.X);
			res.Height += CalcLinkHeight(sourceObject, g);
			if(g != null) if(destroy) g.Dispose();
			return res;
		}
		/// <summary>
		/// LinkRect and BorderRect keep the full rectangle. r is shrunk by the four border
		/// thicknesses and becomes SelectRect, the area the later layout steps use.
		/// </summary>
		protected virtual void CalcRects(Graphics g, object sourceObject, ref Rectangle r, bool horz) { 
			this.LinkRect = r;
			if(BorderStyle != BarItemBorderStyle.None) { 
				BorderRect = r;
				r.X += BorderSize.X;
				r.Width -= (BorderSize.X + BorderSize.Width);
				r.Y += BorderSize.Y;
				r.Height -= (BorderSize.Y + BorderSize.Height);
			}
			this.SelectRect = r;
		}

		/// <summary>
		/// For a rotated link, the glyph is centered across the bar at the top, after the
		/// horizontal indent. The text fills the remaining length and is aligned to the bottom
		/// indent, and the vertical indent serves as its side margins.
		/// </summary>
		protected virtual void CalcVerticalViewInfo(Graphics g, object sourceObject, ref Rectangle rect) { 
			Rectangle r = rect;
			int horzLeft = CalcLinkHorzLeftIndent(g);
			CalcLinkHorzRightIndent(g);
			int vertIndent = CalcLinkVertIndent(g);
			this.CalcRects(g, sourceObject, ref r, false);
			int linkHeight = r.Height - horzLeft * 2;
			int linkWidth = r.Width;
			if(IsShowSmallRightArrow) linkWidth -= DrawParameters.BarArrowWidth;
			if(IsShowGlyph) { 
				GlyphRect.Size = GlyphSize;
				GlyphRect.Location = new Point(r.X + (linkWidth - GlyphRect.Size.Width) / 2, r.Y + horzLeft);
				linkHeight -= GlyphRect.Height + DrawParameters.BarCaptionGlyphIndent;
			}
			if(IsShowCaption) {
				TextRect.Size = new Size(linkWidth - vertIndent * 2, linkHeight); 
				TextRect.Y = r.Bottom - (linkHeight + horzLeft);
				TextRect.X = r.X + vertIndent;
			}
		}
		protected virtual void CalcArrowRect(Rectangle r) {
		}

		/// <summary>
		/// In a menu, the glyph sits in a fixed column at the left and the text runs from after it
		/// to the right indent. The shortcut width is measured only when a Graphics is given, and
		/// its box starts at the text position until UpdateLinkWidthInSubMenu right-aligns it.
		/// </summary>
		protected virtual void CalcHorizontalViewInfo(Graphics g, object sourceObject, ref Rectangle rect) {
			Rectangle r = rect;
			int horzLeft = CalcLinkHorzLeftIndent(g);
			int horzRight = CalcLinkHorzRightIndent(g);
			int vertIndent = CalcLinkVertIndent(g);
			this.CalcRects(g, sourceObject, ref r, true);

			int linkWidth = r.Width - (horzLeft + horzRight);
			if(IsLinkInMenu) { 
				GlyphRect.Size = GlyphSize;
				GlyphRect.Location = new Point(r.X + DrawParameters.SubMenuGlyphHorzIndent - 1, r.Y + (r.Height - GlyphRect.Size.Height) / 2);
				TextRect.X = GlyphRect.Right + DrawParameters.SubMenuGlyphHorzIndent + horzLeft;
				TextRect.Y = r.Y + vertIndent;
				TextRect.Height = r.Height - vertIndent * 2;
				TextRect.Width = r.Right - horzRight - TextRect.X;
				if(g != null && IsShowShortCut && ItemLink.ShortCut != System.Windows.Forms.Keys.None) {
					ShortCutRect = TextRect;
					ShortCutRect.Width = BarUtils.CalcTextSize(g, ItemLink.ShortCutDisplayText, ItemLink.Font, 0, DrawParameters.ShortCutStringFormat).ToSize().Width + 1;
				}
			}
			else {
				if(IsShowGlyph) { 
					GlyphRect.Size = GlyphSize;
					GlyphRect.Location = new Point(r.X + horzLeft, r.Y + (r.Height - GlyphRect.Size.Height) / 2);
					linkWidth -= GlyphRect.Width + DrawParameters.BarCaptionGlyphIndent;
				}
				if(IsShowCaption) {
					TextRect.Size = new Size(linkWidth, r.Height - vertIndent * 2); 
					// Right-aligning the text box puts it just after the glyph and gap. For
					// example, r.X 0, width 66, indents 2+2, glyph 17 and gap 4 give linkWidth 41
					// and X = 66-43 = 23 = 2+17+4.
					TextRect.X = r.Right - (linkWidth + horzRight);
					TextRect.Y = r.Y + vertIndent;
				}
				CalcArrowRect(r);
			}
			ready = true;
		}
	}
	/// <summary>
	/// Static links widen their border by the item's LeftIndent and RightIndent along the bar, and
	/// CalcRects paints those strips as bar background.
	/// </summary>
	public class BarStaticLinkViewInfo : BarLinkViewInfo {
		public BarStaticLinkViewInfo(BarDrawParameters parameters, BarItemLink link) : base(parameters, link) {}
		public override Rectangle BorderSize { 
			get {
				Rectangle res = base.BorderSize;
				// An empty border size means there is no border style, so the indents are applied
				// only to bordered items outside menus.
				if(res.IsEmpty || IsLinkInMenu) return res;
				else {
					BarStaticItem item = ItemLink.Item as BarStaticItem;
					if(IsVerticalLink) {
						res.Y += item.LeftIndent;
						res.Height += item.RightIndent;
					}
					else {
						res.X += item.LeftIndent;
						res.Width += item.RightIndent;
					}
				}
				return res;
			}
		}
		protected override int CalcLinkVertIndent(Graphics g) { return 1; }
		/// <summary>
		/// A non-Near alignment is set on a clone, because the format assigned in UpdateLinkInfo is
		/// the shared one from the draw parameters.
		/// </summary>
		public override void CalcViewInfo(Graphics g, object sourceObject, Rectangle r) {
			base.CalcViewInfo(g, sourceObject, r);
			BarStaticItem item = ItemLink.Item as BarStaticItem;
			if(item.TextAlignment != StringAlignment.Near) { 
				this.LinkCaptionStringFormat = (StringFormat)LinkCaptionStringFormat.Clone();
				this.LinkCaptionStringFormat.Alignment = item.TextAlignment;
			}
		}

		/// <summary>
		/// The text is measured only for Content sizing, or for Spring sizing on a multiline or
		/// floating bar. In every other case the length along the bar is the item's fixed Width,
		/// with the height of one "Wg" line.
		/// </summary>
		protected override Size CalcCaptionSize(Graphics g) {
			BarStaticItem item = ItemLink.Item as BarStaticItem;
			if(item.AutoSize == BarStaticItemSize.Content || (item.AutoSize == BarStaticItemSize.Spring && BarControl != null && (BarControl.MultiLine || BarControl.Bar.DockStyle == BarDockStyle.None))) return base.CalcCaptionSize(g);
			string capt = "Wg";
			Size res = CalcCaptionSize(g, capt);
			if(IsVerticalLink) res.Height = item.Width;
			else res.Width = item.Width;
			return res;
		}

		/// <summary>
		/// The indent strips are cut from the ends of BorderRect along the bar. For example,
		/// BorderRect X 0, width 100, LeftIndent 5 and RightIndent 3 give strips 0–5 and 97–100 and
		/// a BorderRect of X 5, width 92. Zero-width strips are not added.
		/// </summary>
		protected override void CalcRects(Graphics g, object sourceObject, ref Rectangle r, bool horz) {
			if(IsLinkInMenu) { 
				base.CalcRects(g, sourceObject, ref r, horz);
				return;
			}
			base.CalcRects(g, sourceObject, ref r, horz);
			BarStaticItem item = ItemLink.Item as BarStaticItem;
			if(BorderStyle != BarItemBorderStyle.None) {
				if(IsVerticalLink) {
					Rectangle newRect = BorderRect;
					newRect.Height = item.LeftIndent;
					if(item.LeftIndent != 0) this.Rectangles.Add(new RectInfo(null, newRect, RectInfoType.BarBackGround));
					BorderRect.Y += item.LeftIndent;
					BorderRect.Height -= item.RightIndent + item.LeftIndent;
					newRect.Y = BorderRect.Bottom;
					newRect.Height = item.RightIndent;
					if(item.RightIndent != 0) this.Rectangles.Add(new RectInfo(null, newRect, RectInfoType.BarBackGround));
				}
				else {
					Rectangle newRect = BorderRect;
					newRect.Width = item.LeftIndent;
					if(item.LeftIndent != 0) this.Rectangles.Add(new RectInfo(null, newRect, RectInfoType.BarBackGround));
					BorderRect.X += item.LeftIndent;
					BorderRect.Width -= item.RightIndent + item.LeftIndent;
					newRect.X = BorderRect.Right;
					newRect.Width = item.RightIndent;
					if(item.RightIndent != 0) this.Rectangles.Add(new RectInfo(null, newRect, RectInfoType.BarBackGround));
				}
			}
		}
	}
	/// <summary>
	/// The extra 16 widens the size from CalcLinkSize and narrows the text box on a bar by the same
	/// amount.
	/// </summary>
	public class BarEmptyLinkViewInfo : BarLinkViewInfo {
		public BarEmptyLinkViewInfo(BarDrawParameters parameters, BarItemLink link) : base(parameters, link) {}

		// those hacks are to fix 16 pix bug at right side
		protected override int CalcLinkHorzRightIndent(Graphics g) {
			return base.CalcLinkHorzRightIndent (g) + 16;
		}
	}
	public class CustomBarLinkWithRightArrowInfo : BarLinkViewInfo {
		public CustomBarLinkWithRightArrowInfo(BarDrawParameters parameters, BarItemLink link) : base(parameters, link) {}
		/// <summary>
		/// When the small arrow shows, the arrow column replaces the right indent.
		/// </summary>
		protected override int CalcLinkHorzRightIndent(Graphics g) { 
			if(!IsShowSmallRightArrow) return ItemLink.RealBarItemHorzIndent;
			else return DrawParameters.BarArrowWidth;
		}
		/// <summary>
		/// The arrow column takes the right indent at the right edge of r and spans its full
		/// height; the drawn arrow is centered in it. No Graphics is needed, so null is passed.
		/// </summary>
		protected override void CalcArrowRect(Rectangle r) {
			ArrowRect = Rectangle.Empty;
			if(IsShowSmallRightArrow) { 
				ArrowRect = r;
				ArrowRect.X = r.Right - CalcLinkHorzRightIndent(null);
				ArrowRect.Width = DrawParameters.BarArrowWidth;
				RealArrowRect = ArrowRect;
				RealArrowRect.Width = DrawParameters.BarRealArrowWidth;
				RealArrowRect.Y += (ArrowRect.Height - DrawParameters.BarRealArrowWidth) / 2;
				RealArrowRect.X += (ArrowRect.Width - DrawParameters.BarRealArrowWidth) / 2;
			}
		}
	}
	internal class BarSystemButtonLinkViewInfo : BarLinkViewInfo {
		public BarSystemButtonLinkViewInfo(BarDrawParameters parameters, BarItemLink link) : base(parameters, link) { }
		/// <summary>
		/// The link's size is its glyph size alone, and it uses no left indent.
		/// </summary>
		public override Size CalcLinkSize(object sourceObject, Graphics g) {
			return this.GlyphSize;
		}
		protected override int CalcLinkHorzLeftIndent(Graphics g) {
			return 0;
		}
	}
}
