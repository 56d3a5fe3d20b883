/*
 * Holds the settings of a progress bar editor: value range, step, gradient colors, caption
 * display, solid or broken scale, and horizontal or vertical direction. It creates the matching
 * editor, repository item, painter and view info, and AssignCore copies these settings from
 * another instance. Each setter raises a named change through MessageCenter only when the value
 * differs; ProgressBar.PropertiesChanged listens for "Minimum" and "Maximum" to pull its position
 * back inside a changed range.
 */
namespace DorleMex.XtraEditors.Persistent {
	using System.Drawing;
	using System.ComponentModel;
	using System.ComponentModel.Design;
	using System.Windows.Forms;

	using DorleMex.Utils;
	using DorleMex.XtraEditors;
	using DorleMex.XtraEditors.ViewInfo;
	using DorleMex.XtraEditors.Painters;
	using DorleMex.XtraEditors.Repository;

	[DesignTimeVisible(false), ToolboxItem(false)]
	public class PersistentProgressBar : PersistentBaseEdit {
		int minimum, maximum, step;
		Color startColor, endColor;
		bool showTitle, percentView;
		ProgressViewStyle progressViewStyle;
		ProgressKind progressKind;

		/// <summary>
		/// Defaults are a range of 0 to 100 with step 10, both gradient colors set to the system
		/// highlight, a broken horizontal scale, and percent text selected while the title stays
		/// hidden.
		/// </summary>
		protected override void InitializeComponent() {
			base.InitializeComponent();
			Style.StrFormat.Alignment = StringAlignment.Center;
			ClassNameCore = "ProgressBar";
			minimum = 0; maximum = 100; step = 10;
			startColor = endColor = SystemColors.Highlight;
			showTitle = false;
			percentView = true;
			progressViewStyle = ProgressViewStyle.Broken;
			progressKind = ProgressKind.Horizontal;
		}
		protected override BaseEdit CreateEditorCore() {
			return new DorleMex.XtraEditors.ProgressBar(this);
		}
		protected override RepositoryItem CreateRepositoryItemCore(){
			return new RepositoryItemProgressBar(this);
		}
		protected override PainterBaseEdit CreatePainterCore()  {
			return new PainterProgressBar();
		}
		protected override BaseEditViewInfo CreateViewInfoCore() {
			return new ProgressBarViewInfo(this);
		}
		/// <summary>
		/// Stops if the base copy fails. The progress settings are copied only from another
		/// progress bar, but true is still returned for any other sample the base accepted.
		/// </summary>
		protected override bool AssignCore(PersistentBaseEdit sample) {
			if(!base.AssignCore(sample)) return false;
			PersistentProgressBar span = sample as PersistentProgressBar;
			if(span != null) {
				minimum = span.Minimum;
				maximum = span.Maximum;
				step = span.Step;
				startColor = span.StartColor;
				endColor = span.EndColor;
				showTitle = span.ShowTitle;
				percentView = span.PercentView;
				progressViewStyle = span.ProgressViewStyle;
				progressKind = span.ProgressKind;
			}
			return true;
		}

		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public override bool AllowFocused { get { return false; } }

		/// <summary>
		/// The getter always reports false and any assigned value is ignored.
		/// </summary>
		[Browsable(false), DefaultValue(false)]
		public override bool ReadOnly {
			get { return false; }
			set {}
		}

		/// <summary>
		/// A value above Maximum is clamped to it, so with Maximum 100 setting 150 stores 100, and
		/// Minimum cannot pass Maximum through this setter.
		/// </summary>
		[DefaultValue(0)]
		public int Minimum {
			get { return minimum; }
			set {
				if(minimum != value) {
					if(value > Maximum) value = Maximum;
					minimum = value;
					MessageCenter.RaiseChanged(this, "Minimum");
				}
			}
		}
		/// <summary>
		/// A value below Minimum is clamped to it, so Maximum cannot drop under Minimum through
		/// this setter.
		/// </summary>
		[DefaultValue(100)]
		public int Maximum {
			get { return maximum; }
			set {
				if(maximum != value) {
					if(value < Minimum) value = Minimum;
					maximum = value;
					MessageCenter.RaiseChanged(this, "Maximum");
				}
			}
		}
		/// <summary>
		/// The step is not range-checked; ProgressBar.PerformStep adds it as it is, so a negative
		/// step moves the position backwards.
		/// </summary>
		[DefaultValue(10)]
		public int Step {
			get { return step; }
			set { if(step != value) { step = value; MessageCenter.RaiseChanged(this, "Step"); } }
		}

		/// <summary>
		/// Colors carry no DefaultValue attribute, so the designer serializes a color only when it
		/// differs from the highlight default set in InitializeComponent.
		/// </summary>
		internal bool ShouldSerializeStartColor() { return StartColor != SystemColors.Highlight; }
		public Color StartColor {
			get { return startColor; }
			set { if(startColor != value) { startColor = value; MessageCenter.RaiseChanged(this, "StartColor"); } }
		}
		internal bool ShouldSerializeEndColor() { return EndColor != SystemColors.Highlight; }
		public Color EndColor {
			get { return endColor; }
			set { if(endColor != value) { endColor = value; MessageCenter.RaiseChanged(this, "EndColor"); } }
		}

		[DefaultValue(false)]
		public bool ShowTitle {
			get { return showTitle; }
			set { if(showTitle != value) { showTitle = value; MessageCenter.RaiseChanged(this, "ShowTitle"); } }
		}
		[DefaultValue(true)]
		public bool PercentView {
			get { return percentView; }
			set { if(percentView != value) { percentView = value; MessageCenter.RaiseChanged(this, "PercentView"); } }
		}
		[DefaultValue(ProgressViewStyle.Broken)]
		public ProgressViewStyle ProgressViewStyle {
			get { return progressViewStyle; }
			set { if(progressViewStyle != value) { progressViewStyle = value; MessageCenter.RaiseChanged(this, "ProgressViewStyle"); } }
		}
		[DefaultValue(ProgressKind.Horizontal)]
		public ProgressKind ProgressKind {
			get { return progressKind; }
			set { if(progressKind != value) { progressKind = value; MessageCenter.RaiseChanged(this, "ProgressKind"); } }
		}
	}
}
