/*
 * A multi-line text editor built on TextEdit: it sets the inner text box up for wrapping and line
 * breaks, copies PersistentMemoEdit settings onto it, sizes it to the view info's edit rectangle,
 * and inserts line breaks itself when Enter is pressed.
 */
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing;
using DorleMex.XtraEditors.ViewInfo;
using DorleMex.XtraEditors.Base;
using DorleMex.XtraEditors.Repository;
using DorleMex.XtraEditors.Persistent;
using DorleMex.XtraEditors.Controls;

namespace DorleMex.XtraEditors {
	[ToolboxItem(true)]
	public class MemoEdit: TextEdit {
		public MemoEdit() : this(null) {}
		public MemoEdit(PersistentMemoEdit p): base(p) {}
		protected override void InitializeComponent() {
			base.InitializeComponent();
			textBoxEditor.Multiline = true;
			textBoxEditor.WordWrap = true;
			textBoxEditor.AcceptsTab = false;
			textBoxEditor.AcceptsReturn = true;
			textBoxEditor.ScrollBars = ScrollBars.Vertical;
		}
		/// <summary>
		/// A fixed LinesCount also calls for a resize.
		/// </summary>
		protected override bool CheckResize() {
			return base.CheckResize() || Properties.LinesCount > 0;
		}
		public override bool IsNeededKey(KeyEventArgs e) {
			bool isNeededKey = base.IsNeededKey(e);
			// Up, Down and Enter without Ctrl are claimed by the editor even when the base does
			// not claim them.
			if(isNeededKey == false && !e.Control)
				if(e.KeyCode == Keys.Up || e.KeyCode == Keys.Down || e.KeyCode == Keys.Enter ||  e.KeyCode == Keys.Return)
					return true;
			return isNeededKey;
		}
		protected override void CreateProperties() { PropertiesCore = new PersistentMemoEdit(); }
		[Category("Appearance"), TypeConverter(typeof(ExpandableObjectConverter))
		, Browsable(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public PersistentMemoEdit Properties {
			get { return base.Properties as PersistentMemoEdit; }
			set { base.Properties = value; }
		}
		protected override void CalcTextboxSize() {
			TextEditViewInfo vi = viewInfo as TextEditViewInfo;
			Rectangle rect = vi.EditRect;
			// Bounds are assigned only when they differ.
			if(rect != textBoxEditor.Bounds)
				textBoxEditor.Bounds = rect;
		}
		protected override void UpdateTextBoxProperties(bool always) {
			base.UpdateTextBoxProperties(always);
			if(textBoxEditor.WordWrap != Properties.WordWrap || always)
				textBoxEditor.WordWrap = Properties.WordWrap;
			if(textBoxEditor.ScrollBars != Properties.ScrollBars || always)
				textBoxEditor.ScrollBars = Properties.ScrollBars;
			if(textBoxEditor.AcceptsTab != Properties.AcceptsTab || always)
				textBoxEditor.AcceptsTab = Properties.AcceptsTab;
			if(textBoxEditor.AcceptsReturn != Properties.AcceptsReturn || always)
				textBoxEditor.AcceptsReturn = Properties.AcceptsReturn;
			// Multiline is forced on regardless of the properties.
			if (!textBoxEditor.Multiline || always)
				textBoxEditor.Multiline = true;
		}
		protected override void OnKeyDown(KeyEventArgs e) {
			// Replaces the selection with "\r\n", puts the caret after it and marks the key
			// handled; the base handler still runs. Example: "ab" with the caret at 1 becomes
			// "a\r\nb" with the caret at 3.
			if(e.KeyCode == Keys.Enter && Properties.AcceptsReturn){
				int caret = SelectionStart;
				Text = Text.Substring(0, SelectionStart) +
					"\r\n" + Text.Substring(SelectionStart + SelectionLength);
				SelectionStart = caret + 2;
				SelectionLength = 0;
				ScrollToCaret();
				e.Handled = true;
			}
			base.OnKeyDown(e);
		}
	}
}
