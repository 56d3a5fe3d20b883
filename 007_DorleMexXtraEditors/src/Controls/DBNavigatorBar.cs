/*
 * Shows a record-navigation bar for a WinForms BindingManagerBase: a toolbar with first, previous,
 * next, last, OK and Cancel buttons, and a label showing the current position. A click goes first
 * to DBNavigatorButtonClick, which can mark it handled. Otherwise the bar moves the position or
 * ends or cancels the edit, then raises DBNavigatorClick. PositionChanged, the CaptionFormat
 * setter and RefreshCaption all run one refresh, which rewrites the label, resets the enabled
 * buttons and raises RefreshButtonsStatus.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DorleMex.Utils.Drawing;
using DorleMex.Utils.Paint;
namespace DorleMex.XtraEditors.Controls {
	public delegate void DBNavigatorButtonClickEventHandler(object sender, DBNavigatorButtonClickEventArgs e);
	/// <summary>
	/// A DBNavigatorButtonClick handler sets Handled to true to skip the bar's own action and the
	/// later DBNavigatorClick event.
	/// </summary>
	public class DBNavigatorButtonClickEventArgs : EventArgs {
		bool handled;
		public DBNavigatorButtonClickEventArgs() {
			handled = false;
		}
		public bool Handled {
			get { return handled; }
			set { handled = value; }
		}
	}
	public class DBNavigatorBar : Control {
		const string defaultCaptionFormat = " Record {0} of {1}";

		string captionFormat;
		BindingManagerBase bindingManager;
		MyLabel lbRecord;
		ImageList imageList1;
		ToolBar tlbNavigator;
		ToolBarButton toolBarButton4;
		ToolBarButton toolBarButton1;
		ToolBarButton toolBarButton3;
		ToolBarButton toolBarButton5;
		ToolBarButton toolBarButton6;
		ToolBarButton toolBarButton2;
		System.ComponentModel.IContainer components;
		public event EventHandler RefreshButtonsStatus;
		public event DBNavigatorButtonClickEventHandler DBNavigatorButtonClick;
		public event EventHandler DBNavigatorClick;
		public DBNavigatorBar() : this(null) {
		}
		/// <summary>
		/// InitializeComponent has to run before BindingManager is assigned, because the setter's
		/// refresh writes to the label and toolbar it creates.
		/// </summary>
		public DBNavigatorBar(BindingManagerBase bm) {
			InitializeComponent();
			captionFormat = defaultCaptionFormat;
			SetStyle(ControlStyles.UserPaint, true);
			SetStyle(ControlStyles.AllPaintingInWmPaint, false);
			BindingManager = bm;
			lbRecordCaption();
		}
		private void PositionChanged(object sender, EventArgs e) {
			lbRecordCaption();
		}
		public void RefreshCaption() {
			lbRecordCaption();
		}
		public void AddButton(Image img) {
			AddButton(img, null);
		}
		/// <summary>
		/// A null image adds nothing. The image is appended to the shared list, and the new button
		/// points at that last slot. It lands after the six built-in buttons, so the refresh
		/// enables it whenever a manager is set.
		/// </summary>
		public void AddButton(Image img, string s) {
			if (img == null) return;
			ToolBarButton btn = new ToolBarButton();
			imageList1.Images.Add(img);
			btn.ImageIndex = imageList1.Images.Count - 1;
			if(s != null) btn.ToolTipText = s;
			tlbNavigator.Buttons.Add(btn);
		}
		/// <summary>
		/// {0} receives the 1-based position and {1} the record count. A format these can't fill
		/// leaves the label's previous text.
		/// </summary>
		[DefaultValue(defaultCaptionFormat)]
		public string CaptionFormat {
			get { return captionFormat; }
			set { 
				captionFormat = value;
				try {
					lbRecordCaption();
				} catch {}
			}
		} 
		[DefaultValue(null), Browsable(false)]
		public BindingManagerBase BindingManager {
			get { return bindingManager; }
			// PositionChanged is unhooked from the old manager before the swap and hooked to the
			// new one after the refresh, so only the current manager drives the caption.
			set {
				if (bindingManager != value) {
					if (bindingManager != null) bindingManager.PositionChanged -= new EventHandler(PositionChanged);
					bindingManager = value;
					try {
						lbRecordCaption();
					} catch {}
					if (bindingManager != null) bindingManager.PositionChanged += new EventHandler(PositionChanged);
				}
			}
		} 
		/// <summary>
		/// The six buttons get image indices 0 to 5, the values the click switch dispatches on. The
		/// label sits over the toolbar, which fills the control.
		/// </summary>
		private void InitializeComponent() {
			this.components = new System.ComponentModel.Container();
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(DBNavigatorBar));
			this.toolBarButton5 = new System.Windows.Forms.ToolBarButton();
			this.toolBarButton4 = new System.Windows.Forms.ToolBarButton();
			this.toolBarButton6 = new System.Windows.Forms.ToolBarButton();
			this.toolBarButton1 = new System.Windows.Forms.ToolBarButton();
			this.toolBarButton3 = new System.Windows.Forms.ToolBarButton();
			this.imageList1 = new System.Windows.Forms.ImageList(this.components);
			this.toolBarButton2 = new System.Windows.Forms.ToolBarButton();
			this.lbRecord = new MyLabel();
			this.tlbNavigator = new System.Windows.Forms.ToolBar();
			this.SuspendLayout();
			// 
			// toolBarButton5
			// 
			this.toolBarButton5.ImageIndex = 4;
			this.toolBarButton5.ToolTipText = "OK";
			// 
			// toolBarButton4
			// 
			this.toolBarButton4.ImageIndex = 3;
			this.toolBarButton4.ToolTipText = "Last Record";
			// 
			// toolBarButton6
			// 
			this.toolBarButton6.ImageIndex = 5;
			this.toolBarButton6.ToolTipText = "Cancel";
			// 
			// toolBarButton1
			// 
			this.toolBarButton1.ImageIndex = 0;
			this.toolBarButton1.ToolTipText = "First Record";
			// 
			// toolBarButton3
			// 
			this.toolBarButton3.ImageIndex = 2;
			this.toolBarButton3.ToolTipText = "Next Record";
			// 
			// imageList1
			// 
			this.imageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit;
			this.imageList1.ImageSize = new System.Drawing.Size(16, 16);
			this.imageList1.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList1.ImageStream")));
			this.imageList1.TransparentColor = System.Drawing.Color.Magenta;
			// 
			// toolBarButton2
			// 
			this.toolBarButton2.ImageIndex = 1;
			this.toolBarButton2.ToolTipText = "Prev Record";
			// 
			// lbRecord
			// 
			this.lbRecord.BackColor = System.Drawing.SystemColors.Window;
			this.lbRecord.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.lbRecord.Location = new System.Drawing.Point(112, 0);
			this.lbRecord.Name = "lbRecord";
			this.lbRecord.Size = new System.Drawing.Size(96, 16);
			this.lbRecord.TabIndex = 4;
			this.lbRecord.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// tlbNavigator
			// 
			this.tlbNavigator.Appearance = System.Windows.Forms.ToolBarAppearance.Flat;
			this.tlbNavigator.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.tlbNavigator.Buttons.AddRange(new System.Windows.Forms.ToolBarButton[] {
            this.toolBarButton1,
            this.toolBarButton2,
            this.toolBarButton3,
            this.toolBarButton4,
            this.toolBarButton5,
            this.toolBarButton6});
			this.tlbNavigator.Divider = false;
			this.tlbNavigator.Dock = System.Windows.Forms.DockStyle.Fill;
			this.tlbNavigator.DropDownArrows = true;
			this.tlbNavigator.ImageList = this.imageList1;
			this.tlbNavigator.Name = "tlbNavigator";
			this.tlbNavigator.ShowToolTips = true;
			this.tlbNavigator.Size = new System.Drawing.Size(248, 38);
			this.tlbNavigator.TabIndex = 3;
			this.tlbNavigator.Wrappable = false;
			this.tlbNavigator.Resize += new System.EventHandler(this.tlbNavigator_Resize);
			this.tlbNavigator.ButtonClick += new System.Windows.Forms.ToolBarButtonClickEventHandler(this.tlbNavigator_ButtonClick);
			// 
			// DBNavigatorBar
			// 
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
            this.lbRecord,
            this.tlbNavigator});
			this.Size = new System.Drawing.Size(248, 24);
			this.Resize += new System.EventHandler(this.DBNavigatorBar_Resize);
			this.ResumeLayout(false);

		}
		/// <summary>
		/// Example: at Position 2 of 10 records the default format gives " Record 3 of 10". First
		/// and previous are disabled at position 0, and next and last at Count - 1. Without a
		/// manager every button is disabled.
		/// </summary>
		void lbRecordCaption() {
			int cur;
			if(bindingManager != null) {
				cur = bindingManager.Position + 1;
				try {
					lbRecord.Text = string.Format(CaptionFormat, cur.ToString(), bindingManager.Count.ToString());
				} catch {
				}
				tlbNavigator.Buttons[0].Enabled = bindingManager.Position != 0;
				tlbNavigator.Buttons[3].Enabled = bindingManager.Position != bindingManager.Count - 1;
				tlbNavigator.Buttons[1].Enabled = tlbNavigator.Buttons[0].Enabled;
				tlbNavigator.Buttons[2].Enabled = tlbNavigator.Buttons[3].Enabled;
				// Buttons from index 4 on (OK, Cancel and any added ones) are enabled whenever a
				// manager is set.
				for(int i = 4; i < tlbNavigator.Buttons.Count; i++) 
					tlbNavigator.Buttons[i].Enabled = true;
			} else {
				lbRecord.Text = " Empty...";
				for(int i = 0; i < tlbNavigator.Buttons.Count; i++) 
					tlbNavigator.Buttons[i].Enabled = false;
			}
			// Raised after every refresh, so a handler's changes to the enabled states hold until
			// the next refresh.
			if(RefreshButtonsStatus != null) RefreshButtonsStatus(this, new EventArgs());
		}
		void RaiseDBNavigatorButtonClickHeader(ToolBarButton btn, DBNavigatorButtonClickEventArgs e) {
			if(DBNavigatorButtonClick != null) DBNavigatorButtonClick(btn, e);
		}
		private void tlbNavigator_ButtonClick(object sender, System.Windows.Forms.ToolBarButtonClickEventArgs e) {
			DBNavigatorButtonClickEventArgs ee = new DBNavigatorButtonClickEventArgs();
			RaiseDBNavigatorButtonClickHeader(e.Button, ee);
			if(ee.Handled) return;
			if (bindingManager != null) lbRecord.Focus();
			// The action is picked by the button's image index, not by its place in the toolbar.
			switch (e.Button.ImageIndex) {
				case 1:
					bindingManager.Position -= 1;
					break;
				case 2:
					bindingManager.Position += 1;
					break;
				case 3:
					bindingManager.Position = bindingManager.Count;
					break;
				case 4:
					bindingManager.EndCurrentEdit();
					break;
				case 5:
					bindingManager.CancelCurrentEdit();
					break;
				case 0:
					bindingManager.Position = 0;
					break;
			}
			if(DBNavigatorClick != null) DBNavigatorClick(this, EventArgs.Empty);
		}
		void lbRecord_SetSize() {
			const int radius = 3;
			Height = tlbNavigator.Height;
			// Example: six 23-pixel buttons put the label at 23*6 + 6 + 3 = 147, and in a 248-wide
			// bar it is 248 - 147 - 3 = 98 wide.
			lbRecord.Left = tlbNavigator.ButtonSize.Width * tlbNavigator.Buttons.Count + tlbNavigator.Buttons.Count + radius;
			lbRecord.Width = Width - lbRecord.Left - radius;
			lbRecord.Top = tlbNavigator.Top + radius;
			lbRecord.Height = tlbNavigator.Height-radius*2;
		}
		private void DBNavigatorBar_Resize(object sender, System.EventArgs e) {
			lbRecord_SetSize();
		}
		private void tlbNavigator_Resize(object sender, System.EventArgs e) {
			lbRecord_SetSize();
		}
	}
	[ToolboxItem(false)]
	internal class MyLabel : Label {
		/// <summary>
		/// Draws the text on one line, vertically centred, cut with an ellipsis when too long.
		/// </summary>
		protected override void OnPaint(PaintEventArgs e) {
			StringFormat stringFormat = new StringFormat();
			stringFormat.FormatFlags |= StringFormatFlags.NoWrap;
			stringFormat.Trimming = StringTrimming.EllipsisCharacter;
			stringFormat.LineAlignment = StringAlignment.Center;
			e.Graphics.DrawString(this.Text, this.Font, new SolidBrush(this.ForeColor), ClientRectangle, stringFormat);
		}
	}
}
