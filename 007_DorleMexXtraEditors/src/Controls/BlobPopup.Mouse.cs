using System;
using System.Drawing;
using System.Windows.Forms;

namespace DorleMex.XtraEditors.Controls {
	public partial class BlobPopup {
		protected override void InitializeComponent() {
			base.InitializeComponent();
			if(editor == null) return;
			btnOk.Click += new EventHandler(OnClickOk);
			btnCancel.Click += new EventHandler(OnClickCancel);
			Properties.iChanged += new PropertiesChangedEventHandler(PropertiesChanged);
		}
		/// <summary>
		/// Remembers what the left button went down on; a press on the size grip also remembers
		/// the size, which the drag then changes.
		/// </summary>
		protected override void OnMouseDown(MouseEventArgs e) {
			base.OnMouseDown(e);
			if(e.Button != MouseButtons.Left) return;
			Point pt = new Point(e.X, e.Y);
			mouseDownInfo = new MouseHitInfo(MouseHitTest(pt));
			mouseDownInfo.hitPoint = pt;
			if(mouseDownInfo.hitTest == BlobHitTest.SizeGrip) {
				sizeBefore = Size;
				DestroyShadows();
			}
		}
	}
}
