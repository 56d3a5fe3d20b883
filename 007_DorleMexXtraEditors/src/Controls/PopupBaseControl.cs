/*
 * A borderless top-level form that serves as the dropdown popup of a PopupBase editor. The
 * constructor stores the editor and its service object, then runs InitializeComponent, which sets
 * up the form and parks it off-screen. When no active service object is present, it also hooks the
 * owner form's events. Showing and hiding only move the form below the editor or away to
 * (-1000,-1000) and track isVisible; moving and resizing keep the shadows in step. Closing goes
 * through RaiseCloseUp, which stores the result when applying and raises CloseUp between
 * BeginUpdate and EndUpdate. An active service object can take over WndProc and SetVisibleCore.
 */
#region Using directives

using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;

using DorleMex.Utils;
using DorleMex.XtraEditors.ViewInfo;
using DorleMex.Utils.Win;
using P=DorleMex.XtraEditors.Persistent;

#endregion

namespace DorleMex.XtraEditors.Controls {
	[DesignTimeVisible(false), ToolboxItem(false)]
	#region PopupBaseControl
	public class PopupBaseControl : System.Windows.Forms.Form {
		/// <summary>
		/// Hook called only when RaiseCloseUp is asked to apply.
		/// </summary>
		protected virtual void StoreResult() {}
		public event CloseUpEventHandler CloseUp { add { closeUp += value; } remove { closeUp -= value; } }
		event CloseUpEventHandler closeUp = null;
		/// <summary>
		/// Logical shown state; Form.Visible stays true while the popup is parked off-screen.
		/// </summary>
		public bool IsVisible { get { return isVisible;  } }

		protected virtual bool CanShowShadow { get { return editor.Properties.ShowPopupShadow; } }
		protected override void OnResize(EventArgs e) {
			base.OnResize(e);
			UpdateShadows();
		}
		protected override void OnMove(EventArgs e) {
			base.OnMove(e);
			UpdateShadows();
		}
		protected void DestroyShadows() {
			Shadow.DestroyShadows(shadows);
		}
		protected void UpdateShadows() {
			try {
				// A popup placed at X = -1000 counts as hidden; any exception from the shadow
				// helpers is swallowed.
				bool visible = Visible && !(Bounds.X == -1000);
				if(visible) Shadow.CreateShadows(shadows, Shadow.DefaultShadowSize, CanShowShadow, this, editor.RectangleToScreen(editor.ClientRectangle));
				else Shadow.HideShadows(shadows);
			} catch {}
		}
		protected virtual Rectangle DrawBorder(Graphics g) {
			// Without an editor no border is drawn and the whole client area is returned.
			if(Properties == null) return ClientRectangle;	
			Rectangle r;
			switch(Properties.PopupBorderStyle) {
				case PopupBorderStyles.Simple:
					ControlPaint.DrawBorder3D(g, ClientRectangle, Border3DStyle.Raised);
					break;
				case PopupBorderStyles.Sunken:
					ControlPaint.DrawBorder3D(g, ClientRectangle, Border3DStyle.Sunken);
					break;
				case PopupBorderStyles.Flat:
					ControlPaint.DrawBorder3D(g, ClientRectangle, Border3DStyle.Flat);
					break;
				case PopupBorderStyles.Fixed3D:
					r = ClientRectangle;
					ControlPaint.DrawBorder3D(g, r, Border3DStyle.Raised);
					// The inner sunken frame starts 2 px in, so Fixed3D takes 4 px, matching
					// BorderWidth.
					r.Inflate(-2, -2);
					ControlPaint.DrawBorder3D(g, r, Border3DStyle.Sunken);
					break;
				default:
					ControlPaint.DrawBorder3D(g, ClientRectangle, Border3DStyle.Flat);
					break; 
			}
			// Returns the client area inset by BorderWidth; a 200x200 Flat popup gives
			// (1,1,198,198).
			Rectangle res = ClientRectangle;
			res.Inflate(-BorderWidth, -BorderWidth);
			return res;
		}

		protected override void SetVisibleCore(bool newVisible) {
			// An active service object handles the change first; when it returns true the base is
			// skipped.
			if(serviceObject != null && !serviceObject.IsDummy && serviceObject.SetVisibleCore(this.Handle, newVisible)) return;
			base.SetVisibleCore(newVisible);
		}

		protected override void WndProc(ref System.Windows.Forms.Message m) {
			if(serviceObject != null && !serviceObject.IsDummy && serviceObject.WndProc(ref m)) return;
			base.WndProc(ref m);
		}

		/// <summary>
		/// Let the editor forward its key events to the popup's handlers.
		/// </summary>
		public virtual void RaiseKeyDown(KeyEventArgs e) {
			OnKeyDown(e);
		}

		public virtual void RaiseKeyUp(KeyEventArgs e) {
			OnKeyUp(e);
		}
		public virtual void RaiseKeyPress(KeyPressEventArgs e) {
			OnKeyPress(e);
		}
		protected override void OnPaint(PaintEventArgs e) {
			DrawBorder(e.Graphics);
		}
		protected override void OnPaintBackground(PaintEventArgs e) {
		}
		/// <summary>
		/// Pixel thickness of each border that DrawBorder paints.
		/// </summary>
		protected virtual int BorderWidth { 
			get { 
				if(Properties == null) return 0;
				switch(Properties.PopupBorderStyle) {
					case PopupBorderStyles.Simple:
					case PopupBorderStyles.Sunken:
						return 2;
					case PopupBorderStyles.Flat:
						return 1;
					case PopupBorderStyles.Fixed3D:
						return 4;
					default: return 0;
				}
			}
		}
		protected P.PersistentPopup Properties {
			get {
				if(editor != null) return editor.Properties;
				return null;
			}
		}

		/// <summary>
		/// Base is not called, so the MouseDown event is not raised; a click only returns focus to
		/// the editor.
		/// </summary>
		protected override void OnMouseDown(MouseEventArgs e) {
			RefreshParentsTitle();
		}

		bool isVisible = false;
		protected IPopupServiceControl serviceObject = null;
		PopupBase _editor = null;
		protected virtual PopupBase editor {
			get { return _editor; }
			set { _editor = value; }
		}

		protected virtual void FocusEditor() {
			// Focus is pulled back only when no active service object manages the popup.
			if(serviceObject == null || serviceObject.IsDummy) {
				if(editor != null && !editor.ContainsFocus) editor.Focus();
			}
		}

		/// <summary>
		/// Order: BeginUpdate, StoreResult when applying, refocus, CloseUp with a null value,
		/// EndUpdate, then the service object is told the popup closed.
		/// </summary>
		public virtual void RaiseCloseUp(bool apply) {
			Properties.BeginUpdate();
			if(apply)  this.StoreResult();
			if(ContainsFocus) RefreshParentsTitle();
			if(closeUp != null) closeUp(this, new CloseUpEventArgs(null, apply));
			Properties.EndUpdate();
			if(serviceObject != null) serviceObject.PopupClosed(_editor);
		}
		public virtual void HidePopup() {
			if(editor == null || !isVisible) return;
			// The form stays visible and is moved to the spot CalcLocation gives for (-1000,-1000)
			// instead.
			this.Location = ControlUtils.CalcLocation(new Point(-1000, -1000), new Point(-1000, -1000), Size);
			isVisible = false;
		}
		public virtual void ShowPopup() {
			if(editor == null || isVisible) return;
			// Top-left and bottom-left of the editor on screen: an editor at (100,300) that is 20
			// px high gives (100,300) and (100,320), from which CalcLocation places the popup.
			Point pt = editor.PointToScreen(Point.Empty);
			Point end = new Point(pt.X, pt.Y + editor.Height);
			Point loc = ControlUtils.CalcLocation(end, pt, Size);
			this.Location = loc;
			if(serviceObject != null) serviceObject.UpdateTopMost(Handle);
			isVisible = true;
		}
		Form bindForm = null;
		/// <summary>
		/// Unhooks the owner form handlers that InitializeComponent attached.
		/// </summary>
		protected override void Dispose(bool disposing) {
			if(disposing && editor != null) {
				HidePopup();
				if(bindForm != null) {
					bindForm.LostFocus -= new EventHandler(ParentDeactivate);
					bindForm.Deactivate -= new EventHandler(ParentDeactivate);
					bindForm.MouseDown -= new MouseEventHandler(ParentMouseDown);
					bindForm.Resize -= new EventHandler(ParentResize);
					bindForm.Move -= new EventHandler(ParentMove);
				}
				bindForm = null;
			}
			base.Dispose (disposing);
		}
		/// <summary>
		/// Only XtraControl children get the popup's font, colors, theme and border.
		/// </summary>
		public void SyncPopupControlsAppearance() {
			for(int i = 0; i < Controls.Count; i++) {
				Control control = Controls[i];
				XtraControl ctrl = control as XtraControl;
				if(ctrl == null) continue;
				ctrl.Font = this.Properties.Style.Font;
				ctrl.XPThemeSupport = Properties.XPThemeSupport;
				ctrl.BackColor = Properties.LayerColor;
				ctrl.ForeColor = Properties.Style.ForeColor;
				if(Properties.SyncButtonsBorderStyleWithPopupControls) {
					ctrl.Border = Properties.ButtonsBorderStyle;
				} else {
					ctrl.Border = Properties.PopupControlsBorderStyle;
				}
			}
		}
		/// <summary>
		/// Without an editor nothing is set up. isVisible is set true just before HidePopup so its
		/// guard passes and the form is moved off-screen before Visible is turned on. Owner-form
		/// events are hooked only when no active service object exists.
		/// </summary>
		protected virtual void InitializeComponent() {
			if(editor == null) return;
			this.viewInfo = new BaseEditViewInfo(Properties);
			viewInfo.Bounds = ClientRectangle;
			this.StartPosition = FormStartPosition.Manual;
			this.FormBorderStyle = FormBorderStyle.None;
			this.ShowInTaskbar = false;
			this.ControlBox = false;
			this.Size = new Size(200, 200);			
			Location = editor.PointToScreen(new Point(0, editor.Height));
			bindForm = null;
			if(serviceObject == null || serviceObject.IsDummy) {
				this.TopMost = true;
				bindForm = editor.FindForm();
			}
			TopLevel = true;
			if(bindForm != null) {
				bindForm.MouseDown += new MouseEventHandler(ParentMouseDown);
				bindForm.Resize += new EventHandler(ParentResize);
				bindForm.Move += new EventHandler(ParentMove);
				bindForm.Deactivate += new EventHandler(ParentDeactivate);
				bindForm.LostFocus += new EventHandler(ParentDeactivate);
			}
			isVisible = true;
			HidePopup();
			Visible = true;
		}

		protected virtual void RefreshParentsTitle() {
			FocusEditor();
		}
		/// <summary>
		/// Clicking, moving or resizing the owner form closes the popup without applying;
		/// deactivation only refocuses the editor.
		/// </summary>
		protected virtual void ParentMouseDown(object sender, MouseEventArgs e) {
			RaiseCloseUp(false);
		}
		protected virtual void ParentMove(object sender, EventArgs e) {
			RaiseCloseUp(false);
		}
		protected virtual void ParentResize(object sender, EventArgs e) {
			RaiseCloseUp(false);
		}
		protected virtual void ParentDeactivate(object sender, EventArgs e) {
			RefreshParentsTitle();
		}

		BaseEditViewInfo viewInfo = null;
		/// <summary>
		/// Shadow windows shared with the Shadow helpers, which create, hide and destroy them.
		/// </summary>
		protected ArrayList shadows = new ArrayList();
		#region Init
		/// <summary>
		/// Appearance sync runs after InitializeComponent so that it also covers child controls
		/// added there.
		/// </summary>
		public PopupBaseControl(PopupBase parentEditor) {
			editor = parentEditor;
			if(editor != null) serviceObject = editor.ServiceObject;
			else serviceObject = null;
			InitializeComponent();
			SyncPopupControlsAppearance();
		}
		#endregion
	}
	#endregion
}
