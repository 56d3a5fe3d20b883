/*
 * Provides the drop-down editing surface for a memo editor. It places a borderless multiline
 * TextBox over the popup's image area, configures it from the editor's PersistentMemoExEdit
 * settings and seeds it with the editor's current text. Typing enables the OK button. OK trims
 * trailing line breaks and writes the text back to the editor's EditValueCore, Escape cancels, and
 * Ctrl+Enter accepts. InitializeComponent creates the box, so UpdateTextBox and LayoutChanged
 * check it for null when called before that.
 */
namespace DorleMex.XtraEditors.Controls {
	using System;
	using System.Windows.Forms;
	using System.Drawing;
	using DorleMex.XtraEditors;
	using DorleMex.XtraEditors.Frames;
	using DorleMex.XtraEditors.Repository;
	using DorleMex.Utils;
	using DorleMex.XtraEditors.ViewInfo;
	using System.ComponentModel;
	using DorleMex.XtraEditors.Persistent;
	using DorleMex.Utils.Drawing;
	public class MemoExPopup : BlobPopup { 
		TextBox textBox;
		public MemoExPopup(PopupBase be) : base(be) { }
		protected override void FocusEditor(){
			editor.Focus();
		}
		void UpdateTextBox() {
			if(textBox != null) {
				textBox.SuspendLayout();
				textBox.ReadOnly = Properties.ReadOnly;
				textBox.WordWrap = Properties.WordWrap;
				textBox.AcceptsReturn = Properties.AcceptsReturn;
				textBox.AcceptsTab = Properties.AcceptsTabs;
				textBox.ScrollBars = Properties.ScrollBars;
				textBox.MaxLength = Properties.MaxLength;
				textBox.BackColor = Properties.Style.BackColor;
				textBox.ForeColor = Properties.Style.ForeColor;
				textBox.Font = Properties.Style.Font;
				// This runs on every PropertiesChanged, so a settings change while the popup is
				// open replaces any unsaved typing with the editor's text.
				textBox.Text = editor.Text;
				textBox.BorderStyle = BorderStyle.None;
				textBox.Multiline = true;
				textBox.ResumeLayout();
			}
		}
		protected override void InitializeComponent() {
			base.InitializeComponent();
			textBox = new TextBox();
			UpdateTextBox();
			if(!Properties.ReadOnly)
				textBox.TextChanged += new EventHandler(OnTextChanged);
			textBox.KeyDown += new KeyEventHandler(textBox_KeyDown);
			Controls.Add(textBox);
		}
		public override void ShowPopup() {
			base.ShowPopup();
			textBox.Focus();
		}
		protected override void PaintImageRect(Graphics g) {
		}
		protected virtual void OnTextChanged(object sender, EventArgs e) {
			this.btnOk.Enabled = !editor.Properties.ReadOnly;
		}
		protected virtual void textBox_KeyDown(object sender, KeyEventArgs e) {
			switch(e.KeyCode) {
				// Alt+F4 is marked handled and nothing else is done, while F4 alone is left
				// unhandled.
				case Keys.F4:
					if(e.Alt) {
						e.Handled = true;
						break;
					}
					break;
				case Keys.Escape:
					OnClickCancel(sender, e);
					e.Handled = true;
					break;
				case Keys.Enter:
					if(e.Control) {
						OnClickOk(sender, e);
						e.Handled = true;
					}
					break;
			}
		}
		protected override void OnClickOk(object sender, EventArgs e) {
			string res = textBox.Text;
			// Only trailing CR and LF characters are removed, so "a\r\nb\r\n\r\n" becomes
			// "a\r\nb".
			res = res.TrimEnd('\r', '\n');
			editor.EditValueCore = res;
			base.OnClickOk(sender, e);
		}
		protected override void PropertiesChanged(object sender, PropertiesChangedEventArgs e) {
			UpdateTextBox();
			base.PropertiesChanged(sender, e);
		}
		protected override void LayoutChanged() {
			base.LayoutChanged();
			if(textBox != null) {
				textBox.Location = ImageRect.Location;
				textBox.Size = ImageRect.Size;
			}
		}
		PersistentMemoExEdit Properties { get { return editor.Properties as PersistentMemoExEdit; } }
	}
}
