using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DorleMex.Utils;
using DorleMex.XtraEditors.Controls;
using DorleMex.XtraEditors.Painters;
using DorleMex.XtraEditors.Persistent;
using DorleMex.XtraEditors.ViewInfo;

namespace DorleMex.XtraEditors {
	/// <summary>
	/// Base of every editor: a control that holds EditValue, keeps its settings in Properties
	/// (shared with grid columns and bar items when it is made from one) and paints itself
	/// through the view info and the painter those settings make. Each change of value, setting,
	/// focus or mouse state runs RefreshViewInfo, which lays the editor out again and repaints
	/// what changed.
	/// </summary>
	[ToolboxItem(false), DefaultEvent("EditValueChanged"), DefaultProperty("EditValue")]
	public class BaseEdit : Control, ISupportInitialize {
		static Graphics measureGraphics;
		PersistentBaseEdit properties;
		PainterBaseEdit painter;
		IPopupServiceControl serviceObject;
		InplaceType inplaceType = InplaceType.Standalone;
		protected object editValue;
		protected BaseEditViewInfo viewInfo;
		/// <summary>
		/// Keys the editor handles itself instead of leaving them to the form (Tab, arrows...).
		/// </summary>
		protected Hashtable neededKeys;
		protected int mouseClicks;
		/// <summary>
		/// Set for editors drawn inside a host that forwards the mouse (grid cells).
		/// </summary>
		protected bool defectiveMouse;
		protected bool noMouseCapture;
		protected int beginInitCount;
		bool isModified;
		object oldEditValue;
		MouseButtons mouseButtons = MouseButtons.None;
		Point mousePoint = new Point(-10000, -10000);
		DateTime lastClickTime = DateTime.MinValue;

		public event EventHandler EditValueChanged;
		public event EventHandler ValueChanged;
		public event ChangingEventHandler EditValueChanging;
		public event ChangingEventHandler ValueChanging;

		public BaseEdit() : this(null) { }
		public BaseEdit(PersistentBaseEdit p) {
			SetStyle(ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint | ControlStyles.DoubleBuffer |
				ControlStyles.ResizeRedraw | ControlStyles.Selectable, true);
			neededKeys = new Hashtable();
			if(p == null) {
				CreateProperties();
				SetupDefaultProperties();
			}
			else PropertiesCore = p;
			InitializeComponent();
			CheckAutoHeight();
			RefreshViewInfo(true);
		}
		protected override Size DefaultSize { get { return new Size(100, 20); } }
		protected virtual void CreateProperties() {
			PropertiesCore = new PersistentBaseEdit();
		}
		/// <summary>
		/// Settings an editor made in code starts with, different from the designer defaults.
		/// </summary>
		protected virtual void SetupDefaultProperties() { }
		/// <summary>
		/// Builds the view info and the painter of the settings; the subclasses add their parts.
		/// </summary>
		protected virtual void InitializeComponent() {
			viewInfo = Properties.CreateViewInfo();
			painter = Properties.CreatePainter();
			isModified = false;
		}

		#region Properties
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		protected PersistentBaseEdit PropertiesCore {
			get { return properties; }
			set {
				if(properties == value) return;
				if(properties != null) properties.MessageCenter.Changed -= new PropertiesChangedEventHandler(OnPropertiesChanged);
				properties = value;
				if(properties != null) properties.MessageCenter.Changed += new PropertiesChangedEventHandler(OnPropertiesChanged);
				if(viewInfo != null && properties != null) {
					viewInfo = properties.CreateViewInfo();
					painter = properties.CreatePainter();
					CheckAutoHeight();
					RefreshViewInfo(true);
				}
			}
		}
		[Category("Appearance"), TypeConverter(typeof(ExpandableObjectConverter)), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public PersistentBaseEdit Properties {
			get { return PropertiesCore; }
			set { if(value != null) PropertiesCore = value; }
		}
		void OnPropertiesChanged(object sender, PropertiesChangedEventArgs e) {
			PropertiesChanged(sender, e);
		}
		/// <summary>
		/// A change of settings: the height is fitted again when it may depend on it, and the
		/// editor is laid out and repainted.
		/// </summary>
		protected virtual void PropertiesChanged(object sender, PropertiesChangedEventArgs e) {
			if(viewInfo == null) return;
			if(e.IsExists("OnResize")) OnResize(EventArgs.Empty);
			if(e.IsExists("AutoHeight") || e.IsExists("Style") || e.IsExists("BorderStyle") || e.IsExists("EndUpdate") || e.IsExists("CheckStyle"))
				CheckAutoHeight();
			RefreshViewInfo(true);
		}
		#endregion

		#region EditValue
		[Bindable(true), Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public object EditValue {
			get { return EditValueCore; }
			set { EditValueCore = value; }
		}
		/// <summary>
		/// A new value goes to the ValueChanging handlers first; one that cancels keeps the old
		/// value, one that sets NewValue changes what is stored.
		/// </summary>
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual object EditValueCore {
			get { return editValue; }
			set {
				if(object.Equals(editValue, value)) return;
				ChangingEventArgs e = new ChangingEventArgs(value);
				RaiseValueChanging(e);
				if(e.Cancel) return;
				editValue = e.NewValue;
				RaiseValueChanged();
			}
		}
		protected void RaiseValueChanging(ChangingEventArgs e) {
			OnValueChanging(e);
			if(e.Cancel) return;
			if(EditValueChanging != null) EditValueChanging(this, e);
			if(!e.Cancel && ValueChanging != null) ValueChanging(this, e);
		}
		protected void RaiseValueChanged() {
			if(ContainsFocus) isModified = true;
			OnValueChanged();
			if(EditValueChanged != null) EditValueChanged(this, EventArgs.Empty);
			if(ValueChanged != null) ValueChanged(this, EventArgs.Empty);
		}
		protected virtual void OnValueChanging(ChangingEventArgs e) { }
		protected virtual void OnValueChanged() {
			RefreshViewInfo(false);
		}
		protected virtual void SyncEditValueToViewInfo() {
			viewInfo.EditValue = EditValue;
		}
		/// <summary>
		/// The value a typed text stands for; plain editors keep the text.
		/// </summary>
		protected virtual object ConvertDisplayTextToEditValue(string displayText) {
			return displayText;
		}
		protected virtual string GetDisplayText() {
			return Properties == null ? "" : Properties.GetDisplayText(EditValue);
		}
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public override string Text {
			get { return Properties == null ? base.Text : GetDisplayText(); }
			set {
				if(Properties == null) {
					base.Text = value;
					return;
				}
				EditValueCore = ConvertDisplayTextToEditValue(value);
			}
		}
		/// <summary>
		/// The value as it was when the editor was entered or last validated.
		/// </summary>
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public object OldEditValue { get { return oldEditValue; } }
		/// <summary>
		/// Set when the value changes while the editor has the focus.
		/// </summary>
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool IsModified {
			get { return isModified; }
			set { isModified = value; }
		}
		/// <summary>
		/// Runs the validation of the editor as leaving it would; false when a handler cancelled.
		/// </summary>
		public bool DoValidate() {
			CancelEventArgs e = new CancelEventArgs();
			OnValidating(e);
			if(e.Cancel) return false;
			OnValidated(EventArgs.Empty);
			return true;
		}
		protected override void OnValidating(CancelEventArgs e) {
			base.OnValidating(e);
			if(!e.Cancel && Properties != null) Properties.RaiseValidating(this, e);
		}
		protected override void OnValidated(EventArgs e) {
			base.OnValidated(e);
			oldEditValue = EditValue;
		}
		#endregion

		#region state
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public InplaceType InplaceType {
			get { return inplaceType; }
			set { inplaceType = value; }
		}
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public IPopupServiceControl ServiceObject {
			get { return serviceObject; }
			set { serviceObject = value; }
		}
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual bool IsFocused { get { return ContainsFocus; } }
		/// <summary>
		/// Whether the editor has to hold the focus to be edited.
		/// </summary>
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual bool IsNeedFocus { get { return true; } }
		[Browsable(false)]
		public BindingManagerBase BindingManager {
			get { return DataBindings.Count > 0 ? DataBindings[0].BindingManagerBase : null; }
		}
		public virtual void Reset() { }
		public virtual void SelectAll() { }
		#endregion

		#region view info
		/// <summary>
		/// Copies the state of the editor into the view info before it is laid out.
		/// </summary>
		protected virtual void SetupViewInfo() {
			viewInfo.Enabled = Enabled && Properties.Enabled;
			viewInfo.Focused = IsFocused;
			viewInfo.DrawFocusRect = true;
		}
		protected void RefreshViewInfo() { RefreshViewInfo(false); }
		/// <summary>
		/// Lays the editor out again; with always the whole editor is repainted, otherwise only
		/// what changed.
		/// </summary>
		protected void RefreshViewInfo(bool always) {
			if(viewInfo == null || Properties == null) return;
			BaseEditViewInfo old = null;
			if(!always) {
				old = Properties.CreateViewInfo();
				if(old.GetType() == viewInfo.GetType()) old.Assign(viewInfo);
				else old = null;
			}
			viewInfo.Update(Properties);
			SyncEditValueToViewInfo();
			SetupViewInfo();
			viewInfo.Calc(mouseButtons, mousePoint, ClientRectangle);
			if(old == null || !WasCalculated(old)) {
				Invalidate();
				return;
			}
			Region region = new Region();
			region.MakeEmpty();
			viewInfo.UpdateRegion = region;
			if(!viewInfo.Compare(old)) Invalidate(region);
			viewInfo.UpdateRegion = null;
		}
		static bool WasCalculated(BaseEditViewInfo vi) { return !vi.Bounds.IsEmpty; }
		/// <summary>
		/// Tells the view info of a drop-down editor where its open popup lies, in client
		/// coordinates; a closed popup has no place.
		/// </summary>
		protected virtual void RecalcPopupRect() {
			PopupViewInfo pvi = viewInfo as PopupViewInfo;
			if(pvi == null) return;
			IPopupControl pc = this as IPopupControl;
			Control popup = pc == null ? null : pc.PopupWindow;
			PopupBaseControl pbc = popup as PopupBaseControl;
			bool open = popup != null && (pbc == null ? popup.Visible : pbc.IsVisible);
			pvi.PopupRect = open ? RectangleToClient(popup.Bounds) : Rectangle.Empty;
		}
		/// <summary>
		/// Whether the height follows the font and the border.
		/// </summary>
		protected virtual bool CheckResize() {
			return Properties != null && Properties.AutoHeight && InplaceType == InplaceType.Standalone;
		}
		void CheckAutoHeight() {
			if(viewInfo != null && CheckResize()) SetBoundsCore(Left, Top, Width, Height, BoundsSpecified.Height);
		}
		int CalcAutoHeight() {
			if(measureGraphics == null) measureGraphics = Graphics.FromImage(new Bitmap(1, 1));
			lock(measureGraphics) {
				viewInfo.Update(Properties);
				SyncEditValueToViewInfo();
				return viewInfo.CalcMinHeight(measureGraphics);
			}
		}
		protected override void SetBoundsCore(int x, int y, int width, int height, BoundsSpecified specified) {
			// Only on the editor's own thread: Mono lays out a form again from the finalizer thread
			// when a message box it owned is finalized, and the fonts may be gone by then.
			if(viewInfo != null && CheckResize() && !InvokeRequired) {
				int h = CalcAutoHeight();
				if(h > 0) height = h;
			}
			base.SetBoundsCore(x, y, width, height, specified);
		}
		protected override void OnResize(EventArgs e) {
			base.OnResize(e);
			RefreshViewInfo(true);
		}
		protected override void OnPaint(PaintEventArgs e) {
			if(viewInfo == null || painter == null) {
				base.OnPaint(e);
				return;
			}
			painter.Paint(e.Graphics, viewInfo);
		}
		protected override void OnPaintBackground(PaintEventArgs e) {
			if(viewInfo == null) base.OnPaintBackground(e);
		}
		protected override void OnEnabledChanged(EventArgs e) {
			base.OnEnabledChanged(e);
			RefreshViewInfo(true);
		}
		#endregion

		#region focus, mouse and keys
		protected override void OnEnter(EventArgs e) {
			oldEditValue = EditValue;
			base.OnEnter(e);
		}
		protected override void OnGotFocus(EventArgs e) {
			base.OnGotFocus(e);
			RefreshViewInfo(false);
		}
		protected override void OnLostFocus(EventArgs e) {
			base.OnLostFocus(e);
			RefreshViewInfo(false);
		}
		/// <summary>
		/// Called on every left press with the number of presses in a row (2 for a double click);
		/// the drop-down editors open from here.
		/// </summary>
		protected virtual void Clicks(MouseEventArgs e) { }
		protected override void OnMouseDown(MouseEventArgs e) {
			mouseButtons = e.Button;
			mousePoint = new Point(e.X, e.Y);
			if(!noMouseCapture && Properties.AllowFocused && CanFocus && !ContainsFocus) Focus();
			base.OnMouseDown(e);
			if(e.Button == MouseButtons.Left) {
				DateTime now = DateTime.Now;
				if(mouseClicks > 0 && e.Clicks < 2 && (now - lastClickTime).TotalMilliseconds <= SystemInformation.DoubleClickTime) mouseClicks++;
				else mouseClicks = Math.Max(1, e.Clicks);
				lastClickTime = now;
			}
			RefreshViewInfo(false);
			if(e.Button == MouseButtons.Left) Clicks(new MouseEventArgs(e.Button, mouseClicks, e.X, e.Y, e.Delta));
		}
		protected override void OnMouseUp(MouseEventArgs e) {
			mouseButtons = MouseButtons.None;
			mousePoint = new Point(e.X, e.Y);
			RefreshViewInfo(false);
			base.OnMouseUp(e);
		}
		protected override void OnMouseMove(MouseEventArgs e) {
			mousePoint = new Point(e.X, e.Y);
			mouseButtons = e.Button;
			if(Properties.IsRequiredUpdateOnMouseMove) RefreshViewInfo(false);
			base.OnMouseMove(e);
		}
		protected override void OnMouseEnter(EventArgs e) {
			base.OnMouseEnter(e);
			mousePoint = PointToClient(Control.MousePosition);
			RefreshViewInfo(false);
		}
		protected override void OnMouseLeave(EventArgs e) {
			base.OnMouseLeave(e);
			mousePoint = new Point(-10000, -10000);
			RefreshViewInfo(false);
		}
		protected override void OnClick(EventArgs e) {
			base.OnClick(e);
			if(Properties != null) Properties.RaiseClick(this, e);
		}
		/// <summary>
		/// Whether the editor handles the key itself.
		/// </summary>
		public virtual bool IsNeededKey(KeyEventArgs e) {
			if(neededKeys != null && (neededKeys.ContainsKey(e.KeyData) || neededKeys.ContainsKey(e.KeyCode))) return true;
			return Properties != null && Properties.IsNeededKey(e);
		}
		protected override bool IsInputKey(Keys keyData) {
			if(IsNeededKey(new KeyEventArgs(keyData))) return true;
			return base.IsInputKey(keyData);
		}
		/// <summary>
		/// A character sent by a host (a grid cell that starts editing on a key press).
		/// </summary>
		public virtual void SendKey(KeyPressEventArgs e) {
			OnKeyPress(e);
		}
		#endregion

		#region ISupportInitialize
		public void BeginInit() {
			beginInitCount++;
			BeginInitCore();
		}
		public void EndInit() {
			if(beginInitCount == 0) return;
			EndInitCore();
			beginInitCount--;
			if(beginInitCount == 0) {
				CheckAutoHeight();
				RefreshViewInfo(true);
			}
		}
		protected virtual void BeginInitCore() { }
		protected virtual void EndInitCore() { }
		#endregion

		protected override void Dispose(bool disposing) {
			if(disposing && properties != null) properties.MessageCenter.Changed -= new PropertiesChangedEventHandler(OnPropertiesChanged);
			base.Dispose(disposing);
		}
	}

	/// <summary>
	/// Form of the suite.
	/// </summary>
	public class XtraForm : Form {
		public XtraForm() { }
	}
}
