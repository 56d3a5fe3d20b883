// Stand-in for the outside grid library DevExpress.XtraGrid (not available): turns the DorleMex
// ViewStyle objects that the grid and its callers use into DataGridView cell styles.
using System.Drawing;
using System.Windows.Forms;
using DorleMex.Utils;

namespace DevExpress.XtraGrid {
	internal static class StyleUtil {
		static bool Has(ViewStyle s, StyleOptions o) { return (s.Options & o) == o; }

		/// <summary>Copies onto a cell style the parts the style's Options say it sets.</summary>
		internal static void Apply(ViewStyle s, DataGridViewCellStyle cs) {
			if(s == null) return;
			if(Has(s, StyleOptions.UseBackColor) && !s.BackColor.IsEmpty) cs.BackColor = s.BackColor;
			if(Has(s, StyleOptions.UseForeColor) && !s.ForeColor.IsEmpty) cs.ForeColor = s.ForeColor;
			if(Has(s, StyleOptions.UseFont) && s.Font != null) cs.Font = s.Font;
			if(Has(s, StyleOptions.UseWordWrap)) cs.WrapMode = s.WordWrap ? DataGridViewTriState.True : DataGridViewTriState.False;
			if(Has(s, StyleOptions.UseHorzAlignment) && s.HAlignment != HorzAlignment.Default) {
				bool top = cs.Alignment == DataGridViewContentAlignment.TopLeft || cs.Alignment == DataGridViewContentAlignment.TopCenter || cs.Alignment == DataGridViewContentAlignment.TopRight;
				switch(s.HAlignment) {
					case HorzAlignment.Near: cs.Alignment = top ? DataGridViewContentAlignment.TopLeft : DataGridViewContentAlignment.MiddleLeft; break;
					case HorzAlignment.Center: cs.Alignment = top ? DataGridViewContentAlignment.TopCenter : DataGridViewContentAlignment.MiddleCenter; break;
					case HorzAlignment.Far: cs.Alignment = top ? DataGridViewContentAlignment.TopRight : DataGridViewContentAlignment.MiddleRight; break;
				}
			}
		}

		internal static void Fill(Graphics g, ViewStyle s, Rectangle r) {
			Color c = s != null && Has(s, StyleOptions.UseBackColor) && !s.BackColor.IsEmpty ? s.BackColor : SystemColors.Control;
			using(Brush b = new SolidBrush(c)) g.FillRectangle(b, r);
		}

		/// <summary>The style a part of a view has until one is given.</summary>
		internal static ViewStyle DefaultStyle(string name) {
			ViewStyle s = new ViewStyle(name, "GridView");
			Color back = SystemColors.Window, fore = SystemColors.WindowText;
			switch(name) {
				case "FocusedRow": case "SelectedRow": case "FocusedCell":
					back = SystemColors.Highlight; fore = SystemColors.HighlightText; break;
				case "HideSelectionRow": case "GroupRow": case "HeaderPanel": case "FooterPanel":
					back = SystemColors.Control; fore = SystemColors.ControlText; break;
				case "OddRow":
					back = Color.FromArgb(242, 242, 242); break;
				case "Preview":
					fore = Color.Blue; break;
			}
			s.BackColor = back;
			s.ForeColor = fore;
			s.Options = StyleOptions.StyleEnabled | StyleOptions.UseBackColor | StyleOptions.UseForeColor;
			return s;
		}
	}
}
