/*
 * Holds the persistent settings of a date editor: whether the Today and Clear buttons show, what
 * unparsable text becomes, and how a value is turned into display text. Each setter raises a
 * change through MessageCenter, named after the property, only when the value actually differs.
 * The DefaultValue attributes match what InitializeComponent sets, so a designer does not
 * serialize unchanged defaults. It creates the DateEdit editor and its repository item from
 * itself.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Globalization;
using DorleMex.Utils.Serializing;
using DorleMex.XtraEditors.Controls;
using DorleMex.XtraEditors.Repository;

namespace DorleMex.XtraEditors.Persistent {
	#region PersistentDateEdit
	[ToolboxItem(false), DesignTimeVisible(false)]
	public class PersistentDateEdit : PersistentPopup
	{
		protected bool showToday;
		protected bool showClear;
		protected DateOnError dateOnError;
		/// <summary>
		/// Starts with both buttons shown, Undo on parse errors, a standard text box and no
		/// drop-down button.
		/// </summary>
		protected override void InitializeComponent() {
			base.InitializeComponent();
			ClassNameCore = "DateEdit";
			this.textEditStyle = TextEditStyles.Standard;
			ShowDropDown =  ShowDropDown.Never;
			this.showToday = true;
			this.showClear = true;
			this.dateOnError = DateOnError.Undo;
		}

		[DefaultValue(DateOnError.Undo)]
		public DateOnError DateOnError {
			get { return dateOnError; }
			set {
				if(dateOnError != value) {
					dateOnError = value;
					MessageCenter.RaiseChanged(this, "DateOnError");
				}
			}
		}
		protected override BaseEdit CreateEditorCore() {
			return new DateEdit(this);
		}
		protected override RepositoryItem CreateRepositoryItemCore() {
			return new RepositoryItemDateEdit(this);
		}
		/// <summary>
		/// ShowToday and ShowClear go through their setters and may raise changes; dateOnError is
		/// copied straight into the field without raising one.
		/// </summary>
		protected override bool AssignCore(PersistentBaseEdit sample) {
			if(!base.AssignCore(sample)) return false;
			PersistentDateEdit pe = sample as PersistentDateEdit;
			if(pe != null) {
				ShowToday = pe.ShowToday;
				ShowClear = pe.ShowClear;
				this.dateOnError = pe.dateOnError;
			}
			return true;
		}

		[DefaultValue(true)]
		public bool ShowToday {
			get { return showToday; }
			set {
				if(showToday != value) {
					showToday = value;
					MessageCenter.RaiseChanged(this, "ShowToday");
				}
			}
		}

		[DefaultValue(DorleMex.XtraEditors.Controls.ShowDropDown.Never)]
		public override DorleMex.XtraEditors.Controls.ShowDropDown ShowDropDown {
			get { return base.ShowDropDown; }
			set { base.ShowDropDown = value; }
		}

		[DefaultValue(DorleMex.XtraEditors.Controls.TextEditStyles.Standard)]
		public override TextEditStyles TextEditStyle {
			get { return base.TextEditStyle; }
			set { base.TextEditStyle = value; }
		}

		/// <summary>
		/// Format is serialized only when a format string is set.
		/// </summary>
		protected override bool shouldSerializeFormat() {
			return formatString != null && formatString.Length != 0; 
		}

		[DefaultValue(true)]
		public bool ShowClear {
			get { return showClear; }
			set {
				if(showClear != value) {
					showClear = value;
					MessageCenter.RaiseChanged(this, "ShowClear");
				}
			}
		}

		internal string DefaultFormatString {
			get { return CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern; }
		}
		internal IFormatProvider DefaultFormat {
			get { return CultureInfo.CurrentCulture.DateTimeFormat; }
		}

		/// <summary>
		/// Null and DBNull give empty text, and a custom format goes to the base implementation. A
		/// formattable value uses the culture's date format and short date pattern in place of any
		/// missing provider or empty format string.
		/// </summary>
		protected override string GetDisplayTextCore(object val, IFormatProvider format, IFormatProvider customFormat, string formatString) {
			if(val == null || val == DBNull.Value) return "";
			if(customFormat != null) return base.GetDisplayTextCore(val, format, customFormat, formatString);
			if(val is IFormattable) {
				IFormattable fm = val as IFormattable;
				if(format == null) format = DefaultFormat;
				if(formatString == null || formatString == "") formatString = DefaultFormatString;
				return fm.ToString(formatString, format);
			}
			return val.ToString();
		}
	}
	#endregion
}
