/*
 * Computes a text editor's text area inside its border and the text to display, applying password
 * masking or casing. Assign copies another view info's edit area and text-box state. Compare adds
 * both edit rectangles to UpdateRegion when they differ.
 */
using System;
using System.Drawing;
using DorleMex.XtraEditors.Registrator;
using DorleMex.Utils;
using DorleMex.XtraEditors.Controls;
using System.Windows.Forms;
using DorleMex.Utils.Drawing;
using System.Drawing.Imaging;
using DorleMex.XtraEditors.Persistent;
using DorleMex.XtraEditors.Repository;

namespace DorleMex.XtraEditors.ViewInfo {
	public class TextEditViewInfo : BaseEditViewInfo {
		public bool IsTextBoxActive;
		public Rectangle EditRect;
		public override string ToString() {
			return base.ToString () + " EditRect: " + EditRect.ToString();
		}

		protected override void SetDisplayText() {
			base.SetDisplayText ();
			// A nonzero PasswordChar replaces each character with that char, so "abc" with '*'
			// becomes "***". Casing is then not applied.
			if((Persistent as PersistentTextEdit).PasswordChar != 0) {
				displayText = new string((Persistent as PersistentTextEdit).PasswordChar, displayText.Length);
			} else {
				switch ((Persistent as PersistentTextEdit).CharacterCasing) {
					case CharacterCasing.Lower: 
						displayText = displayText.ToLower();
						break;
					case CharacterCasing.Upper: 
						displayText = displayText.ToUpper();
						break;
				}
			}
		}

		public TextEditViewInfo(PersistentBaseEdit persist) : base (persist) {
			EditRect = Rectangle.Empty;
			IsTextBoxActive = false;
		}
		public override void Calc(MouseButtons buttons, Point mousePosition, Rectangle bounds) {
			base.Calc (buttons, mousePosition, bounds);
			// The edit area is the bounds shrunk by the border and BorderIndent, and the focus
			// rectangle follows it.
			EditRect = Persistent.BorderStyleTranslated.TransformRectangle(bounds, BorderIndent);
			CalcFocusRect(EditRect);
		}
		public override ObjectType HitTestInfo(int x, int y) {
			// The edit area is tested before the base, so any point inside it reports TextEditor.
			if(EditRect.Contains(x, y)) return ObjectType.TextEditor;
			return base.HitTestInfo (x, y);
		}
		public override void Assign(BaseEditViewInfo viewInfo) {
			base.Assign (viewInfo);
			if(viewInfo is TextEditViewInfo) {
				EditRect = ((TextEditViewInfo)viewInfo).EditRect;
				IsTextBoxActive = ((TextEditViewInfo)viewInfo).IsTextBoxActive;
			};
		}
		public override bool Compare(BaseEditViewInfo viewInfo) {
			bool res = base.Compare(viewInfo);
			TextEditViewInfo vi = viewInfo as TextEditViewInfo;
			if(vi != null) {
				// A changed edit area, display text or text-box state marks both edit rectangles
				// for repaint.
				if(EditRect != vi.EditRect || DisplayText != vi.DisplayText || 
					IsTextBoxActive != vi.IsTextBoxActive) {
					if(UpdateRegion != null) {
						UpdateRegion.Union(vi.EditRect);
						UpdateRegion.Union(EditRect);
					}
					res = false;
				}
			}
			return res;
		}
	}
}
