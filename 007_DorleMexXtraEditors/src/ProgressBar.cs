/*
 * A non-focusable progress bar whose edit value is an integer position kept within the Minimum to
 * Maximum range of its PersistentProgressBar settings. Every change, whether it comes from
 * Position, Increment, Decrement or PerformStep, passes through EditValueCore, which clamps the
 * value to that range.
 */
namespace DorleMex.XtraEditors {
	using System;
	using System.Windows.Forms;
	using System.ComponentModel;
	using System.ComponentModel.Design;

	using DorleMex.Utils;
	using DorleMex.Utils.Menu;
	using DorleMex.XtraEditors.Controls;
	using DorleMex.XtraEditors.ViewInfo;
	using DorleMex.XtraEditors.Drawing;
	using DorleMex.XtraEditors.Repository;
	using DorleMex.XtraEditors.Persistent;

	[ToolboxItem(true)]
	public class ProgressBar : BaseEdit {
		public ProgressBar() : this(null) {}
		public ProgressBar(PersistentProgressBar p) : base(p) {}

		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public override string Text { 
			get { return base.Text; }
			set {
			 	base.Text = value; 
			}
		}
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Bindable(false), DefaultValue(0)]
		public override object EditValueCore { 
			get { return base.EditValueCore; }
			set { 
				// Any value that is not an int counts as 0 before clamping, so with Minimum 10 a
				// string value ends up as 10.
				int val = 0;
				if(value != null && value is int) val = Convert.ToInt32(value);
				base.EditValueCore = CheckValueBounds(val); 
			}
		} 
		protected override void PropertiesChanged(object sender, PropertiesChangedEventArgs e) {
			// When the range moves, a position left outside it is pulled to the nearer new bound
			// before the base handling runs.
			if(e.IsExists("Minimum") && Properties.Minimum > Position)Position = Properties.Minimum;
			if(e.IsExists("Maximum") && Properties.Maximum < Position)Position = Properties.Maximum;
			base.PropertiesChanged(sender, e);
		}
		protected override void SetupDefaultProperties() {
			base.SetupDefaultProperties();
			Properties.AutoHeight = false;
		}

		protected override void InitializeComponent() {
			base.InitializeComponent();
			editValue = 0;
		}
    protected override void CreateProperties() {
            PropertiesCore = new PersistentProgressBar();
		}
    [ TypeConverter(typeof(ExpandableObjectConverter)), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), Category("Appearance"), Browsable(true)]
    public new PersistentProgressBar Properties {
      get { return base.Properties as PersistentProgressBar; }
      set { base.Properties = value; }
		}
    public void Increment(int value) {
			Position += value;
		}
		public void Decrement(int value) {
			Position -= value;
		}
		[DefaultValue(0)]
		public int Position {  
			get { return Convert.ToInt32(EditValue); }
			set { EditValueCore =  value; }
		}
		/// <summary>
		/// The position wraps around instead of stopping. With a range of 0 to 100 and step 10, 90
		/// moves to 100 but 100 moves to 0. A negative step that goes below Minimum jumps to
		/// Maximum.
		/// </summary>
		public void PerformStep() {
			int pos = Position + Properties.Step;
			if(pos > Properties.Maximum) pos = Properties.Minimum;
			else if(pos < Properties.Minimum) pos = Properties.Maximum;
			Position = pos;
		}

		private int CheckValueBounds(int val) {
			if(val < Properties.Minimum) val = Properties.Minimum;
			if(val > Properties.Maximum) val = Properties.Maximum;
			return val;
		}
	}
}
