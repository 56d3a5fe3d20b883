using System.Collections;
using System.Drawing;

namespace DorleMex.XtraEditors.Persistent {
	public partial class PersistentCheckEdit {
		/// <summary>
		/// The pictures of the styles Style1 to Style16 (four to a style) are shared by every
		/// check editor. No pictures ship with the suite, so the list stays empty and those
		/// styles draw the standard mark.
		/// </summary>
		protected override void LoadImages() {
			if(images != null) return;
			images = new ArrayList();
			imagesSize = new Size(13, 13);
		}
	}
}
