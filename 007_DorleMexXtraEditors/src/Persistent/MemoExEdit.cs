/*
 * Defines the settings object, editor control and view info for a memo editor whose full text is
 * edited in a drop-down, followed by the popup classes for combo and picture-pick editors.
 * PersistentMemoExEdit holds the text-box options, and each of its own option setters raises a
 * MessageCenter change notice only when the value actually changes. It also builds the MemoExEdit
 * control, its MemoExEditViewInfo, its painter and its repository item. PopupComboBox hosts a
 * ListBoxControl and keeps a separate XtraVScrollBar in step with the list's TopIndex.
 * PopupPickImage replaces that list with PictureListBoxControl, which owner-draws each row through
 * a temporary PersistentPickImage copy.
 */
using System;
using System.Drawing;
using System.Drawing.Design;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.IO;
using System.Windows.Forms;
using System.Reflection;
using System.Resources;
using DorleMex.XtraEditors.Persistent;
using DorleMex.XtraEditors.Controls;
using DorleMex.XtraEditors.ViewInfo;
using DorleMex.XtraEditors.Painters;
using DorleMex.XtraEditors.Repository;
using DorleMex.XtraEditors.Drawing;
using DorleMex.XtraEditors.Design;
using DorleMex.Utils;
namespace DorleMex.XtraEditors.Persistent {
	[DesignTimeVisible(false), ToolboxItem(false)]
	public class PersistentMemoExEdit : PersistentBlobEdit {
		bool wordWrap;
		bool acceptsReturn;
		bool acceptsTabs;
		ScrollBars scrollBars;
		bool showIcon;
		ImageList imagesCore, images;
		/// <summary>
		/// MaskData is hidden from the property grid and from designer serialization, and it still
		/// returns the base value.
		/// </summary>
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public override DorleMex.XtraEditors.Controls.MaskData MaskData { get { return base.MaskData; } }
		/// <summary>
		/// The method loads a bitmap from the executing assembly's embedded resource of the given
		/// name and cuts it into 16x16 images with AddStrip, so a strip 32 pixels wide yields two
		/// images. The ref argument is always replaced with a new ImageList.
		/// </summary>
		internal static void FillImageList(string name, ref ImageList images) {
			images = new System.Windows.Forms.ImageList();
			images.ImageSize = new Size(16, 16);
			Stream st = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(name);
			Bitmap bmp = (Bitmap)System.Drawing.Image.FromStream(st);
			bmp.MakeTransparent();
			images.Images.AddStrip(bmp);
		}
		/// <summary>
		/// These defaults match the DefaultValue attributes below: word wrap on, Return and Tab
		/// accepted, no scroll bars, icon shown and single-click drop-down. The built-in icon strip
		/// goes into imagesCore, and the user-settable images field starts empty.
		/// </summary>
		protected override void InitializeComponent() {
			base.InitializeComponent();
			useMaskBox = false;
			ClassNameCore = "MemoExEdit";
			wordWrap = true;
			acceptsReturn = true;
			acceptsTabs = true;
			scrollBars = ScrollBars.None;
			showIcon = true;
			maxLength = 0;
			images = null;
			FillImageList("Images.MemoEx.bmp", ref imagesCore);
			ShowDropDown = Controls.ShowDropDown.SingleClick;
		}
		protected override DorleMex.XtraEditors.BaseEdit CreateEditorCore() {
			return new DorleMex.XtraEditors.MemoExEdit(this);
		}
		protected override DorleMex.XtraEditors.ViewInfo.BaseEditViewInfo CreateViewInfoCore() {
			return new DorleMex.XtraEditors.ViewInfo.MemoExEditViewInfo(this);
		}
		protected override RepositoryItem CreateRepositoryItemCore() {
			return new RepositoryItemMemoExEdit(this);
		}
		protected override PainterBaseEdit CreatePainterCore() {
			return new PainterMemoExEdit();
		}
		/// <summary>
		/// The user's Images list is used only when it holds at least two images. Otherwise the
		/// built-in imagesCore is used, so a user list with one image falls back to the built-in
		/// strip.
		/// </summary>
		internal ImageList mainImages { get { return images == null || images.Images.Count <= 1 ? imagesCore : Images; } }
		[DefaultValue(null)]
		public ImageList Images {
			get { return images; }
			set {
				if(images != value) {
					images = value;
					MessageCenter.RaiseChanged(this, "Images");
				}
			}
		}
		/// <summary>
		/// This override exists only to declare SingleClick as the default, matching
		/// InitializeComponent.
		/// </summary>
		[DefaultValue(Controls.ShowDropDown.SingleClick)]
		public override Controls.ShowDropDown ShowDropDown {
			get { return base.ShowDropDown; }
			set { base.ShowDropDown = value; }
		}
		/// <summary>
		/// Memo options are copied only after base.AssignCore succeeds. A sample of another
		/// PersistentBaseEdit type still returns true after the base copy. Fields are written
		/// directly, so no change notices are raised here, and the images list is shared by
		/// reference with the sample.
		/// </summary>
		protected override bool AssignCore(PersistentBaseEdit sample) {
			if(!base.AssignCore(sample)) return false;
			PersistentMemoExEdit next = sample as PersistentMemoExEdit;
			if(next != null) {
				wordWrap = next.WordWrap;
				acceptsReturn = next.AcceptsReturn;
				acceptsTabs = next.AcceptsTabs;
				scrollBars = next.ScrollBars;
				maxLength = next.maxLength;
				showIcon = next.showIcon;
				images = next.images;
			}
			return true;
		}
		[DefaultValue(true)]
		public bool ShowIcon {
			get { return showIcon; }
			set {
				if(showIcon != value) {
					showIcon = value;
					MessageCenter.RaiseChanged(this, "ShowIcon");
				}
			}
		}
		[DefaultValue(true)]
		public bool WordWrap {
			get { return wordWrap; }
			set {
				if(wordWrap != value) {
					wordWrap = value;
					MessageCenter.RaiseChanged(this, "WordWrap");
				}
			}
		}
		[DefaultValue(true)]
		public bool AcceptsReturn {
			get { return acceptsReturn; }
			set {
				if(acceptsReturn != value) {
					acceptsReturn = value;
					MessageCenter.RaiseChanged(this, "AcceptsReturn");
				}
			}
		}
		[DefaultValue(true)]
		public bool AcceptsTabs {
			get { return acceptsTabs; }
			set {
				if(acceptsTabs != value) {
					acceptsTabs = value;
					MessageCenter.RaiseChanged(this, "AcceptsTabs");
				}
			}
		}
		[DefaultValue(ScrollBars.None)]
		public ScrollBars ScrollBars {
			get { return scrollBars; }
			set {
				if(scrollBars != value) {
					scrollBars = value;
					MessageCenter.RaiseChanged(this, "ScrollBars");
				}
			}
		}
	}
}

namespace DorleMex.XtraEditors {
	[ToolboxItem(true)]
	public class MemoExEdit : PopupBase {
		public MemoExEdit() : this(null) { }
		public MemoExEdit(PersistentMemoExEdit p) : base(p) { }
		/// <summary>
		/// The cast yields null if the base popup is not a MemoExPopup.
		/// </summary>
		internal XtraEditors.Controls.MemoExPopup Popup { get { return base.Popup as XtraEditors.Controls.MemoExPopup; } set { base.Popup = value; } }
		protected override bool CanPopupOpen { get { return true; } }
		protected override void InitializeComponent() {
			base.InitializeComponent();
			savePopupSize = true;
		}
		/// <summary>
		/// This is the only place the MemoExPopup is created, and CanPopupOpen above lets it open
		/// unconditionally.
		/// </summary>
		protected override void CreatePopup() {
			Popup = new XtraEditors.Controls.MemoExPopup(this);
		}
		[Category("Appearance"), DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
		TypeConverter(typeof(ExpandableObjectConverter)), Browsable(true)]
		public PersistentMemoExEdit Properties { get { return base.Properties as PersistentMemoExEdit; } set { base.Properties = value; } }
		protected override void CreateProperties() {
			PropertiesCore = new PersistentMemoExEdit();
		}
	}
}

namespace DorleMex.XtraEditors.ViewInfo {
	public class MemoExEditViewInfo : PopupViewInfo {
		public MemoExEditViewInfo(PersistentBaseEdit persistent) : base(persistent) { }
		/// <summary>
		/// The method returns the style font's height and ignores the height the base class
		/// calculated.
		/// </summary>
		protected override int TextHeightByFont(int calculatedHeight) {
			return Style.Font.Height;
		}
		/// <summary>
		/// The base width is replaced rather than widened, so the best fit is just the glyph width,
		/// and the height is raised to at least the glyph height. With the 16x16 built-in strip and
		/// a base height of 20, the result is 16 by 20.
		/// </summary>
		protected override Size CalcBestFitCore(Graphics g) {
			Size res = base.CalcBestFitCore(g);
			res.Width = (Persistent as PersistentMemoExEdit).mainImages.ImageSize.Width;
			res.Height = Math.Max(res.Height, (Persistent as PersistentMemoExEdit).mainImages.ImageSize.Height);
			return res;
		}
		protected override void SetDisplayText() {
			base.SetDisplayText();
			// Each CR and each LF becomes its own space, so "a\r\nb" displays as "a  b" with two
			// spaces.
			this.displayText = this.displayText.Replace('\r', ' ').Replace('\n', ' ');
		}
	}
}

namespace DorleMex.XtraEditors.Controls {
	using System;
	using DorleMex.XtraEditors.Persistent;
	using System.Drawing;
	using System.ComponentModel;
	using System.Windows.Forms;
	using DorleMex.Utils.Paint;

	/// <summary>
	/// This list box owner-draws each row with the pick-image painter, and rows are sized to fit
	/// both the image and the text.
	/// </summary>
	[ToolboxItem(false)]
	public class PictureListBoxControl : ListBoxControl {
		protected override void Dispose(bool disposing) {
			if(disposing) {
				DrawItem -= new DrawItemEventHandler(DoDrawItem);
			}
			base.Dispose(disposing);
		}
		int lastDrawedIndex = -1;
		DrawItemState lastDrawedState = DrawItemState.Disabled;
		public PictureListBoxControl() {
			DrawMode = DrawMode.OwnerDrawFixed;
			DrawItem += new DrawItemEventHandler(DoDrawItem);
		}
		protected PersistentPickImage Properties { get { return base.Properties as PersistentPickImage; } }
		/// <summary>
		/// Room is added for one image plus 5 pixels, and LargeImages is used in preference to
		/// SmallImages, so 32-pixel large images add 37.
		/// </summary>
		protected override int CalcMinWidth() {
			int res = base.CalcMinWidth();
			if(Properties.LargeImages != null) res += Properties.LargeImages.ImageSize.Width + 5; else
				if(Properties.SmallImages != null) res += Properties.SmallImages.ImageSize.Width + 5;
			return res;

		}
		protected override void RefreshProperties() {
			if(Properties == null) return;
			// Row height is the larger of the chosen image height and the font height, plus 4. The
			// image height comes from the large images, then the small images, else 0, so 16-pixel
			// images with a 13-pixel font give 20.
			ItemHeight = Math.Max(Properties.LargeImages == null ? (Properties.SmallImages == null ? 0 : Properties.SmallImages.ImageSize.Height) : Properties.LargeImages.ImageSize.Height, Properties.Style.Font.Height) + 4;
			base.RefreshProperties();
		}
		/// <summary>
		/// Each row is drawn by copying these properties into a throwaway PersistentPickImage and
		/// taking a view info and a painter from it. The item's value is set on the view info,
		/// which is then laid out in the row bounds. Indexes outside Properties.Items are skipped,
		/// and pauseRefresh stays true while drawing.
		/// </summary>
		protected virtual void DoDrawItem(object sender, DrawItemEventArgs e) {
			if(Properties == null || e.Index < 0 || e.Index >= Properties.Items.Count) return;
			pauseRefresh = true;
			XtraEditors.ViewInfo.PickImageViewInfo vi = null;
			XtraEditors.Painters.PainterPickImage pp = null;
			XtraEditors.Persistent.PersistentPickImage cp = new PersistentPickImage();
			cp.BeginUpdate();
			cp.BeginUpdate();
			cp.Assign(this.Properties);
			cp.CancelUpdate();
			vi = cp.CreateViewInfo() as XtraEditors.ViewInfo.PickImageViewInfo;
			pp = cp.CreatePainter() as XtraEditors.Painters.PainterPickImage;
			vi.Update();
			vi.UsedImages = Properties.LargeImages == null ? Properties.SmallImages : Properties.LargeImages;
			// The view info's style is copied into a new ViewStyle and swapped in, so the row's
			// colour, font and alignment changes leave the original style object untouched. That
			// original is restored after painting.
			ViewStyle temp = new ViewStyle("SuperPuperStyle", "PictureListBoxControl");
			vi.Style.AssignTo(temp);
			ViewStyle memStyle = vi.Style;
			vi.Style = temp;
			vi.Style.ForeColor = e.ForeColor;
			vi.Style.Font = e.Font;
			vi.Style.HAlignment = HorzAlignment.Near;
			vi.EditValue = Properties.Items[e.Index].Value;
			vi.Calc(Control.MouseButtons, Control.MousePosition, e.Bounds);
			vi.CreateResources();
			XPaint.Graphics.BeginPaint(e.Graphics);
			// Selected rows use the event's own background and get a focus rectangle after the
			// item is painted. Other rows are filled with the style's back brush.
			if((e.State & DrawItemState.Selected) == DrawItemState.Selected) {
				e.DrawBackground();
			}
			else {
				XPaint.Graphics.FillRectangle(e.Graphics, vi.Style.BackBrush, e.Bounds);
			}
			pp.DrawItem(e.Graphics, vi, e.Index);
			if((e.State & DrawItemState.Selected) == DrawItemState.Selected) {
				ControlPaint.DrawFocusRectangle(e.Graphics, e.Bounds, e.ForeColor, SystemColors.Highlight);
			}
			XPaint.Graphics.EndPaint(e.Graphics);
			vi.ReleaseResources();
			vi.Style = memStyle;
			lastDrawedIndex = e.Index;
			lastDrawedState = e.State;
			cp.CancelUpdate();
			cp = null;
			pauseRefresh = false;
		}
	}
	/// <summary>
	/// This is the popup body for combo editors: a list box inset by BorderWidth, with a vertical
	/// scroll bar laid over its right edge.
	/// </summary>
	public class PopupComboBox : PopupBaseControl {
		protected PersistentComboBox Properties { get { return base.Properties as DorleMex.XtraEditors.Persistent.PersistentComboBox; } }

		/// <summary>
		/// The list is stretched to the inner width and recomputes its size. The popup grows if the
		/// list no longer fits inside the borders, and the scroll bar is then aligned to the list's
		/// right edge and height.
		/// </summary>
		protected override void OnResize(EventArgs e) {
			base.OnResize(e);
			if(control != null) {
				control.Width = Width - BorderWidth * 2;
				control.RecalcSize();
				if(control.Width + BorderWidth * 2 > Width || control.Height + BorderWidth * 2 > Height)
					Size = new Size(control.Width + BorderWidth * 2, control.Height + BorderWidth * 2);
			}
			if(scrollbar != null) {
				scrollbar.Location = new Point((control.Right) - scrollbar.Width, (control.Top));
				scrollbar.Size = new Size(scrollbar.Width, control.Height);
			}
		}
		XtraVScrollBar scrollbar = null;
		ListBoxControl _control = null;
		public virtual ListBoxControl control { get { return _control; } set { _control = value; } }
		/// <summary>
		/// Arrow keys move the selection by one row and page keys by the scroll bar's LargeChange.
		/// Home and End jump to the ends only while the popup is visible. Enter closes and accepts,
		/// Escape closes and cancels, and any other key is left unhandled.
		/// </summary>
		protected override void OnKeyDown(KeyEventArgs e) {
			int index = control.SelectedIndex;
			int step = scrollbar.LargeChange;
			e.Handled = true;
			switch(e.KeyCode) {
				case Keys.Down:  index++; break;
				case Keys.Up: index--; break;
				case Keys.PageDown: index += step; break;
				case Keys.PageUp: index -= step; break;
				case Keys.End:
					if(IsVisible)
						index = control.Items.Count - 1;
					else
						e.Handled = false;
					break;
				case Keys.Home:
					if(IsVisible)
						index = 0;
					else
						e.Handled = false;
					break;
				case Keys.Enter:
					RaiseCloseUp(true);
					return;
				case Keys.Escape:
					RaiseCloseUp(false);
					return;
				default: e.Handled = false; break;
			}
			// The target index is clamped to the list. With 10 items, selection at 8 and a step of
			// 5, PageDown gives 13, which is clamped to 9. The new index is written to the editor
			// and the list only when it differs from the current selection.
			if(index >= control.Items.Count) index = control.Items.Count - 1;
			if(index < 0) index = 0;
			if(control.Items.Count > 0 && e.Handled && index != control.SelectedIndex) {
				(editor as XtraEditors.ComboBox).SelectedIndex = index;
				if(control != null) control.SetSelected(index, true);
			}
		}
		/// <summary>
		/// The list scrolls to the new position only when the scroll value is changing and the list
		/// is not already there.
		/// </summary>
		protected virtual void VSBOnScroll(object sender, ScrollEventArgs e) {
			RefreshParentsTitle();
			if(e.NewValue != scrollbar.Value && control.TopIndex != e.NewValue) {
				control.TopIndex = e.NewValue;
			}
		}
		/// <summary>
		/// The list's TopIndex is copied into the scroll bar only while it lies within the bar's
		/// Minimum to Maximum range, so Value never leaves that range.
		/// </summary>
		protected virtual void listBoxSelectedIndexChanged(object sender, EventArgs e) {
			if(control != null && scrollbar != null && control.TopIndex != scrollbar.Value &&
				control.TopIndex >= scrollbar.Minimum && control.TopIndex <= scrollbar.Maximum) {
				scrollbar.Value = control.TopIndex;
			}
		}
		protected override void StoreResult() {
			if(control != null && editor is XtraEditors.ComboBox) {
				(editor as XtraEditors.ComboBox).SelectedIndex = control.SelectedIndex;
			}
		}
		protected virtual void listBoxCloseUp(object sender, CloseUpEventArgs e) {
			RaiseCloseUp(e.AcceptValue);
		}
		protected virtual void listBoxRefreshFocus(EventArgs e) {
			RefreshParentsTitle();
		}
		protected virtual void SetControlEditor() {
			control.Editor = editor as XtraEditors.ComboBox;
		}
		/// <summary>
		/// The list is built only once, at least as wide as the editor and placed inside the
		/// border, and then a scroll bar is added. With 20 items and 8 DropDownRows, the bar shows
		/// with LargeChange 8 and Maximum 12. With no more items than DropDownRows it stays hidden
		/// with Maximum 0. The final OnResize lays out both.
		/// </summary>
		protected override void InitializeComponent() {
			base.InitializeComponent();
			if(editor != null) Width = editor.Width;
			if(control == null) {
				createControl();
				if(control != null) {
					SetControlEditor();
					control.Location = new Point(BorderWidth, BorderWidth);
					control.SelectedIndexChanged += new System.EventHandler(listBoxSelectedIndexChanged);
					control.TabIndex = 1;
					control.Visible = true;
					if(control.Width < Width) control.Width = Width;
					Height = control.Height;
					this.Controls.Add(control);
					control.CloseUp += new CloseUpEventHandler(listBoxCloseUp);
					control.RefreshFocus += new RefreshFocusEventHandler(listBoxRefreshFocus);
					if(scrollbar == null) {
						scrollbar = new XtraVScrollBar();
						if(scrollbar != null) {
							scrollbar.Minimum = 0;
							scrollbar.TabIndex = 0;
							scrollbar.SmallChange = 1;
							if(Properties != null && Properties.Items.Count > Properties.DropDownRows) {
								scrollbar.LargeChange = Properties.DropDownRows;
								scrollbar.Maximum = control.Items.Count - Properties.DropDownRows;
								scrollbar.Visible = true;
							}
							else {
								scrollbar.Maximum = 0;
								scrollbar.LargeChange = 1;
								scrollbar.Visible = false;
							}
							scrollbar.Value = 0;
							listBoxSelectedIndexChanged(this, null);
							this.Controls.Add(scrollbar);
							scrollbar.BringToFront();
							scrollbar.QueryXPThemeSupport += new QueryXPThemeSupportEventHandler(OnScrollBarQueryXPThemeSupport);
							scrollbar.Scroll += new ScrollEventHandler(VSBOnScroll);
						}
					}
					OnResize(null);
				}
			}
		}
		/// <summary>
		/// The scroll bar takes its theme support from the editor's properties, and the value is
		/// left as is when there is no editor.
		/// </summary>
		protected virtual void OnScrollBarQueryXPThemeSupport(object sender, QueryXPThemeSupportEventArgs e) {
			if(editor != null)
				e.XPThemeSupport = editor.Properties.RaiseQueryXPThemeSupport();
		}
		/// <summary>
		/// Base disposal runs first. The list and scroll bar handlers are then detached, and both
		/// controls are disposed and cleared.
		/// </summary>
		protected override void Dispose(bool disposing) {
			base.Dispose(disposing);
			if(disposing) {
				if(control != null) {
					control.CloseUp -= new CloseUpEventHandler(listBoxCloseUp);
					control.SelectedIndexChanged -= new System.EventHandler(listBoxSelectedIndexChanged);
					control.RefreshFocus -= new RefreshFocusEventHandler(listBoxRefreshFocus);
					control.Dispose();
					control = null;
				}
				if(scrollbar != null) {
					scrollbar.Scroll -= new ScrollEventHandler(VSBOnScroll);
					scrollbar.Dispose();
					scrollbar = null;
				}
			}
		}
		/// <summary>
		/// InitializeComponent calls this factory only when no list exists, and PopupPickImage
		/// overrides it to supply a picture list.
		/// </summary>
		protected virtual void createControl() {
			control = new ListBoxControl();
		}
		public PopupComboBox(PopupBase parentEditor) : base(parentEditor) { }
	}
	public class PopupPickImage : PopupComboBox {
		/// <summary>
		/// The new Properties exposes the pick-image settings type in place of the combo settings.
		/// </summary>
		protected new PersistentPickImage Properties { get { return base.Properties as DorleMex.XtraEditors.Persistent.PersistentPickImage; } }
		protected override void createControl() {
			control = new PictureListBoxControl();
		}
		public PopupPickImage(PopupBase parentEditor) : base(parentEditor) { }
	}
}
