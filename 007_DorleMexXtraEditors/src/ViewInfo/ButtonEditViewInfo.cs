/*
 * Lays out and compares the state of an editor with buttons. Calc places clones of the settings'
 * buttons inside the border, marks which one is hot or pressed from the mouse and
 * ManualPressedButton, and shrinks EditRect to the space left. Compare adds changed buttons, or
 * the whole bounds, to UpdateRegion. Assign takes clones of another view info's buttons so the two
 * can be compared later. HitTestInfo and the painter both read the Buttons array.
 */
using System;
using System.Drawing;
using DorleMex.XtraEditors.Registrator;
using DorleMex.Utils;
using DorleMex.XtraEditors.Controls;
using System.Windows.Forms;
using DorleMex.XtraEditors.Persistent;
using DorleMex.XtraEditors.Repository;
using DorleMex.Utils.Paint;
using DorleMex.Utils.Drawing;
using DorleMex.Utils.About;

namespace DorleMex.XtraEditors.ViewInfo {
	public class ButtonEditViewInfo : TextEditViewInfo {
		protected int buttonsWidth = 0;
		/// <summary>
		/// One-pixel strips between the buttons and the text area, empty when no button sits on
		/// that side.
		/// </summary>
		public Rectangle LeftIndent, RightIndent;
		/// <summary>
		/// Holds the RealId of the button, its position in the settings' collection, or -1 for
		/// none.
		/// </summary>
		public int PressedButtonIndex;
		public int ActiveButtonIndex;
		public bool ShowButtons;
		public EditorButton[] Buttons;
		/// <summary>
		/// Slot of the button pressed through its keyboard shortcut, or -1. SetButtonState treats
		/// this button as pressed whatever the mouse does.
		/// </summary>
		private int manualPressedButton = -1;

		protected override void DetailLevelChanged() {
			// Only Full and None change ShowButtons; other detail levels leave it unchanged.
			switch(DetailLevel) {
				case DetailLevel.Full: ShowButtons = true; break;
				case DetailLevel.None: ShowButtons = false; break;
			}
		}

		public ButtonEditViewInfo(PersistentBaseEdit persist) : base (persist) {
			PressedButtonIndex = -1;
			ActiveButtonIndex = -1;
			Buttons = null;
			ShowButtons = false;
			DetailLevel = DetailLevel.None;
		}
		/// <summary>
		/// A null first slot counts as having no buttons.
		/// </summary>
		protected bool HasButtons { get { return Buttons != null && Buttons.Length > 0 && Buttons[0] != null; } }
		protected override Size CalcBestFitCore(Graphics g) {
			// Before any layout the buttons have no bounds, so a layout is run in a 200 by 50
			// rectangle to get their widths.
			if(!calculated)
				Calc(MouseButtons.None, Point.Empty, new Rectangle(0, 0, 200, 50));
			Size res = base.CalcBestFitCore(g);
			if(HasButtons) {
				bool hasLeft = false, hasRight = false;
				Size minButtonSize = Size.Empty;
				for(int i = 0; Buttons != null && i < Buttons.Length; i++) {
					if(Buttons[i] != null) {
						minButtonSize = Buttons[i].CalcMinSize();
						res.Height = Math.Max(res.Height, minButtonSize.Height);
						res.Width += Buttons[i].Bounds.Width;
						if(Buttons[i].IsLeft) hasLeft = true;
						else hasRight = true;
					}
				}
				// Adds one pixel per side that has buttons, for the indent strip Calc leaves
				// there. Two right-side buttons 17 wide add 17 + 17 + 1 = 35.
				res.Width += (hasLeft ? 1 : 0) +  (hasRight ? 1 : 0);
			}
			return res;
		}
		public override string ToString() {
			return base.ToString () + " PressedButtonIndex: " + PressedButtonIndex.ToString() + " ActiveButtonIndex: " + ActiveButtonIndex.ToString();
		}
		protected virtual bool CompareButtons(EditorButton[] buttonsForCompare) {
			bool result = true;
			// Two null arrays match. One null array or different lengths is a mismatch, and in
			// that case no region is added.
			if(Buttons == null || buttonsForCompare == null || Buttons.Length != buttonsForCompare.Length) {
				if(Buttons == null && buttonsForCompare == null)
					return true;
				return false;
			}
			for(int i = 0; i < Buttons.Length; i++) {
				// Only the non-null slots of this array are compared. Each appearance difference
				// adds both buttons' bounds to UpdateRegion.
				if(Buttons[i] != null && !Buttons[i].CompareAppearance(buttonsForCompare[i])) {
					if(UpdateRegion != null) {
						UpdateRegion.Union(Buttons[i].Bounds);
						if(buttonsForCompare[i] != null)
							UpdateRegion.Union(buttonsForCompare[i].Bounds);
					}
					result = false;
				}
			}
			return result;
		}
		protected Rectangle ExpandRectangle(Rectangle r) {
			r.Inflate(1, 1);
			return r;
		}
		public override bool Compare(BaseEditViewInfo viewInfo) {
			bool res = base.Compare(viewInfo);
			ButtonEditViewInfo vi = viewInfo as ButtonEditViewInfo;
			if(vi != null) {
				if(Buttons != null && vi.Buttons != null) {
					EditorButton n1, n2;
					// A changed pressed or hot index repaints only the two buttons involved. Each
					// one is looked up only when its index is inside its own array.
					if(PressedButtonIndex != vi.PressedButtonIndex) {
						if(UpdateRegion != null) {
							n1 = (vi.PressedButtonIndex >= 0 && vi.PressedButtonIndex < vi.Buttons.Length) ? vi.Buttons[vi.PressedButtonIndex] : null;
							if(n1 != null) UpdateRegion.Union(n1.Bounds);
							n2 = (PressedButtonIndex >= 0 && PressedButtonIndex < Buttons.Length) ? Buttons[PressedButtonIndex] : null;
							if(n2 != null) UpdateRegion.Union(n2.Bounds);
						}
						res = false;
					}
					if(ActiveButtonIndex != vi.ActiveButtonIndex) {
						if(UpdateRegion != null) {
							n1 = (vi.ActiveButtonIndex >= 0 && vi.ActiveButtonIndex < vi.Buttons.Length) ? vi.Buttons[vi.ActiveButtonIndex] : null;
							if(n1 != null) UpdateRegion.Union(n1.Bounds);
							n2 = (ActiveButtonIndex >= 0 && ActiveButtonIndex < Buttons.Length) ? Buttons[ActiveButtonIndex] : null;
							if(n2 != null) UpdateRegion.Union(n2.Bounds);
						}
						res = false;
					}
				}
				else {
					// If either array is null, any difference repaints the whole bounds.
					if(Buttons != vi.Buttons) {
						if(UpdateRegion != null) UpdateRegion.Union(Bounds);
						res = false;
					}
				}
				if(this.ShowButtons != vi.ShowButtons || this.DetailLevel != vi.DetailLevel) {
					if(UpdateRegion != null) UpdateRegion.Union(Bounds);
					res = false;
				}
				if(this.ManualPressedButton != vi.ManualPressedButton) {
					// Only this view info's manual index is added to the region, and only when it
					// is not -1.
					if(UpdateRegion != null && ManualPressedButton >= 0)
						UpdateRegion.Union(Buttons[ManualPressedButton].Bounds);
					res = false;
				}
				if(!this.CompareButtons(vi.Buttons)) res = false;
			}
			return res;
		}
		public override void Assign(BaseEditViewInfo viewInfo) {
			base.Assign(viewInfo);
			ButtonEditViewInfo vi = viewInfo as ButtonEditViewInfo;
			if(vi != null) {
				PressedButtonIndex = vi.PressedButtonIndex;
				ActiveButtonIndex = vi.ActiveButtonIndex;
				// Each non-null button is replaced by its Clone(). A null or empty array becomes
				// null.
				if(vi.Buttons != null && vi.Buttons.Length > 0) {
					Buttons = new EditorButton[vi.Buttons.Length];
					for(int i = 0; i < vi.Buttons.Length; i++) {
						if(vi.Buttons[i] != null) Buttons[i] = vi.Buttons[i].Clone();
						else Buttons[i] = null;
					}
				}
				else Buttons = null;
				ShowButtons = vi.ShowButtons;
				DetailLevel = vi.DetailLevel;
				this.ManualPressedButton = vi.ManualPressedButton;
			}
		}
		public virtual int ManualPressedButton { 
			get { return manualPressedButton; } 
			set { manualPressedButton = value; } 
		}
		public override ObjectType HitTestInfo(int x, int y) {
			// A point outside Bounds or on no button gives Disposed. The edit area is checked
			// before the buttons, and a hit button is returned as its slot index cast to
			// ObjectType.
			if(!Bounds.Contains(x, y)) return ObjectType.Disposed;
			if(EditRect.Contains(x, y)) return ObjectType.TextEditor;
			if(Buttons != null) {
				for(int i = 0; i < Buttons.Length; i++) {
					if(Buttons[i] != null && Buttons[i].Bounds.Contains(x, y))
						return (ObjectType)i;
				}
			}
			return ObjectType.Disposed;
		}
		/// <summary>
		/// Lays the buttons out inside the border, the left ones from the left edge and the
		/// others from the right, each as wide as it asks (or as its fixed Width); the text area
		/// keeps what is left, one pixel away from the buttons. The buttons are copies of the
		/// settings' buttons carrying the state under the mouse.
		/// </summary>
		public override void Calc(MouseButtons buttons, Point mousePosition, Rectangle bounds) {
			base.Calc(buttons, mousePosition, bounds);
			// Clears the previous layout first, so an early return below leaves no stale buttons,
			// indexes or indents.
			Buttons = null;
			PressedButtonIndex = -1;
			ActiveButtonIndex = -1;
			LeftIndent = RightIndent = Rectangle.Empty;
			PersistentButtonEdit p = Persistent as PersistentButtonEdit;
			if(!ShowButtons || p == null || p.Buttons == null || p.Buttons.Count == 0) return;
			Rectangle client = p.BorderStyleTranslated.ClientRectangle(Bounds);
			if(client.Width <= 0 || client.Height <= 0) return;
			Buttons = new EditorButton[GetButtonsNumber()];
			int left = client.Left, right = client.Right, order = 0;
			for(int i = 0; i < p.Buttons.Count; i++) {
				EditorButton b = p.Buttons[i].Clone();
				b.BeginUpdates();
				b.UseXPPaint = UseXPPaint;
				b.State = ButtonStates.Normal;
				// A negative Width means the button's minimal width is used. Clamping to the space
				// left keeps buttons from overlapping. With a 100-pixel client area and a button
				// asking for 120, that button gets 100 and every later button gets 0.
				int width = b.Width >= 0 ? b.Width : b.CalcMinSize().Width;
				width = Math.Max(0, Math.Min(width, right - left));
				if(b.IsLeft) {
					b.Bounds = new Rectangle(left, client.Top, width, client.Height);
					left += width;
				}
				else {
					b.Bounds = new Rectangle(right - width, client.Top, width, client.Height);
					right -= width;
				}
				b.EndUpdates();
				// AddButton returns order + 1, so order stays equal to i and each RealId equals
				// its slot index here.
				order = AddButton(b, mousePosition, buttons, i, order);
			}
			// With a client area spanning 0..100 and one right button 17 wide, right is 83, so
			// RightIndent is one pixel wide at x 82.
			if(left > client.Left) LeftIndent = new Rectangle(left, client.Top, 1, client.Height);
			if(right < client.Right) RightIndent = new Rectangle(right - 1, client.Top, 1, client.Height);
			// The text area stops at each indent and never gets a negative width. With right at 83
			// and EditRect spanning 2..98, editRight is min(98, 82) = 82.
			int editLeft = Math.Max(EditRect.Left, left + (LeftIndent.IsEmpty ? 0 : 1));
			int editRight = Math.Min(EditRect.Right, right - (RightIndent.IsEmpty ? 0 : 1));
			EditRect = Rectangle.FromLTRB(editLeft, EditRect.Top, Math.Max(editLeft, editRight), EditRect.Bottom);
			CalcFocusRect(EditRect);
		}
		protected virtual int GetButtonsNumber() {
			return (Persistent as PersistentButtonEdit).Buttons.Count;
		}
		protected virtual void SetButtonState(int idx, Point mousePos, MouseButtons mButtons) {
			EditorButton btn = Buttons[idx];
			if(btn == null) return;
			// A button counts as targeted when it holds the keyboard press or contains the mouse.
			// A disabled button stays Normal.
			if(ManualPressedButton == idx || btn.Bounds.Contains(mousePos)) {
				if(btn.Enabled) {
					Rectangle rect;
					// Without XP painting, a button with an expandable border, in an editor whose
					// border is wider than zero, grows one pixel on each side and is marked
					// expanded. A 17 by 20 button becomes 19 by 22.
					if(!UseXPPaint && btn.realBorderStyle.IsExpandable && Persistent.BorderStyleTranslated.Width > 0) {
						rect = btn.Bounds;
						rect.Inflate( 1, 1 );
						btn.AutoWidth = false;
						btn.IsExpanded = true;
						btn.Bounds = rect;
					}
					else btn.IsExpanded = false;
					// A keyboard press or a held left mouse button makes the button Pressed.
					// Otherwise it becomes the active index, and it turns Hot only with a
					// hot-tracking border or XP painting.
					if(ManualPressedButton == idx || mButtons == MouseButtons.Left) {
						PressedButtonIndex = btn.RealId;
						btn.State = ButtonStates.Pressed;
					} else {
						ActiveButtonIndex = btn.RealId;
						if(btn.realBorderStyle.IsHotTracked || btn.UseXPPaint) btn.State = ButtonStates.Hot;
					}
				}
			}
		}
		protected virtual int  AddButton(EditorButton button, Point mousePos, MouseButtons mouseButtons, int realNum, int orderNum) {
			// A button is enabled only if both it and the editor are. Disabled buttons take
			// DisabledBackColor; enabled ones without their own BackColor take LayerColor.
			button.Enabled = button.Enabled & Enabled;
			if(button.Enabled) {
				if(button.BackColor.IsEmpty) {
					if(Persistent.BorderStyleTranslated.Value != BorderStyles.Simple) {
						button.BackColor = LayerColor;
					} else {
						button.BackColor = LayerColor;
					}
				}
			}
			else {
				button.BackColor = Persistent.DisabledBackColor;
			}
			button.RealId = realNum;
			Buttons[orderNum] = button;
			SetButtonState(orderNum, mousePos, mouseButtons);
			return orderNum + 1;
		}
	}
}
