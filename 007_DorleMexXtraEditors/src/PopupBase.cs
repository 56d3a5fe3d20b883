/*
 * Serves as the base for drop-down editors: a ButtonEdit that creates a PopupBaseControl on
 * demand, shows and hides it, and forwards keys to it. Every open and close goes through
 * SwitchPopupActivityCore, which wraps OpenPopup or ClosePopup in a Properties
 * BeginUpdate/EndUpdate batch. OpenPopup and ClosePopup consult QueryPopUp/QueryCloseUp when
 * asked, turn AllowFocused off while open, register Enter and Escape as needed keys, and raise
 * CloseUp with the current EditValue. ProducePopup builds the popup through the virtual
 * CreatePopup on first open, and DestroyPopup disposes it on focus loss or disposal, optionally
 * remembering its size. One static HookPopupController serves as ServiceObject for all instances.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing.Design;
using DorleMex.Utils;
using DorleMex.Utils.Paint;
using DorleMex.XtraEditors.Controls;
using DorleMex.XtraEditors.ViewInfo;
using DorleMex.XtraEditors.Persistent;
using System.Security.Permissions;

namespace DorleMex.XtraEditors {
	[ToolboxItem(false)]
	public class PopupBase : DorleMex.XtraEditors.ButtonEdit, IPopupControl {
		/// <summary>
		/// This one controller instance is shared by every PopupBase and is assigned in each
		/// constructor.
		/// </summary>
		static IPopupServiceControl popupServiceControl = new HookPopupController();
		/// <summary>
		/// Initializes a new instance of the <see cref="T:PopupBase"></see> class.
		/// </summary>
		public PopupBase() : this(null) {
		}
		/// <summary>
		/// Holds the AllowFocused value from before the popup opened, so closing can restore it.
		/// </summary>
		bool oldAllowFocusedValue;
		protected bool savePopupSize;
		protected Size savedPopupSize;
		PopupBaseControl popup = null;
		/// <summary>
		/// Stays true while ProducePopup runs, so a focus change triggered during creation does not
		/// destroy the half-built popup.
		/// </summary>
		bool popupCreating = false;

		public PopupBase(PersistentPopup p) : base(p) { 
			ServiceObject = popupServiceControl;
		}

		void IPopupControl.ClosePopup() {
			SwitchPopupActivity(false);
		}

		bool IPopupControl.AllowMouseClick(Control control, Point mousePosition) {
			return false;
		}
		
		Control IPopupControl.PopupWindow { get { return popup; } }
		
		/// <summary>
		/// These events forward to Properties. If Properties is null at subscription time, the
		/// handler is dropped silently.
		/// </summary>
		public new event CancelEventHandler QueryCloseUp { add { if(Properties != null) Properties.QueryCloseUp += value; } remove { if(Properties != null) Properties.QueryCloseUp -= value; } }

		public new event CancelEventHandler QueryPopUp { add { if(Properties != null) Properties.QueryPopUp += value; } remove { if(Properties != null) Properties.QueryPopUp -= value; } }

		public new event CloseUpEventHandler CloseUp { add { if(Properties != null) Properties.CloseUp += value; } remove { if(Properties != null) Properties.CloseUp -= value; } }

		protected override void SetupViewInfo() {
			base.SetupViewInfo();
			RecalcPopupRect();
		}

		public bool DoCloseUp() {
			return SwitchPopupActivity(false);
		}

		public bool DoPopup() {
			return SwitchPopupActivity(true);
		}

		protected override void OnValidating(CancelEventArgs e) {
			base.OnValidating(e);
			if(!e.Cancel) SwitchPopupActivity(false);
		}

		protected override void OnVisibleChanged(EventArgs e) {
			if(!Visible) SwitchPopupActivity(false);
			base.OnVisibleChanged(e);
		}

		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public override bool IsFocused {
			get {
				return (Popup != null && Popup.IsVisible && Popup.ContainsFocus) || base.IsFocused;
			}
		}
		#region Properties
		[Browsable(true), Category("Appearance")]
		[TypeConverter(typeof(ExpandableObjectConverter))]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public new PersistentPopup Properties { 
			get { return base.Properties as PersistentPopup; } 
			set { base.Properties = value; } 
		}
		#endregion
		protected override void PropertiesChanged(object sender, PropertiesChangedEventArgs e) {
			if(Popup != null)	Popup.SyncPopupControlsAppearance();
			base.PropertiesChanged (sender, e);
		}
		protected virtual void RemoveNeededKeys() {
			if(neededKeys != null) {
				neededKeys.Remove(Keys.Enter);
				neededKeys.Remove(Keys.Escape);
			}
		}
		protected virtual void AddNeededKeys() {
			if(neededKeys != null) {
				neededKeys[Keys.Enter] = Keys.Enter;
				neededKeys[Keys.Escape] = Keys.Escape;
			}
		}
		
		void RaiseCloseUp(object val) {
			Properties.RaiseCloseUp(this, val);
		}

		/// <summary>
		/// Toggles the popup: it opens when no popup exists or the popup is hidden, and closes
		/// otherwise.
		/// </summary>
		bool SwitchPopupActivity() {
			return SwitchPopupActivity(Popup == null || !Popup.IsVisible);
		}
		
		protected virtual bool CanPopupOpen { get { return !Properties.ReadOnly; }}
		protected bool SwitchPopupActivity(bool mode) {
			return this.SwitchPopupActivityCore(mode);
		}


		#region Open/close popup
		protected bool OpenPopup(bool query) {
			bool isVisible = false;
			if(Popup == null || !Popup.IsVisible) {
				// The popup opens only if query is false or RaiseQueryPopUp returns false, so a
				// true result vetoes opening.
				if(!query || !Properties.RaiseQueryPopUp()) {
					if (Popup == null) ProducePopup();
					if(ServiceObject != null)
						ServiceObject.PopupShowing(this);
					viewInfo.AlwaysHotTrack = true;
					// AllowFocused is saved, then cleared for as long as the popup is open, and
					// ClosePopup restores it.
					oldAllowFocusedValue = Properties.AllowFocused;
					Properties.AllowFocused = false;
					AddNeededKeys();
					Popup.ShowPopup();
					RecalcPopupRect();
					// The result is the popup's real visibility after ShowPopup, not merely
					// whether showing was attempted.
					isVisible = Popup.IsVisible;
				}
			}
			return isVisible;
		}
		protected bool ClosePopup(bool query, bool ignoreVisible) {
			bool isVisible = false;
			if(Popup != null) {
				// ignoreVisible lets disposal paths run the full restore without checking
				// visibility first.
				if(Popup.IsVisible || ignoreVisible){
					if(!query || !Properties.RaiseQueryCloseUp()){
						Properties.AllowFocused = oldAllowFocusedValue;
						RemoveNeededKeys();
						Popup.HidePopup();
						viewInfo.AlwaysHotTrack = false;
						RecalcPopupRect();
						// CloseUp fires after the popup is hidden and carries the current
						// EditValue.
						RaiseCloseUp(EditValue);
						// A false result means the popup closed, and true means it is still
						// visible.
						isVisible = Popup.IsVisible;
					}
				}
			}
			return isVisible;
		}
		#endregion
		protected virtual bool SwitchPopupActivityCore(bool mode) {
			bool result = false;
			// Read-only blocks opening only; closing is always allowed.
			if(mode && !CanPopupOpen) return false;
			Properties.BeginUpdate();
			if(!mode) {
				result = ClosePopup(true, false);
			}
			else {
				result = OpenPopup(true);
			}
			// blockEditorTextChangedEvent stays set while EndUpdate and any refresh run, then is
			// cleared. Callers receive the result computed before the batch ended.
			this.blockEditorTextChangedEvent = true;
			Properties.EndUpdate();
			if(Properties.MessageCenter.MessagesCount > 0) RefreshViewInfo(true);
			this.blockEditorTextChangedEvent = false;
			return result;
		}
		
		void OnButtonPressed(object sender, ButtonPressedEventArgs e) {
			// Only the configured action button toggles the popup; other buttons are ignored here.
			if(e.Button == Properties.ActionButtonIndex)
				SwitchPopupActivity();
		}
		
		public override bool IsNeededKey(KeyEventArgs e) {
			// Alt+Up, Alt+Down and CloseUpKey are claimed as needed keys so they reach OnKeyDown
			// instead of dialog navigation.
			if(base.IsNeededKey (e) || e.KeyCode == Properties.CloseUpKey || (((e.KeyCode == Keys.Down || e.KeyCode == Keys.Up) && e.Alt))) return true;
			return false;
		}

		/// <summary>
		/// Registers CloseUpKey as a needed key, resets popup bookkeeping, and subscribes
		/// OnButtonPressed so the action button can toggle the popup.
		/// </summary>
		protected override void InitializeComponent() {
			base.InitializeComponent ();
			if(neededKeys != null) neededKeys[Properties.CloseUpKey] = Properties.CloseUpKey;
			popupCreating = false;
			popup = null;
			this.oldAllowFocusedValue = Properties.AllowFocused;
			savePopupSize = false;
			savedPopupSize = Size.Empty;
			Properties.buttonPressed += new ButtonPressedEventHandler(OnButtonPressed);
		}

		protected override void Clicks(MouseEventArgs e) {
			ObjectType type = (viewInfo as ButtonEditViewInfo).HitTestInfo(e.X, e.Y);
			// The popup toggles only when the click count equals Properties.ShowDropDown and the
			// hit is a drop-down or plus button. Anything else falls through to base handling.
			if(e.Clicks == (int)Properties.ShowDropDown && !defectiveMouse)
				if(type == ObjectType.ButtonDropDown || type == ObjectType.ButtonPlus) {
					SwitchPopupActivity();
					return;
				}
			base.Clicks (e);
		}

		protected void OnPopupDisposed(object sender, EventArgs e) {
			// Handlers are removed first. The close then bypasses the query handlers, because the
			// popup is already being disposed.
			Popup.CloseUp -= new CloseUpEventHandler(OnPopupCloseUp);
			Popup.Resize -= new EventHandler(popupResize);
			Popup.Disposed -= new EventHandler(OnPopupDisposed);
			if(Popup.IsVisible) {
				ClosePopup(false, true);
			}
			Popup = null;		
		}

		protected virtual void CreatePopup() {
			Popup = new PopupBaseControl(this);
		}

		protected override void CreateProperties() {
			Properties = new PersistentPopup();
		}

		/// <summary>
		/// Gets a value indicating whether a popup window is open.
		/// </summary>
		public bool IsPopupOpen { get { return Popup != null && Popup.IsVisible; } }

		protected PopupBaseControl Popup {
			get { return popup; }
			set {
				popup = value;
			}
		}

		protected virtual bool ProducePopup() {
			if(Popup == null) {
				popupCreating = true;
				CreatePopup();
				// A saved size is reused only when saving is enabled and a size was recorded;
				// otherwise the popup width matches the editor.
				if(savePopupSize && !savedPopupSize.IsEmpty) Popup.Size = savedPopupSize;
				else
					Popup.Width = Width;
				Popup.Disposed += new EventHandler(OnPopupDisposed);
				Popup.CloseUp += new CloseUpEventHandler(OnPopupCloseUp);
				Popup.Resize += new EventHandler(popupResize);
				// Without a real popup service, the editor takes focus itself.
				if(ServiceObject == null || ServiceObject.IsDummy) Focus();
				popupCreating = false;
				return true;
			}
			return false;
		}
		protected override void Dispose(bool disposing) {
			if(disposing) DestroyPopup(true);
			base.Dispose (disposing);
		}
		
		void popupResize(object sender, EventArgs e) {
			RecalcPopupRect();
		}
		
		protected virtual bool DestroyPopup(bool ignoreFocusState) {
			// The popup is destroyed only when the editor does not contain focus. With
			// ignoreFocusState false, the popup must not hold focus either. Dispose passes true.
			if(!ContainsFocus && Popup != null && (ignoreFocusState || !Popup.ContainsFocus)) {
				if(savePopupSize)
					savedPopupSize = Popup.Size;
				if(Popup.IsVisible) {
					ClosePopup(false, true);
					Popup.Visible = false;
				}
				Popup.Dispose();
				Popup = null;
				return true;
			}
			return false;
		}
		
		/// <summary>
		/// The popup's own CloseUp is routed back through the normal close path, so query handlers
		/// and the AllowFocused restore still run.
		/// </summary>
		protected virtual void OnPopupCloseUp(object sender, CloseUpEventArgs e) {
			SwitchPopupActivity(false);
		}

		protected override void OnResize(EventArgs e) {
			base.OnResize(e);			
			ResizePopup();
		}
		
		protected virtual void ResizePopup() {
			// The popup width follows the editor on every resize, including when a saved size was
			// applied.
			if(Popup != null)
				Popup.Width = Width;
		}

		protected override void OnGotFocus(EventArgs e) {
			base.OnGotFocus(e);
		}
		protected override void OnLostFocus(EventArgs e) {
			// While a popup is being created, the whole lost-focus handling is skipped, including
			// the base call.
			if(!popupCreating) {
				DestroyPopup(false);
				base.OnLostFocus(e);
			}
		}
		protected virtual bool AlwaysSendKeysToPopup { get { return false; } }

		/// <summary>
		/// The type code selects KeyDown (0), KeyUp (1) or KeyPress (2). The method returns true
		/// when the key was forwarded to a visible popup, or to any popup when
		/// AlwaysSendKeysToPopup is set.
		/// </summary>
		protected virtual bool SendKeyToPopup(int type, KeyEventArgs e1, KeyPressEventArgs e2) {
			if(Popup != null && (Popup.IsVisible || AlwaysSendKeysToPopup)) { 
				switch(type) {
					case 0: Popup.RaiseKeyDown(e1); break;
					case 1: Popup.RaiseKeyUp(e1); break;
					case 2: Popup.RaiseKeyPress(e2); break;
				}
				return true;
			}
			return false;
		}

		protected override void OnKeyUp(KeyEventArgs e) {
			base.OnKeyUp (e);
			if(!e.Handled){
				SendKeyToPopup(1, e, null);
			}
		}
		
		protected override void OnKeyPress(KeyPressEventArgs e) {
			base.OnKeyPress (e);
			if(!e.Handled){
				SendKeyToPopup(2, null, e);
			}
		}
		
		protected override void OnKeyDown(KeyEventArgs e) {
			base.OnKeyDown(e);
			if(!e.Handled){
				// Because && binds tighter than ||, the popup toggles on Alt+Up, Alt+Down, or
				// CloseUpKey with no modifiers. Any other unhandled key is forwarded to the popup.
				if(((e.KeyCode == Keys.Down || e.KeyCode == Keys.Up) && e.Alt) || e.KeyCode == Properties.CloseUpKey && !e.Alt && !e.Control && !e.Shift) {
					SwitchPopupActivity();
					e.Handled = true;
				} else SendKeyToPopup(0, e, null);
			}
		}
		/// <summary>
		/// Escape is sent through OnKeyDown, which forwards it to the popup, or toggles the popup
		/// when Escape is itself the CloseUpKey.
		/// </summary>
		protected override void EditorKeyDown(object sender, KeyEventArgs e) {
			// Escape on an open popup closes the popup only: the current binding edit stays.
			if(e.KeyCode == Keys.Escape && IsPopupOpen) OnKeyDown(e);
			else base.EditorKeyDown(sender, e);
		}
	}
}
