/*
 * Paints a memo editor's text from the top-left of its edit rectangle with one shared string
 * format.
 */
using System.Drawing;
using DorleMex.XtraEditors.ViewInfo;
using DorleMex.Utils.Paint;

namespace DorleMex.XtraEditors.Painters {
	public class PainterMemoEdit: PainterTextEdit {
		static StringFormat MemoStringFormat;
		/// <summary>
		/// Ellipsis trimming marks clipped text, and HotkeyPrefix.None prints "&amp;" as an
		/// ordinary character.
		/// </summary>
		static PainterMemoEdit() {
			MemoStringFormat = new StringFormat();
			MemoStringFormat.Trimming = StringTrimming.EllipsisCharacter;
			MemoStringFormat.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.None;
			MemoStringFormat.Alignment = StringAlignment.Near;
			MemoStringFormat.LineAlignment = StringAlignment.Near;
		}
		public override void PaintEditorForeground(Graphics g, TextEditViewInfo vi) {
				// Null display text draws as an empty string.
				vi.Style.DrawString(g, vi.DisplayText != null ? vi.DisplayText : "", vi.EditRect, vi.Style.Font, vi.ForeBrush, MemoStringFormat);
		}
	}
}
