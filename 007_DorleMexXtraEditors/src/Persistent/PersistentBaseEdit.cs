/*
 * Holds an editor's settings and turns each change into a named message on its MessageCenter, and
 * editors hear those messages through ChangedCore. BeginUpdate, EndUpdate and CancelUpdate pass
 * straight to the MessageCenter, so Assign and SyncStyleController copy several values inside one
 * bracket. GetDisplayText turns a value into text using Format, FormatString and FormatType. Each
 * public Create method calls a virtual Core method, so a subclass overrides only the Core method
 * to supply its own view info, painter, editor and repository item.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using DorleMex.Utils;
using DorleMex.XtraEditors.Controls;
using DorleMex.XtraEditors.ViewInfo;
using DorleMex.XtraEditors.Painters;
using DorleMex.XtraEditors.Repository;

namespace DorleMex.XtraEditors.Persistent {
	/// <summary>
	/// The settings of an editor, kept apart from the control so that one settings object can
	/// serve a standalone editor, a grid column and a bar item. Every setter that changes a value
	/// reports it by name through MessageCenter; the editors redraw or rebuild from those
	/// messages. A settings object also makes the view info, the painter, the editor and the
	/// repository item of its kind.
	/// </summary>
	[ToolboxItem(false), DesignTimeVisible(false)]
	public class PersistentBaseEdit : Component {
		/// <summary>
		/// Created before InitializeComponent runs, so every setter and the style's Changed handler
		/// can reach it.
		/// </summary>
		MessageCenter messageCenter;
		protected ViewStyle style;
		protected bool readOnly;
		protected string formatString;
		protected HorzAlignment defaultAlignment;
		protected bool isRequiredUpdateOnMouseMove;
		bool allowFocused, autoHeight, enabled;
		BorderStyles borderStyle;
		BorderSide borderSides;
		ContextMenu contextMenu;
		IFormatProvider format;
		FormatType formatType;
		Color layerColor, disabledBackColor, disabledForeColor;
		XPThemeSupport xpThemeSupport;
		StyleController styleController;
		/// <summary>
		/// Returned as EditorTypeName; subclasses set it through ClassNameCore.
		/// </summary>
		string classNameCore;

		public event QueryXPThemeSupportEventHandler QueryXPThemeSupport;
		/// <summary>
		/// Raised by every editor that uses these settings when it validates.
		/// </summary>
		public event CancelEventHandler Validating;
		/// <summary>
		/// Raised only through RaiseClick. AssignCore does not copy its handlers, unlike
		/// QueryXPThemeSupport and Validating.
		/// </summary>
		protected internal event EventHandler click;
		/// <summary>
		/// Adding a handler here adds it to the MessageCenter's Changed event, so it receives every
		/// named change the setters raise.
		/// </summary>
		protected internal event PropertiesChangedEventHandler ChangedCore {
			add { MessageCenter.Changed += value; }
			remove { MessageCenter.Changed -= value; }
		}

		public PersistentBaseEdit() {
			messageCenter = new MessageCenter(this);
			InitializeComponent();
		}
		/// <summary>
		/// Fields are set directly, not through the setters, so building the defaults raises no
		/// change messages. It is virtual and is called from the constructor, before the body of a
		/// subclass constructor runs.
		/// </summary>
		protected virtual void InitializeComponent() {
			style = new ViewStyle("ControlStyle", "BaseEdit");
			style.Changed += new EventHandler(OnStyleChanged);
			readOnly = false;
			formatString = "";
			defaultAlignment = HorzAlignment.Default;
			isRequiredUpdateOnMouseMove = false;
			allowFocused = true;
			autoHeight = true;
			enabled = true;
			borderStyle = BorderStyles.Default;
			borderSides = BorderSide.All;
			formatType = FormatType.None;
			layerColor = SystemColors.Control;
			disabledBackColor = SystemColors.Control;
			disabledForeColor = SystemColors.GrayText;
			xpThemeSupport = XPThemeSupport.Default;
			classNameCore = "BaseEdit";
		}
		/// <summary>
		/// Any change inside the ViewStyle is reported under the single name Style.
		/// </summary>
		void OnStyleChanged(object sender, EventArgs e) {
			MessageCenter.RaiseChanged(this, "Style");
		}
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public MessageCenter MessageCenter { get { return messageCenter; } }
		protected string ClassNameCore {
			get { return classNameCore; }
			set { classNameCore = value; }
		}
		[Browsable(false)]
		public string EditorTypeName { get { return classNameCore; } }
		[Browsable(false)]
		public bool IsRequiredUpdateOnMouseMove { get { return isRequiredUpdateOnMouseMove; } }

		#region appearance
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public ViewStyle Style {
			get { return style; }
			set {
				// Null becomes a fresh default style, so Style is never null. The handler moves
				// from the old style to the new one, so only the current style reports changes.
				if(value == null) value = new ViewStyle("ControlStyle", "BaseEdit");
				if(style == value) return;
				if(style != null) style.Changed -= new EventHandler(OnStyleChanged);
				style = value;
				style.Changed += new EventHandler(OnStyleChanged);
				MessageCenter.RaiseChanged(this, "Style");
			}
		}
		[DefaultValue(BorderStyles.Default)]
		public virtual BorderStyles BorderStyle {
			get { return borderStyle; }
			set {
				if(borderStyle == value) return;
				borderStyle = value;
				MessageCenter.RaiseChanged(this, "BorderStyle");
			}
		}
		[DefaultValue(BorderSide.All)]
		public BorderSide BorderSides {
			get { return borderSides; }
			set {
				if(borderSides == value) return;
				borderSides = value;
				MessageCenter.RaiseChanged(this, "BorderSides");
			}
		}
		/// <summary>
		/// The border actually drawn: Default becomes the sunken Style3D frame.
		/// </summary>
		[Browsable(false)]
		public Borders BorderStyleTranslated {
			// A new Borders value is built on each read, and it carries BorderSides as well.
			get { return new Borders(borderStyle == BorderStyles.Default ? BorderStyles.Style3D : borderStyle, borderSides); }
		}
		public Color LayerColor {
			get { return layerColor; }
			set {
				if(layerColor == value) return;
				layerColor = value;
				MessageCenter.RaiseChanged(this, "LayerColor");
			}
		}
		public Color DisabledBackColor {
			get { return disabledBackColor; }
			set {
				if(disabledBackColor == value) return;
				disabledBackColor = value;
				MessageCenter.RaiseChanged(this, "DisabledBackColor");
			}
		}
		public Color DisabledForeColor {
			get { return disabledForeColor; }
			set {
				if(disabledForeColor == value) return;
				disabledForeColor = value;
				MessageCenter.RaiseChanged(this, "DisabledForeColor");
			}
		}
		[DefaultValue(XPThemeSupport.Default)]
		public XPThemeSupport XPThemeSupport {
			get { return xpThemeSupport; }
			set {
				if(xpThemeSupport == value) return;
				xpThemeSupport = value;
				MessageCenter.RaiseChanged(this, "XPThemeSupport");
			}
		}
		/// <summary>
		/// Whether the buttons and marks are drawn as native controls: XPThemeSupport decides,
		/// and the QueryXPThemeSupport handlers may change the answer.
		/// </summary>
		public bool RaiseQueryXPThemeSupport() {
			QueryXPThemeSupportEventArgs e = new QueryXPThemeSupportEventArgs(xpThemeSupport != XPThemeSupport.Disabled);
			if(QueryXPThemeSupport != null) QueryXPThemeSupport(this, e);
			return e.XPThemeSupport;
		}
		[DefaultValue(null)]
		public StyleController StyleController {
			get { return styleController; }
			set {
				if(styleController == value) return;
				styleController = value;
				SyncStyleController();
			}
		}
		/// <summary>
		/// Takes the style and the border of the StyleController.
		/// </summary>
		protected virtual void SyncStyleController() {
			// Only Style and BorderStyle are copied here; ButtonBorderStyle and PopupBorderStyle
			// are not. Setting StyleController back to null keeps the values already copied.
			if(StyleController == null) return;
			BeginUpdate();
			try {
				Style.Assign(StyleController.Style);
				BorderStyle = StyleController.BorderStyle;
			}
			finally {
				EndUpdate();
			}
		}
		#endregion

		#region behaviour
		[DefaultValue(false)]
		public virtual bool ReadOnly {
			get { return readOnly; }
			set {
				if(readOnly == value) return;
				readOnly = value;
				MessageCenter.RaiseChanged(this, "ReadOnly");
			}
		}
		[DefaultValue(true)]
		public virtual bool AllowFocused {
			get { return allowFocused; }
			set {
				if(allowFocused == value) return;
				allowFocused = value;
				MessageCenter.RaiseChanged(this, "AllowFocused");
			}
		}
		/// <summary>
		/// The editor takes the height its font and border need.
		/// </summary>
		[DefaultValue(true)]
		public virtual bool AutoHeight {
			get { return autoHeight; }
			set {
				if(autoHeight == value) return;
				autoHeight = value;
				MessageCenter.RaiseChanged(this, "AutoHeight");
			}
		}
		[DefaultValue(true)]
		public bool Enabled {
			get { return enabled; }
			set {
				if(enabled == value) return;
				enabled = value;
				MessageCenter.RaiseChanged(this, "Enabled");
			}
		}
		[DefaultValue(null)]
		public ContextMenu ContextMenu {
			get { return contextMenu; }
			set {
				if(contextMenu == value) return;
				contextMenu = value;
				MessageCenter.RaiseChanged(this, "ContextMenu");
			}
		}
		public virtual bool IsNeededKey(KeyEventArgs e) { return false; }
		#endregion

		#region format
		public IFormatProvider Format {
			get { return format; }
			set {
				if(format == value) return;
				format = value;
				MessageCenter.RaiseChanged(this, "Format");
			}
		}
		/// <summary>
		/// ShouldSerializeFormat follows the designer's ShouldSerialize naming pattern, so Format
		/// is saved only when it is not null. Subclasses change this rule by overriding the
		/// lower-case method.
		/// </summary>
		protected virtual bool shouldSerializeFormat() { return format != null; }
		internal bool ShouldSerializeFormat() { return shouldSerializeFormat(); }
		[DefaultValue("")]
		public string FormatString {
			get { return formatString; }
			set {
				// Null is stored as an empty string, which GetDisplayTextCore treats as having no
				// format string.
				if(value == null) value = "";
				if(formatString == value) return;
				formatString = value;
				MessageCenter.RaiseChanged(this, "FormatString");
			}
		}
		[DefaultValue(FormatType.None)]
		public FormatType FormatType {
			get { return formatType; }
			set {
				if(formatType == value) return;
				formatType = value;
				MessageCenter.RaiseChanged(this, "FormatType");
			}
		}
		public virtual string GetDisplayText(object val) {
			// Format is passed as the custom provider only when it can supply an ICustomFormatter.
			// Otherwise custom is null and standard formatting is used.
			IFormatProvider custom = (format != null && format.GetFormat(typeof(ICustomFormatter)) != null) ? format : null;
			return GetDisplayTextCore(val, format, custom, formatString);
		}
		/// <summary>
		/// Null and DBNull show as nothing. A custom formatter gets the value first; otherwise a
		/// format string formats it, a Numeric or DateTime format type reading a text value as a
		/// number or a date first.
		/// </summary>
		protected virtual string GetDisplayTextCore(object val, IFormatProvider format, IFormatProvider customFormat, string formatString) {
			if(val == null || val is DBNull) return "";
			if(customFormat != null) {
				ICustomFormatter cf = customFormat.GetFormat(typeof(ICustomFormatter)) as ICustomFormatter;
				if(cf != null) return cf.Format(formatString, val, customFormat);
			}
			if(format == null) format = CultureInfo.CurrentCulture;
			if(formatString == null || formatString.Length == 0) return Convert.ToString(val, format);
			// Text is parsed only for Numeric or DateTime. For example, "12.5" with Numeric and
			// "N2" becomes decimal 12.5 and shows as 12.50 in a culture that uses a dot. Text that
			// fails to parse or overflows is shown unchanged.
			if(val is string) {
				string s = (string)val;
				if(s.Length == 0) return s;
				try {
					if(formatType == FormatType.Numeric) val = Convert.ToDecimal(s, format);
					else if(formatType == FormatType.DateTime) val = Convert.ToDateTime(s, format);
				}
				catch(FormatException) { return s; }
				catch(OverflowException) { return s; }
			}
			try {
				IFormattable f = val as IFormattable;
				if(f != null) return f.ToString(formatString, format);
				// A value that is not IFormattable uses the format string as a composite pattern
				// when it holds "{0". For example, the string "A" with "Item {0}" gives "Item A".
				if(formatString.IndexOf("{0") >= 0) return string.Format(format, formatString, val);
			}
			catch(FormatException) { }
			return Convert.ToString(val, format);
		}
		#endregion

		#region updates
		public void BeginUpdate() { MessageCenter.BeginUpdate(); }
		public void EndUpdate() { MessageCenter.EndUpdate(); }
		public void CancelUpdate() { MessageCenter.CancelUpdate(); }
		/// <summary>
		/// The copy runs between BeginUpdate and EndUpdate on the MessageCenter, and EndUpdate runs
		/// even when AssignCore throws.
		/// </summary>
		public void Assign(PersistentBaseEdit sample) {
			BeginUpdate();
			try {
				AssignCore(sample);
			}
			finally {
				EndUpdate();
			}
		}
		/// <summary>
		/// Copies the settings of sample; the subclasses copy theirs after these. The style is
		/// shared with the sample.
		/// </summary>
		protected virtual bool AssignCore(PersistentBaseEdit sample) {
			if(sample == null) return false;
			// Only Style goes through its setter, so it moves the Changed handler and raises
			// Style. The other fields are written directly and raise no message of their own.
			Style = sample.style;
			readOnly = sample.readOnly;
			formatString = sample.formatString;
			allowFocused = sample.allowFocused;
			autoHeight = sample.autoHeight;
			enabled = sample.enabled;
			borderStyle = sample.borderStyle;
			borderSides = sample.borderSides;
			contextMenu = sample.contextMenu;
			format = sample.format;
			formatType = sample.formatType;
			layerColor = sample.layerColor;
			disabledBackColor = sample.disabledBackColor;
			disabledForeColor = sample.disabledForeColor;
			xpThemeSupport = sample.xpThemeSupport;
			// Assigning a delegate copies the sample's current handler list and replaces any
			// handlers already here. Handlers added to either object later do not reach the other.
			QueryXPThemeSupport = sample.QueryXPThemeSupport;
			Validating = sample.Validating;
			return true;
		}
		internal void RaiseClick(object sender, EventArgs e) {
			if(click != null) click(sender, e);
		}
		internal void RaiseValidating(object sender, CancelEventArgs e) {
			if(Validating != null) Validating(sender, e);
		}
		#endregion

		#region factory
		protected virtual void LoadImages() { }
		public BaseEditViewInfo CreateViewInfo() { return CreateViewInfoCore(); }
		public PainterBaseEdit CreatePainter() { return CreatePainterCore(); }
		public BaseEdit CreateEditor() { return CreateEditorCore(); }
		public RepositoryItem CreateRepositoryItem() { return CreateRepositoryItemCore(); }
		protected virtual BaseEditViewInfo CreateViewInfoCore() { return new BaseEditViewInfo(this); }
		protected virtual PainterBaseEdit CreatePainterCore() { return new PainterBaseEdit(); }
		protected virtual BaseEdit CreateEditorCore() { return new BaseEdit(this); }
		protected virtual RepositoryItem CreateRepositoryItemCore() { return new RepositoryItem(this); }
		#endregion
	}

	/// <summary>
	/// Style and borders that several editors take from one place.
	/// </summary>
	[ToolboxItem(false), DesignTimeVisible(false)]
	public class StyleController : Component {
		/// <summary>
		/// These setters raise no event. PersistentBaseEdit copies the values only when its
		/// StyleController property is set.
		/// </summary>
		ViewStyle style = new ViewStyle("ControlStyle", "BaseEdit");
		BorderStyles borderStyle = BorderStyles.Default;
		BorderStyles buttonBorderStyle = BorderStyles.Default;
		PopupBorderStyles popupBorderStyle = PopupBorderStyles.Default;
		public ViewStyle Style {
			get { return style; }
			set { style = value == null ? new ViewStyle("ControlStyle", "BaseEdit") : value; }
		}
		public BorderStyles BorderStyle { get { return borderStyle; } set { borderStyle = value; } }
		public BorderStyles ButtonBorderStyle { get { return buttonBorderStyle; } set { buttonBorderStyle = value; } }
		public PopupBorderStyles PopupBorderStyle { get { return popupBorderStyle; } set { popupBorderStyle = value; } }
	}
}
