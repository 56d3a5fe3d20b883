/*
 * Holds a memo editor's settings: word wrap, scroll bars, Tab and Return acceptance and a fixed
 * line count. It creates the matching editor, view info, painter and repository item, copies its
 * settings in AssignCore, and reports each setting that actually changes through MessageCenter
 * under that property's name.
 */
using System.Windows.Forms;
using System.ComponentModel;
using DorleMex.XtraEditors.Controls;
using DorleMex.XtraEditors.Repository;
using DorleMex.XtraEditors.ViewInfo;
using DorleMex.XtraEditors.Painters;

namespace DorleMex.XtraEditors.Persistent {
	[DesignTimeVisible(false), ToolboxItem(false)]
	public class PersistentMemoEdit: PersistentTextEdit {
		ScrollBars scrollBars;
		bool wordwrap;
		bool acceptstab;
		bool acceptsReturn;
		int linesCount;
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public override MaskData MaskData { get { return base.MaskData;	} }
		/// <summary>
		/// Defaults here match the DefaultValue attributes below, and the mask box is turned off.
		/// </summary>
		protected override void InitializeComponent() {
			base.InitializeComponent();
			useMaskBox = false;
			ClassNameCore = "MemoEdit";
			wordwrap = true;
			scrollBars = ScrollBars.Vertical;
			acceptstab = false;
			acceptsReturn = true;
			linesCount = 0;
		}
		protected override BaseEditViewInfo CreateViewInfoCore() { return new MemoEditViewInfo(this); }
		protected override BaseEdit CreateEditorCore() { return new MemoEdit(this); }
		protected override PainterBaseEdit CreatePainterCore() { return new PainterMemoEdit(); }
		protected override RepositoryItem CreateRepositoryItemCore() { return new RepositoryItemMemoEdit(this); }
		protected override bool AssignCore(PersistentBaseEdit sample) {
			// Memo settings are copied only when base assignment succeeds and the sample is itself
			// a PersistentMemoEdit; other samples still return true.
			if(!base.AssignCore(sample)) return false;
			PersistentMemoEdit pMemo = sample as PersistentMemoEdit;
			if(pMemo != null) {
				wordwrap = pMemo.wordwrap;
				scrollBars = pMemo.scrollBars;
				acceptsReturn = pMemo.acceptsReturn;
				acceptstab = pMemo.acceptstab;
				linesCount = pMemo.linesCount;
			}
			return true;
		}
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public override bool AutoHeight { get { return false; } }
		[DefaultValue(true)]
		public bool WordWrap {
			get { return wordwrap; }
			set {
				if(wordwrap != value) {
					wordwrap = value;
					MessageCenter.RaiseChanged(this, "WordWrap");
				}
			}
		}
		[DefaultValue(0)]
		public int LinesCount {
			get { return linesCount; }
			set {
				// Negative values are ignored without notice; 0 means no fixed line count.
				if(linesCount != value && value >= 0) {
					linesCount = value;
					MessageCenter.RaiseChanged(this, "LinesCount");
				}
			}
		}
		[DefaultValue(false)]
		public bool AcceptsTab {
			get { return acceptstab; }
			set {
				if(acceptstab != value) {
					acceptstab = value;
					MessageCenter.RaiseChanged(this, "AcceptsTab");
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
		[DefaultValue(ScrollBars.Vertical)]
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
