/*
 * Paints bar item links, with the base class supplying virtual drawing steps that the subclasses
 * below override per item kind. Draw sends menu links to DrawBarLinkInMenu and toolbar links to
 * DrawBarLink, which combine border, background, glyph, caption, arrow and drop-mark steps.
 * Highlighted background flows through DrawBarLinkFrameAndBackGround, then the highlighted frame,
 * which shrinks the fill rectangle by ref, then GetLinkHighLightedBrush, which may narrow it
 * further, before the final fill. Container and button subclasses report an opened state, so the
 * frame is drawn with the edge that touches the open submenu or dropdown left out.
 */
namespace DorleMex.XtraBars.Painters {
    using System.Drawing;
    using System.Windows.Forms;
    using DorleMex.XtraEditors.ViewInfo;
    
    using DorleMex.XtraBars.ViewInfo;
    using DorleMex.XtraBars.Customization;
    using DorleMex.XtraEditors.Customization;
    
    using XB = DorleMex.XtraBars;
    using ArrowDirection = DorleMex.XtraBars.ViewInfo.ArrowDirection;
    using DorleMex.Utils;

    public class BarLinkPainter : CustomPainter {
        /// <summary>
        /// Nothing is drawn without an arrow area. The highlight border around the arrow appears
        /// only when highlighted or pressed and not in the opened state; the downward arrow itself
        /// is always drawn.
        /// </summary>
        protected virtual void DrawBarLinkArrow(System.Drawing.Graphics g, BarLinkViewInfo info) {
            if(info.ArrowRect.IsEmpty) return;
            if(info.IsShowArrowRect) {
                if(info.IsShowLinkHighlighted || info.IsShowLinkPressed){
                    if(!IsDrawBarLinkHighLightedAndOpened(info)) BarUtils.DrawRectangle(g, info.DrawParameters.BarItemHighLightBorderPen, info.ArrowRect);
                }
            }
            BarUtils.DrawArrow(g, info.DrawParameters.BarItemForeBrush, info.RealArrowRect.Location, info.RealArrowRect.Width, ArrowDirection.Down);
        }

        /// <summary>
        /// The glyph uses the highlight flag but never the checked state; the drop mark comes last
        /// so it lies over everything else.
        /// </summary>
        protected virtual void PaintDrawBarLink(Graphics g, BarLinkViewInfo info, object sourceInfo) {
            bool checkDraw = info.IsShowLinkHighlighted;
            BarUtils.DrawBarLinkGlyph(g, info,  checkDraw, false);
            BarUtils.DrawBarLinkCaption(g, info);
            DrawBarLinkArrow(g, info);
            BarUtils.DrawRectangles(g, info, sourceInfo);
            BarUtils.DrawBarLinkRectangles(g, info, sourceInfo);
            BarUtils.DrawBarLinkDropMark(g, info);
        }

        /// <summary>
        /// SelectRect is split into a glyph column, glyph width plus the indent on both sides (16
        /// px glyph, indent 3 gives 22 px), and the remaining strip. Non-recent links use the
        /// non-recent brush for the column.
        /// </summary>
        protected virtual void DrawBarLinkBackGroundInMenu(System.Drawing.Graphics g, BarLinkViewInfo info, bool check) {
            Rectangle r = info.SelectRect;
            r.Width = info.GlyphRect.Width + info.DrawParameters.SubMenuGlyphHorzIndent * 2;
            System.Drawing.Brush brush = info.DrawParameters.SubMenuGlyphBackGroundBrush;
            if(!info.IsRecentLink) brush = info.DrawParameters.BarNonRecentItemBackBrush;
            BarUtils.FillRectangle(g, brush, r);
            if(check) {
                Rectangle gr = info.GlyphRect;
                BarUtils.FillRectangle(g, info.DrawParameters.BarItemCheckedBackBrush, gr);
            }
            // The strip starts where the column ends and runs to SelectRect's right edge:
            // SelectRect X=0, Width=150 with a 22 px column gives X=22, Width=128.
            r.X = r.Right; r.Width = info.SelectRect.Right - r.X;
            brush = info.BarBackBrush;
            BarUtils.FillRectangle(g, brush, r);
            r = info.LinkRect;
            BarUtils.DrawSelectedFrame(g, info, ref r);
        }

        /// <summary>
        /// Highlighted links get the toolbar-style frame and background with check forced off;
        /// otherwise the menu column background honours check. Caption, shortcut and the
        /// right-pointing submenu arrow share one brush, switched to the disabled brush when the
        /// link is disabled.
        /// </summary>
        protected virtual void InternalDrawBarLinkInMenu(Graphics g, BarLinkViewInfo info, object sourceViewInfo, bool check) {
            bool checkDraw = info.IsShowLinkHighlighted;
            BarUtils.DrawRectangles(g, info, sourceViewInfo);
            if(checkDraw) DrawBarLinkFrameAndBackGround(g, info, false);
            else DrawBarLinkBackGroundInMenu(g, info, check);

            BarUtils.DrawBarLinkGlyph(g, info, checkDraw, check);
            Brush fore = info.DrawParameters.BarItemForeBrush;
            if(!info.ItemLink.Enabled) fore = info.DrawParameters.BarItemDisabledForeBrush;
            BarUtils.DrawString(g, info.ItemLink.DisplayCaption, info.ItemLink.Font, fore,
                info.TextRect, info.LinkCaptionStringFormat);
            if(!info.ShortCutRect.IsEmpty) {
                BarUtils.DrawString(g, info.ItemLink.ShortCutDisplayText, info.ItemLink.Font, fore,
                    info.ShortCutRect, info.DrawParameters.ShortCutStringFormat);
            }
            if(!info.ArrowRect.IsEmpty) {
                BarUtils.DrawArrow(g, fore, info.RealArrowRect.Location, info.RealArrowRect.Width, ArrowDirection.Right);
            }
        }

        /// <summary>
        /// Any of highlighted, pressed or checked takes the highlighted path. Otherwise the plain
        /// bar brush fills the rectangle as DrawSelectedFrame leaves it by ref.
        /// </summary>
        protected virtual void DrawBarLinkFrameAndBackGround(Graphics g, BarLinkViewInfo info, bool check) {
            Rectangle r = info.SelectRect;
            bool checkDraw = info.IsShowLinkHighlighted;
            bool pressed = info.IsShowLinkPressed;
            if(checkDraw || pressed || check) {
                DrawBarLinkFrameAndBackGroundHighLighted(g, info, pressed, checkDraw, check);
            }
            else {
                Brush brush = info.BarBackBrush;
                BarUtils.DrawSelectedFrame(g, info, ref r);
                BarUtils.FillRectangle(g, brush, r);
            }
        }

        /// <summary>
        /// Default: no link is treated as highlighted while its popup is open. Subclasses override
        /// this.
        /// </summary>
        protected virtual bool IsDrawBarLinkHighLightedAndOpened(BarLinkViewInfo info) {
            return false;
        }

        /// <summary>
        /// Default: no frame edge is left open.
        /// </summary>
        protected virtual DrawEmptyLinkBorder GetOpenedLinkEmptyBorder(BarLinkViewInfo info) {
            return DrawEmptyLinkBorder.None;
        }

        /// <summary>
        /// Normal case: a 1 px highlight border, then the fill rectangle is inset 1 px per side
        /// (40x22 becomes 38x20). Opened case: left and right edges are always drawn with
        /// FloatingBorderPen, and the top or bottom edge is skipped when the popup adjoins on that
        /// side.
        /// </summary>
        protected virtual void DrawBarLinkHighLightedFrame(Graphics g, BarLinkViewInfo info, ref Rectangle r) {
            if(!IsDrawBarLinkHighLightedAndOpened(info)) {
                BarUtils.DrawRectangle(g, info.DrawParameters.BarItemHighLightBorderPen, r);
                r.Inflate(-1, -1);
            }
            else {
                Pen pen = info.DrawParameters.FloatingBorderPen;
                DrawEmptyLinkBorder empty = GetOpenedLinkEmptyBorder(info); 
                BarUtils.DrawLine(g, pen, r.Location, new Point(r.X, r.Bottom - 1));
                BarUtils.DrawLine(g, pen, new Point(r.Right - 1, r.Y), new Point(r.Right - 1, r.Bottom - 1));
                if(empty != DrawEmptyLinkBorder.Up )
                    BarUtils.DrawLine(g, pen, r.Location, new Point(r.Right - 1, r.Y));
                if(empty != DrawEmptyLinkBorder.Down )
                    BarUtils.DrawLine(g, pen, new Point(r.X, r.Bottom - 1), new Point(r.Right - 1, r.Bottom - 1));
                // The rectangle shrinks only by the edges actually drawn. With None it loses 1 px
                // top and bottom; with Down only the top row, so the fill reaches the open bottom
                // edge.
                if(empty != DrawEmptyLinkBorder.Up ) {
                    r.Y += 1; r.Height -= 1;
                }
                if(empty != DrawEmptyLinkBorder.Down )
                    r.Height -= 1;
                r.Inflate(-1, 0);
            }

            
        }

        /// <summary>
        /// Brush priority: bar back brush, then highlight when highlighted or pressed, then
        /// checked. Pressed and highlighted ends on the pressed brush, or the checked-pressed brush
        /// when check is set.
        /// </summary>
        protected virtual Brush GetLinkHighLightedBrush(Graphics g, BarLinkViewInfo info, bool pressed, bool highLight, bool check, ref Rectangle back) {
            Brush brush = info.BarBackBrush ;
            if(highLight || pressed) {
                brush = info.DrawParameters.BarItemHighLightBackBrush ;
            }
            if(check) brush = info.DrawParameters.BarItemCheckedBackBrush;
            if(pressed) {
                if(highLight) {
                    // For a button link with an arrow, shown on a toolbar or with the small right
                    // arrow, the arrow area inset 1 px is filled with the brush chosen so far,
                    // before it switches to pressed. back shrinks by ArrowRect.Width - 1 (11 px
                    // arrow removes 10 px), so the main fill stops at the arrow.
                    if(info.ItemLink is BarButtonItemLink && !info.ArrowRect.IsEmpty) {
                        if(!info.IsLinkInMenu || info.IsShowSmallRightArrow) {
                            Rectangle r = info.ArrowRect;
                            r.Inflate(-1, -1);
                            BarUtils.FillRectangle(g, brush, r);
                            back.Width -= (info.ArrowRect.Width - 1);
                        }
                    }
                    brush = info.DrawParameters.BarItemPressedBackBrush;
                    if(check) brush = info.DrawParameters.BarItemCheckedPressedBackBrush;
                }
            }
            return brush;
        }

        /// <summary>
        /// r is adjusted in turn by the frame, the brush choice and DrawSelectedFrame before the
        /// single fill.
        /// </summary>
        protected virtual void DrawBarLinkFrameAndBackGroundHighLighted(Graphics g, BarLinkViewInfo info, 
                                                bool pressed, bool highLight, bool check) {
            Rectangle r = info.SelectRect;
            if(highLight || pressed || check) DrawBarLinkHighLightedFrame(g, info, ref r);
            Brush brush = GetLinkHighLightedBrush(g, info, pressed, highLight, check, ref r);
            BarUtils.DrawSelectedFrame(g, info, ref r);
            BarUtils.FillRectangle(g, brush, r);
        }

        /// <summary>
        /// Menu links without an override: border, unchecked content, then drop mark.
        /// </summary>
        protected virtual void DrawBarLinkInMenu(System.Drawing.Graphics g, BarLinkViewInfo link, object sourceInfo) {
            BarUtils.DrawBarLinkBorder(g, link);
            InternalDrawBarLinkInMenu(g, link, sourceInfo, false);
            BarUtils.DrawBarLinkDropMark(g, link);
        }

        protected virtual void DrawBarLinkBackGround(System.Drawing.Graphics g, BarLinkViewInfo link, object sourceInfo) {
            DrawBarLinkFrameAndBackGround(g, link, false);
        }

        protected virtual void DrawBarLink(System.Drawing.Graphics g, BarLinkViewInfo link, object sourceInfo) {
            BarUtils.DrawBarLinkBorder(g, link);
            DrawBarLinkBackGround(g, link, sourceInfo);
            PaintDrawBarLink(g, link, sourceInfo);
        }

        /// <summary>
        /// info must be a BarLinkViewInfo, or the cast throws; menu links return after the menu
        /// path.
        /// </summary>
        public override void Draw(System.Windows.Forms.PaintEventArgs e, CustomViewInfo info, object sourceInfo) {
            BarLinkViewInfo link = (BarLinkViewInfo)info;
            if(link.IsLinkInMenu) {
                DrawBarLinkInMenu(e.Graphics, link, sourceInfo);
                return;
            }
            DrawBarLink(e.Graphics, link, sourceInfo);
        }
    }
    /// <summary>
    /// ItemLink must be a BarCustomContainerItemLink. The opened state means the link is on a
    /// toolbar, its submenu is open and CanShowHighlighted is set.
    /// </summary>
    public class BarCustomContainerLinkPainter : BarLinkPainter {
        protected override bool IsDrawBarLinkHighLightedAndOpened(BarLinkViewInfo info) {
            BarCustomContainerItemLink containerLink = info.ItemLink as BarCustomContainerItemLink;
            if(info.IsLinkInMenu || !containerLink.Opened || !containerLink.CanShowHighlighted) return false;
            return true;
        }

        /// <summary>
        /// The open edge comes from the submenu's owner rectangle versus its form. Owner bottom
        /// equal to form top means the submenu sits below, so Down; owner top equal to form bottom
        /// gives Up; no submenu control or no touching edge gives None.
        /// </summary>
        protected override DrawEmptyLinkBorder GetOpenedLinkEmptyBorder(BarLinkViewInfo info) {
            BarCustomContainerItemLink containerLink = info.ItemLink as BarCustomContainerItemLink;
            if(containerLink.SubMenuBarControl != null) {
                if(containerLink.SubMenuBarControl.OwnerRectangle.Bottom == containerLink.SubMenuBarControl.Form.Top) return DrawEmptyLinkBorder.Down;
                if(containerLink.SubMenuBarControl.OwnerRectangle.Top == containerLink.SubMenuBarControl.Form.Bottom) return DrawEmptyLinkBorder.Up;
            }
            return DrawEmptyLinkBorder.None;
        }

        /// <summary>
        /// Outside the opened state the base choice applies. In it, the bar's RealBackBrush is
        /// used, or the draw parameters' bar brush when the link has no bar.
        /// </summary>
        protected override Brush GetLinkHighLightedBrush(System.Drawing.Graphics g, BarLinkViewInfo info,
            bool pressed, bool highLight, bool check, ref Rectangle back) {
            BarCustomContainerItemLink containerLink = info.ItemLink as BarCustomContainerItemLink;
            if(info.IsLinkInMenu || !containerLink.Opened || !containerLink.CanShowHighlighted) {
                return base.GetLinkHighLightedBrush(g, info, pressed, highLight, check, ref back);
            }
            if(info.ItemLink.Bar != null) return info.ItemLink.Bar.RealBackBrush;
            return info.DrawParameters.BarBackBrush;
        }
    }

    public class BarButtonLinkPainter : BarLinkPainter {
        /// <summary>
        /// A link counts as checked only for a Check-style BarButtonItem that is down; the item
        /// must be a BarButtonItem.
        /// </summary>
        protected virtual bool IsChecked(BarLinkViewInfo link) {
            BarButtonItem item = link.ItemLink.Item as BarButtonItem;
            return item.ButtonStyle == BarButtonStyle.Check && item.Down;
        }

        protected override void DrawBarLinkBackGround(System.Drawing.Graphics g, BarLinkViewInfo link, object sourceInfo) {
            DrawBarLinkFrameAndBackGround(g, link, IsChecked(link));
        }

        /// <summary>
        /// Unlike the base menu path, no link border is drawn; the content reflects the checked
        /// state.
        /// </summary>
        protected override void DrawBarLinkInMenu(System.Drawing.Graphics g, BarLinkViewInfo link, object sourceInfo) {
            InternalDrawBarLinkInMenu(g, link, sourceInfo, IsChecked(link));
            BarUtils.DrawBarLinkDropMark(g, link);
        }

        /// <summary>
        /// When opened on a toolbar the fill is always the draw parameters' bar brush, whether or
        /// not the link belongs to a bar.
        /// </summary>
        protected override Brush GetLinkHighLightedBrush(System.Drawing.Graphics g, BarLinkViewInfo info,
            bool pressed, bool highLight, bool check, ref Rectangle back) {
            BarButtonItemLink l = info.ItemLink as BarButtonItemLink;
            if(info.IsLinkInMenu || !l.Opened) {
                return base.GetLinkHighLightedBrush(g, info, pressed, highLight, check, ref back);
            }
            return info.DrawParameters.BarBackBrush;
        }

        protected override bool IsDrawBarLinkHighLightedAndOpened(BarLinkViewInfo info) {
            BarButtonItemLink l = info.ItemLink as BarButtonItemLink;
            if(info.IsLinkInMenu || !l.Opened) return false;
            return true;
        }

        protected override DrawEmptyLinkBorder GetOpenedLinkEmptyBorder(BarLinkViewInfo info) {
            BarButtonItemLink l = info.ItemLink as BarButtonItemLink;
            // The link rectangle's location is converted to screen coordinates with its size kept,
            // then compared with the dropdown control's bounds. Link bottom equal to control top
            // gives Down, link top equal to control bottom gives Up, otherwise None.
            if(l.Item.DropDownControl != null && l.LinkViewInfo != null) {
                Rectangle rControl = l.Item.DropDownControl.Bounds;
                Rectangle rLink = l.LinkViewInfo.LinkRect;
                rLink.Location = l.LinkPointToScreen(rLink.Location);
                if(rLink.Bottom == rControl.Top) return DrawEmptyLinkBorder.Down;
                if(rLink.Top == rControl.Bottom) return DrawEmptyLinkBorder.Up;
            }
            return DrawEmptyLinkBorder.None;
        }

    }

    public class BarQuickCustListLinkPainter : BarButtonLinkPainter {
        /// <summary>
        /// Checked here means the customizing link is currently visible.
        /// </summary>
        protected override bool IsChecked(BarLinkViewInfo link) {
            BarQuickCustListItemLink item = link.ItemLink as BarQuickCustListItemLink;
            return item.CustomizingLinkVisible;
        }

        /// <summary>
        /// Draws this link through the button path, then renders the customizing link with the
        /// painter registered for its item type. That image is placed right of this link's glyph.
        /// </summary>
        public override void Draw(PaintEventArgs e, CustomViewInfo info, object sourceInfo) {
            Graphics g = e.Graphics;
            XB.ViewInfo.BarQuickCustListLinkViewInfo viewInfo = info as XB.ViewInfo.BarQuickCustListLinkViewInfo;
            DorleMex.XtraBars.BarQuickCustListItemLink customLink = viewInfo.ItemLink as BarQuickCustListItemLink;
            // The registry is indexed by the customizing link's item type; the entry must be a
            // BarLinkPainter.
            BarLinkPainter painter = (BarLinkPainter)viewInfo.ItemLink.Manager.LinkPainters[customLink.CustomizingLink.Item.GetType()];
            // The inner view info takes the outer highlight state so both parts highlight
            // together.
            viewInfo.linkViewInfo.HighLight = viewInfo.IsShowLinkHighlighted;
            //draw Quick link with customizing link as background
            try {
                // The bitmap is 3 px narrower than the inner link rectangle. The translation maps
                // point (X+1, Y) of that rectangle to bitmap (0,0); a link at (10,4) sized 120x22
                // gives a 117x22 bitmap shifted by (-11,-4).
                Bitmap bmp = new Bitmap(viewInfo.linkViewInfo.LinkRect.Width - 3, viewInfo.linkViewInfo.LinkRect.Height, g);
                Graphics gs = Graphics.FromImage(bmp);
                gs.TranslateTransform(-viewInfo.linkViewInfo.LinkRect.Location.X - 1, -viewInfo.linkViewInfo.LinkRect.Location.Y);
                base.Draw(e, info, sourceInfo);
                painter.Draw(new PaintEventArgs(gs, Rectangle.Empty), viewInfo.linkViewInfo, sourceInfo);
                // The target area starts 1 px right of the glyph and matches the bitmap size. It
                // is filled with the system control colour first only when the manager has no
                // submenu background image.
                Rectangle rect = new Rectangle(viewInfo.GlyphRect.Right + 1, viewInfo.LinkRect.Top, bmp.Width, bmp.Height);
                if(viewInfo.ItemLink.Manager.SubMenuBackgroundImage == null)
                    g.FillRectangle(SystemBrushes.Control, rect);
                DorleMex.Utils.Paint.XPaint.Graphics.DrawImage(g, bmp, viewInfo.GlyphRect.Right + 1, 
                    viewInfo.LinkRect.Top, new Rectangle(0, 0, bmp.Width, bmp.Height), GraphicsUnit.Pixel);
                gs.Dispose();
                bmp.Dispose();
            }
            finally {   }
        }
    }

    public class BarRecentExpanderLinkPainter : BarLinkPainter {
        /// <summary>
        /// Both parts are laid out on LinkRect rather than SelectRect: the glyph column, then the
        /// bar brush for the rest. Caption and glyph are drawn only while highlighted, and the
        /// downward expand mark only when its rectangle is non-empty.
        /// </summary>
        protected override void DrawBarLinkInMenu(Graphics g, BarLinkViewInfo link, object sourceInfo) {
            Rectangle r = link.LinkRect;
            r.Width = link.GlyphRect.Width + link.DrawParameters.SubMenuGlyphHorzIndent * 2;
            BarUtils.FillRectangle(g, link.DrawParameters.SubMenuGlyphBackGroundBrush, r);
            r.X = r.Right; r.Width = link.LinkRect.Right - r.X;
            BarUtils.FillRectangle(g, link.BarBackBrush, r);
            if(link.IsShowLinkHighlighted) InternalDrawBarLinkInMenu(g, link, sourceInfo, false);
            XB.ViewInfo.BarRecentExpanderItemLinkViewInfo viewInfo = link as XB.ViewInfo.BarRecentExpanderItemLinkViewInfo;
            if(!viewInfo.RealMarkRect.IsEmpty) {
                BarUtils.DrawMark(g, link.DrawParameters.BarExpandMarkPen, viewInfo.RealMarkRect.Location, 
                    viewInfo.RealMarkRect.Width, DorleMex.XtraBars.ViewInfo.ArrowDirection.Down);
            }
        }
    }

    public class BarQuickCustomizationLinkPainter : BarCustomContainerLinkPainter {
        /// <summary>
        /// No link border is drawn, and the background never uses the checked state. On a
        /// horizontal bar the mark points right and the arrow down; on a vertical bar the mark
        /// points down and the arrow left.
        /// </summary>
        protected override void DrawBarLink(Graphics g, BarLinkViewInfo info, object sourceInfo) {
            DrawBarLinkFrameAndBackGround(g, info, false);
            XB.ViewInfo.BarControlViewInfo viewInfo = info.BarControl.BarViewInfo as XB.ViewInfo.BarControlViewInfo;
            XB.ViewInfo.BarQuickCustomizationLinkViewInfo linkInfo = info as XB.ViewInfo.BarQuickCustomizationLinkViewInfo;
            if(!linkInfo.RealMarkRect.IsEmpty) {
                BarUtils.DrawMark(g, info.DrawParameters.BarExpandMarkPen, linkInfo.RealMarkRect.Location, linkInfo.RealMarkRect.Width, 
                    !viewInfo.IsVertical ? ArrowDirection.Right : ArrowDirection.Down);
            }
            if(!linkInfo.RealArrowRect.IsEmpty) {
                BarUtils.DrawArrow(g, info.DrawParameters.BarItemForeBrush, info.RealArrowRect.Location, info.RealArrowRect.Width,
                    !viewInfo.IsVertical ? ArrowDirection.Down : ArrowDirection.Left);
            }
        }
    }

    public class BarStaticLinkPainter : BarLinkPainter {
        /// <summary>
        /// Repeats the base toolbar sequence: border, background, then content.
        /// </summary>
        protected override void DrawBarLink(Graphics g, BarLinkViewInfo link, object sourceInfo) {
            BarUtils.DrawBarLinkBorder(g, link);
            DrawBarLinkBackGround(g, link, sourceInfo);
            PaintDrawBarLink(g, link, sourceInfo);
        }
    }
}
