/*
 * Lays out a bar control form. The window rectangle is inset by 2 pixels to give the content, and
 * the content loses a caption strip at the top when IsShowCaption is true. The bar area then
 * equals the content. The base class shows no caption and no caption text.
 * FloatingBarControlFormViewInfo turns the caption on and takes its text from the bar name of the
 * form passed as the source object.
 */
using DorleMex.Utils.Drawing;
using System.Drawing;
using DorleMex.XtraBars.Forms;

namespace DorleMex.XtraBars.ViewInfo {
	public class BarControlFormViewInfo : CustomViewInfo {
		internal BarControlForm controlForm;
		public Rectangle WindowRect;
		public Rectangle ShadowRect;
		public Rectangle CaptionRect;
		public Rectangle BarRect;
		public Rectangle ContentRect;
		public string CaptionText;
		public BarControlFormViewInfo(BarDrawParameters parameters, BarControlForm controlForm)
			: base(parameters) {
			Clear();
			this.controlForm = controlForm;
		}
		public BarControlForm ControlForm {
			get { return controlForm; }
		}
		public virtual bool IsShowCaption {
			get {
				return false;
			}
		}
		public virtual bool IsShowShadow {
			get {
				return DrawParameters.BarControlFormHasShadow;
			}
		}
		public virtual Brush FormBackBrush {
			get {
				return DrawParameters.FloatingWindowBrush;
			}
		}
		public override void Clear() {
			ContentRect = WindowRect = ShadowRect = CaptionRect = BarRect = Rectangle.Empty;
			CaptionText = "";
			SourceObject = null;
			base.Clear();
		}
		public virtual Size CalcMinSize() {
			// For example, a border indent of 3 gives a 6 by 6 minimum, plus the title bar height
			// when a caption is shown.
			Size resultSize = new Size(DrawParameters.BarControlFormBorderIndent * 2, DrawParameters.BarControlFormBorderIndent * 2);
			if(IsShowCaption) {
				resultSize.Height += ControlForm.TitleBar.CalcHeight(null, 0);
			}
			return resultSize;
		}
		protected virtual int CalcShadowSize() {
			return DrawParameters.FloatingShadowSize;
		}
		protected virtual string GetCaptionText() {
			return "";
		}
		public override void CalcViewInfo(Graphics g, object sourceObject, Rectangle r) {
			Clear();
			SourceObject = sourceObject;
			WindowRect = r;
			// An empty rectangle leaves every other rectangle cleared and ready unset.
			if(r.IsEmpty) return;
			Rectangle wr = WindowRect;
			// For example, a window of (0,0,200,100) gives wr (2,2,196,96). A caption height of 18
			// then moves the content Y to 20 with height 98-20=78.
			wr.Inflate(-2, -2);
			ContentRect = wr;
			if(IsShowCaption) {
				CaptionRect = wr;
				CaptionRect.Height = ControlForm.TitleBar.CalcHeight(g, 0);
				ControlForm.TitleBar.BeginUpdate();
				ControlForm.TitleBar.Caption = GetCaptionText();
				ControlForm.TitleBar.EndUpdate();
				ControlForm.TitleBar.ElementRectangle = CaptionRect;
				ContentRect.Y = CaptionRect.Bottom;
			}
			// The height is recomputed so the content still reaches wr's bottom after its top
			// moved below the caption.
			ContentRect.Height = wr.Bottom - ContentRect.Top;
			BarRect = ContentRect;
			ready = true;
		}
	}
	public class FloatingBarControlFormViewInfo : BarControlFormViewInfo {
		public FloatingBarControlFormViewInfo(BarDrawParameters parameters)
			: base(parameters, null) {
			Clear();
		}
		public override bool IsShowCaption {
			get {
				return true;
			}
		}
		protected override string GetCaptionText() {
			// SourceObject must be a BarControlForm, or the cast throws.
			BarControlForm form = (BarControlForm)SourceObject;
			return form.BarControl.BarName;
		}
	}
}
