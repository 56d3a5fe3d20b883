/*
 * CheckEditViewInfo holds the layout and state of a check editor. Calc runs the base layout, sizes
 * the mark from the style's images or a 13-pixel default, clamps it to the client area and places
 * it by CheckAlign. It then lays out the caption beside the mark and derives NullState and the
 * focus rectangle. CalcNullState folds the check state, null style, pushed state and border
 * setting into ButtonState flags. Compare adds changed mark and caption areas to UpdateRegion
 * against a previous view info, and Assign copies those same fields.
 */
namespace DorleMex.XtraEditors.ViewInfo {
	using DorleMex.Utils;
	using DorleMex.Utils.Text;
	using DorleMex.Utils.Text.Internal;
	using System;
	using System.Drawing;
	using System.Windows.Forms;
	using DorleMex.Utils.Drawing;
	using DorleMex.Utils.Win.Hook;
	using DorleMex.XtraEditors.Controls;
	using DorleMex.XtraEditors.Drawing;
	public class CheckEditViewInfo : BaseEditViewInfo {
		public ButtonState NullState;
		public ButtonStates State;
		CheckState checkState;
		public bool CheckPushed, UseImage;
		public Rectangle CheckRect = Rectangle.Empty;
		public Rectangle CheckRectNoStretch = Rectangle.Empty;
		public Rectangle TextRect = Rectangle.Empty;
		/// <summary>
		/// This is the side in pixels of the mark when no images are used.
		/// </summary>
		int defaultSize = 13;
		public CheckEditViewInfo(DorleMex.XtraEditors.Persistent.PersistentBaseEdit persist) : base(persist) {}
		ButtonState CalcNullState() {
			ButtonState res = ButtonState.Normal;
			CheckState state = CheckState;
			// A null or DBNull value counts as indeterminate whatever CheckState says, so
			// NullStyle chooses the look.
			if(EditValue == null || EditValue == DBNull.Value) state = CheckState.Indeterminate;
			switch(state) {
				case CheckState.Checked : res = ButtonState.Checked;break;
				case CheckState.Unchecked : res = ButtonState.Normal;break;
				case CheckState.Indeterminate : 
				// For example, InactiveChecked gives Inactive|Checked, which is greyed but ticked.
				// A NullStyle value not listed here leaves Normal.
				switch((Persistent as DorleMex.XtraEditors.Persistent.PersistentCheckEdit).NullStyle) {
						case StyleIndeterminate.Inactive: res = ButtonState.Inactive;break;
						case StyleIndeterminate.Unchecked: res = ButtonState.Normal;break;
						case StyleIndeterminate.InactiveChecked: res = ButtonState.Inactive | ButtonState.Checked;break;
					}
					break;
			}
			// For example, a pushed, checked box without Border3D gives Checked|Pushed|Flat.
			if(CheckPushed) res |= ButtonState.Pushed;
			if(!(this.Persistent as DorleMex.XtraEditors.Persistent.PersistentCheckEdit).Border3D) {
				res |= ButtonState.Flat;
			}
			return res;
		}
		public CheckState CheckState {
			get { return checkState; }
			set {
				checkState = value;
			}
		}
		public override object EditValue {
			get { return base.EditValue; }
			set {
				// The comparison is by reference, so CheckState is recomputed whenever a different
				// object is given.
				if(base.EditValue != value) {
					base.EditValue = value;
					CheckState = (Persistent as DorleMex.XtraEditors.Persistent.PersistentCheckEdit).GetCheckState(value);
				}
			}
		}
		public override void Assign(BaseEditViewInfo info) {
			CheckEditViewInfo vi = info as CheckEditViewInfo;
			// Fields are copied only from another CheckEditViewInfo, and CheckState is copied
			// rather than derived from EditValue.
			base.Assign(info);
			if(info is CheckEditViewInfo) {
				this.CheckState = vi.CheckState;
				this.CheckPushed= vi.CheckPushed;
				this.CheckRect = vi.CheckRect;
				this.TextRect = vi.TextRect;
				this.CheckRectNoStretch = vi.CheckRectNoStretch;
				this.State = vi.State;
				this.NullState= vi.NullState;
			}
		}
		public override bool Compare(BaseEditViewInfo info) {
			bool res = base.Compare(info);
			CheckEditViewInfo o = info as CheckEditViewInfo;
			if(o != null) {
				if(NullState != o.NullState ||
					State != o.State ||
					CheckState != o.CheckState ||
					CheckPushed != o.CheckPushed ||
					CheckRect != o.CheckRect ||
					EditValue != o.EditValue) {
					// Changes to the mark redraw the current CheckRect grown by 1 pixel on each
					// side.
					if(UpdateRegion != null) {
						Rectangle rect = this.CheckRect;
						rect.Inflate(1, 1);
						UpdateRegion.Union(rect);
					}
					res = false;
				}
				// When the caption or the unstretched mark moves, both the old and the new areas
				// are redrawn.
				if(TextRect != o.TextRect) {
					if(UpdateRegion != null) {
						UpdateRegion.Union(o.TextRect);
						UpdateRegion.Union(this.TextRect);
					}
					res = false;
				}
				if(CheckRectNoStretch != o.CheckRectNoStretch){ 
					if(UpdateRegion != null) {
						UpdateRegion.Union(o.CheckRectNoStretch);
						UpdateRegion.Union(this.CheckRectNoStretch);
					}
					res = false;
				}
			}
			return res;
		}
		/// <summary>
		/// Places the mark by CheckAlign (left of the caption, right of it, or alone in the
		/// middle) at the size of the pictures of the style, and the caption beside it.
		/// </summary>
		public override void Calc(MouseButtons buttons, Point mousePosition, Rectangle bounds) {
			base.Calc(buttons, mousePosition, bounds);
			DorleMex.XtraEditors.Persistent.PersistentCheckEdit p = Persistent as DorleMex.XtraEditors.Persistent.PersistentCheckEdit;
			Rectangle client = p.BorderStyleTranslated.ClientRectangle(bounds);
			// Images are used for any style other than Standard and Radio.
			UseImage = p.CheckStyle != CheckStyles.Standard && p.CheckStyle != CheckStyles.Radio;
			// An image style with MaxImageWidth 0 falls back to 13 by 13. For example, 16x16
			// images in a 10-pixel-high client clamp to 16x10.
			Size size = UseImage && p.MaxImageWidth > 0 ? new Size(p.MaxImageWidth, p.MaxImageHeight) : new Size(defaultSize, defaultSize);
			size = new Size(Math.Min(size.Width, client.Width), Math.Min(size.Height, client.Height));
			// The mark is centred vertically; for example, client top 2, height 20 and a 13-pixel
			// mark give y = 2 + 3 = 5.
			int y = client.Top + (client.Height - size.Height) / 2;
			int x;
			switch(p.CheckAlign) {
				// NoText centres the mark, LeftText puts it 2 pixels from the right so the caption
				// sits on its left, and every other alignment puts it 2 pixels from the left.
				case CheckAlignStyles.NoText: x = client.Left + (client.Width - size.Width) / 2; break;
				case CheckAlignStyles.LeftText: x = client.Right - 2 - size.Width; break;
				default: x = client.Left + 2; break;
			}
			CheckRectNoStretch = new Rectangle(x, y, size.Width, size.Height);
			// StretchImage gives the mark the full client height at the same x, while the caption
			// is laid out against the unstretched rectangle.
			CheckRect = UseImage && p.StretchImage ? new Rectangle(x, client.Top, size.Width, client.Height) : CheckRectNoStretch;
			switch(p.CheckAlign) {
				// The caption starts 4 pixels past the mark, and Max keeps its width from going
				// negative in a narrow client.
				case CheckAlignStyles.RightText: TextRect = Rectangle.FromLTRB(CheckRectNoStretch.Right + 4, client.Top, Math.Max(CheckRectNoStretch.Right + 4, client.Right - 1), client.Bottom); break;
				case CheckAlignStyles.LeftText: TextRect = Rectangle.FromLTRB(client.Left + 1, client.Top, Math.Max(client.Left + 1, CheckRectNoStretch.Left - 4), client.Bottom); break;
				default: TextRect = Rectangle.Empty; break;
			}
			State = base.State;
			NullState = CalcNullState();
			// The focus rectangle covers the whole client with FullFocusRect or when there is no
			// caption; otherwise it is the caption widened by 1 pixel on each side.
			if(p.FullFocusRect || TextRect.IsEmpty) CalcFocusRect(client);
			else CalcFocusRect(Rectangle.Inflate(TextRect, 1, 0));
		}
		protected override Size CalcBestFitCore(Graphics g) {
			Size res = base.CalcBestFitCore(g);
			int includeHeight = ((Persistent as DorleMex.XtraEditors.Persistent.PersistentCheckEdit).MaxImageHeight);
			// The UserDefined style adds 2 pixels to the image height, and the best-fit height is
			// at least this value.
			if(((Persistent as DorleMex.XtraEditors.Persistent.PersistentCheckEdit)).CheckStyle == CheckStyles.UserDefined) includeHeight += 2;
			res.Height = Math.Max(res.Height, includeHeight);
			return res;
		}
	}
}
