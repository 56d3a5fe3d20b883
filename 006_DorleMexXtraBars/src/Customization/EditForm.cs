/*
 * Fixed-size dialog with a caption label and a text box; Enter triggers OK and Escape triggers
 * Cancel, and each button sets the dialog result.
 */
using System.Drawing;
using System.Windows.Forms;

namespace DorleMex.XtraBars.Customization {
	public class EditForm : System.Windows.Forms.Form {
		private System.Windows.Forms.Button btCancel;
		private System.Windows.Forms.Button btOk;
		/// <summary>
		/// Public, so code outside the form can set the caption and the text box directly.
		/// </summary>
		public System.Windows.Forms.Label lbLabel;
		public System.Windows.Forms.TextBox editBox;
	
		public EditForm() {
			InitializeComponent();
		}

		protected override void Dispose( bool disposing ) {
			base.Dispose( disposing );
		}

		private void InitializeComponent() {
			this.btCancel = new System.Windows.Forms.Button();
			this.btOk = new System.Windows.Forms.Button();
			this.lbLabel = new System.Windows.Forms.Label();
			this.editBox = new System.Windows.Forms.TextBox();
			// 
			// btCancel
			// 
			this.btCancel.DialogResult = DialogResult.Cancel;
			this.btCancel.Location = new Point( 192, 56 );
			this.btCancel.Size = new Size( 72, 24 );
			this.btCancel.TabIndex = 1;
			this.btCancel.Text = "Cancel";
			// 
			// btOk
			// 
			this.btOk.DialogResult = DialogResult.OK;
			this.btOk.Location = new Point( 112, 56 );
			this.btOk.Size = new Size( 72, 24 );
			this.btOk.TabIndex = 0;
			this.btOk.Text = "OK";
			// 
			// lbLabel
			// 
			this.lbLabel.Location = new Point( 8, 8 );
			this.lbLabel.Size = new Size( 256, 16 );
			this.lbLabel.TabIndex = 3;
			this.lbLabel.Text = "label1";
			// 
			// editBox
			// 
			this.editBox.Location = new Point( 8, 24 );
			this.editBox.Size = new Size( 256, 20 );
			this.editBox.TabIndex = 0;
			// 
			// EditForm
			// 
			this.AcceptButton = this.btOk;
			this.AutoScaleBaseSize = new Size( 5, 13 );
			this.FormBorderStyle = FormBorderStyle.FixedDialog;
			this.CancelButton = this.btCancel;
			this.ClientSize = new Size( 269, 93 );
			this.ControlBox = false;
			this.Controls.AddRange( new System.Windows.Forms.Control[] { this.lbLabel, this.editBox, this.btCancel, this.btOk } );
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.StartPosition = FormStartPosition.CenterParent;
			this.Text = "Custom";
		}
	}
}
