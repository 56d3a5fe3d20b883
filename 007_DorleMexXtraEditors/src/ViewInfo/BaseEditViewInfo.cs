using System;
using System.Drawing;
using System.Windows.Forms;
using DorleMex.Utils;
using DorleMex.Utils.Drawing;
using DorleMex.XtraEditors.Controls;
using DorleMex.XtraEditors.Persistent;

namespace DorleMex.XtraEditors.ViewInfo {
	/// <summary>
	/// How much of an editor is drawn: None leaves the buttons out (an editor cell that is not
	/// being edited), Full draws everything.
	/// </summary>
	public enum DetailLevel { None, Minimum, Full }

	/// <summary>
	/// An editor whose height follows its width (wrapped text, pictures).
	/// </summary>
	public interface IHeightAdaptable {
		int CalcHeight(Graphics g, int width);
	}

	/// <summary>
	/// What the painter of an editor draws: its bounds and state, the value and its display text,
	/// the style and brushes. Calc lays the parts out; Compare tells whether a new layout differs
	/// from an older copy and collects the areas to repaint in UpdateRegion.
	/// </summary>
	public class BaseEditViewInfo {
		PersistentBaseEdit persistent;
		ViewStyle style;
		object editValue;
		protected string displayText = "";
		protected bool calculated;
		Rectangle bounds = Rectangle.Empty;
		Rectangle focusRect = Rectangle.Empty;
		ButtonStates state = ButtonStates.Normal;
		bool enabled = true, focused, useXPPaint;
		DetailLevel detailLevel = DetailLevel.Full;
		public bool AlwaysHotTrack;
		public bool DrawFocusRect = true;
		public string FormatString = "";
		public Region UpdateRegion;

		public BaseEditViewInfo(PersistentBaseEdit persistent) {
			this.persistent = persistent;
			if(persistent != null) {
				style = persistent.Style;
				FormatString = persistent.FormatString;
				useXPPaint = persistent.RaiseQueryXPThemeSupport();
			}
			else style = new ViewStyle();
		}
		public PersistentBaseEdit Persistent { get { return persistent; } }
		public ViewStyle Style {
			get { return style; }
			set { style = value == null ? new ViewStyle() : value; }
		}
		public virtual object EditValue {
			get { return editValue; }
			set {
				editValue = value;
				SetDisplayText();
			}
		}
		public string DisplayText { get { return displayText; } }
		/// <summary>
		/// The text of EditValue as the settings format it.
		/// </summary>
		protected virtual void SetDisplayText() {
			displayText = persistent == null ? (editValue == null ? "" : editValue.ToString()) : persistent.GetDisplayText(editValue);
			if(displayText == null) displayText = "";
		}
		public void SetDisplayText(string text) {
			displayText = text == null ? "" : text;
		}
		public Rectangle Bounds {
			get { return bounds; }
			set { bounds = value; }
		}
		public Rectangle FocusRect { get { return focusRect; } }
		public ButtonStates State {
			get { return state; }
			set { state = value; }
		}
		public bool Enabled {
			get { return enabled; }
			set { enabled = value; }
		}
		public bool Focused {
			get { return focused; }
			set { focused = value; }
		}
		public bool UseXPPaint {
			get { return useXPPaint; }
			set { useXPPaint = value; }
		}
		public DetailLevel DetailLevel {
			get { return detailLevel; }
			set {
				if(detailLevel == value) return;
				detailLevel = value;
				DetailLevelChanged();
			}
		}
		protected virtual void DetailLevelChanged() { }
		/// <summary>
		/// Space between the border and the text.
		/// </summary>
		public virtual int BorderIndent { get { return 1; } }
		public Color BackColor { get { return enabled ? Style.BackColor : persistent.DisabledBackColor; } }
		public Color ForeColor { get { return enabled ? Style.ForeColor : persistent.DisabledForeColor; } }
		public Color LayerColor { get { return persistent.LayerColor.IsEmpty ? SystemColors.Control : persistent.LayerColor; } }
		public Brush BackBrush { get { return enabled ? Style.BackBrush : BrushSetCollection.GetItem(persistent.DisabledBackColor).Normal.Brush; } }
		public Brush ForeBrush { get { return enabled ? Style.ForeBrush : BrushSetCollection.GetItem(persistent.DisabledForeColor).Normal.Brush; } }
		public virtual void CreateResources() { Style.CreateResources(); }
		public virtual void ReleaseResources() { }

		/// <summary>
		/// Reads the settings again: style, native look and the display text.
		/// </summary>
		public virtual void Update(PersistentBaseEdit p) {
			if(p == null) return;
			persistent = p;
			style = p.Style;
			FormatString = p.FormatString;
			useXPPaint = p.RaiseQueryXPThemeSupport();
			SetDisplayText();
		}
		public void Update() { Update(persistent); }

		/// <summary>
		/// Lays the editor out in bounds for the given mouse buttons and position: the state is
		/// Disabled, Pressed (left button down over it), Hot (mouse over it) or Normal.
		/// </summary>
		public virtual void Calc(MouseButtons buttons, Point mousePosition, Rectangle bounds) {
			this.bounds = bounds;
			if(!enabled) state = ButtonStates.Disabled;
			else if(bounds.Contains(mousePosition) && buttons == MouseButtons.Left) state = ButtonStates.Pressed;
			else if(AlwaysHotTrack || bounds.Contains(mousePosition)) state = ButtonStates.Hot;
			else state = ButtonStates.Normal;
			CalcFocusRect(persistent == null ? bounds : persistent.BorderStyleTranslated.ClientRectangle(bounds));
			calculated = true;
		}
		protected void CalcFocusRect(Rectangle r) {
			r.Inflate(-1, -1);
			focusRect = r.Width > 0 && r.Height > 0 ? r : Rectangle.Empty;
		}
		public virtual ObjectType HitTestInfo(int x, int y) {
			return bounds.Contains(x, y) ? ObjectType.TextEditor : ObjectType.Disposed;
		}

		/// <summary>
		/// Text height of the editor from the measured one; multi-line editors change it.
		/// </summary>
		protected virtual int TextHeightByFont(int calculatedHeight) { return calculatedHeight; }
		/// <summary>
		/// Size of the display text, wrapped at width when width is above 0.
		/// </summary>
		public Size CalcTextSize(Graphics g, int width) {
			SizeF s = Style.CalcTextSize(g, displayText, width);
			return new Size((int)Math.Ceiling(s.Width), (int)Math.Ceiling(s.Height));
		}
		/// <summary>
		/// The smallest size that shows the whole display text with border and indent.
		/// </summary>
		protected virtual Size CalcBestFitCore(Graphics g) {
			Size text = CalcTextSize(g, 0);
			text.Height = TextHeightByFont(Math.Max(text.Height, Style.Font.Height));
			int border = persistent == null ? 0 : persistent.BorderStyleTranslated.Width;
			return new Size(text.Width + 2 * (border + BorderIndent) + 2, text.Height + 2 * (border + BorderIndent) + 2);
		}
		public Size CalcBestFit(Graphics g) { return CalcBestFitCore(g); }
		public int CalcMinHeight(Graphics g) { return CalcBestFitCore(g).Height; }

		public virtual void Assign(BaseEditViewInfo info) {
			if(info == null) return;
			persistent = info.persistent;
			style = info.style;
			editValue = info.editValue;
			displayText = info.displayText;
			calculated = info.calculated;
			bounds = info.bounds;
			focusRect = info.focusRect;
			state = info.state;
			enabled = info.enabled;
			focused = info.focused;
			useXPPaint = info.useXPPaint;
			detailLevel = info.detailLevel;
			AlwaysHotTrack = info.AlwaysHotTrack;
			DrawFocusRect = info.DrawFocusRect;
			FormatString = info.FormatString;
		}
		/// <summary>
		/// True when info would be drawn the same; otherwise the changed areas are added to
		/// UpdateRegion (here the whole editor) and the result is false.
		/// </summary>
		public virtual bool Compare(BaseEditViewInfo info) {
			if(info == null) return false;
			if(bounds != info.bounds || state != info.state || enabled != info.enabled || focused != info.focused ||
				displayText != info.displayText || style != info.style || useXPPaint != info.useXPPaint ||
				DrawFocusRect != info.DrawFocusRect || focusRect != info.focusRect) {
				if(UpdateRegion != null) {
					UpdateRegion.Union(bounds);
					UpdateRegion.Union(info.bounds);
				}
				return false;
			}
			return true;
		}
		public override string ToString() {
			return GetType().Name + " Bounds: " + bounds.ToString() + " State: " + state.ToString();
		}
	}
}
