/*
 * Holds the settings of a text editor and of its button, popup and blob editor descendants, each
 * class layering its own fields on the one below. Each InitializeComponent calls the base first,
 * then resets its own defaults and overwrites ClassNameCore, so the most derived class sets the
 * final name. AssignCore copies from a sample only after the base copy succeeds. Most property
 * setters do nothing when the value is unchanged; otherwise they report the property name through
 * MessageCenter.RaiseChanged. Edits to the button collection arrive in ButtonsChanged and are
 * re-raised as "Buttons.<name>" messages.
 */
namespace DorleMex.XtraEditors.Persistent {
	using System;
	using System.Windows.Forms;
	using System.ComponentModel;
	using DorleMex.XtraEditors.ViewInfo;
	using DorleMex.XtraEditors.Drawing;
	using DorleMex.XtraEditors.Repository;
	using DorleMex.Utils;
	using DorleMex.XtraEditors;
	using DorleMex.XtraEditors.Controls;
	using DorleMex.XtraEditors.Painters;

	// persistent
	[ToolboxItem(false), DesignTimeVisible(false)]
	public class PersistentTextEdit : PersistentBaseEdit {
		/// <summary>
		/// Set to true before base.InitializeComponent runs; it decides whether MaskData edits are
		/// reported as changes.
		/// </summary>
		protected bool useMaskBox;
		/// <summary>
		/// While true, every assignment to TextEditStyle is ignored, including the one in
		/// AssignCore. It is a plain public field, so AssignCore does not copy it.
		/// </summary>
		public bool LockTextEditStyle = false;
		private bool hideSelection;
		protected TextEditStyles textEditStyle;
		protected CharacterCasing characterCasing;
		protected int maxLength;
		protected char passwordChar;
		protected MaskData maskData;
		public PersistentTextEdit() {
		}
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool UseMaskBox { get {	return useMaskBox; } }
		/// <summary>
		/// Internal alias that adds or removes handlers on ChangedCore.
		/// </summary>
		internal event DorleMex.XtraEditors.Controls.PropertiesChangedEventHandler iChanged {
			add { ChangedCore += value; }
			remove { ChangedCore -= value; }
		}
		/// <summary>
		/// Internal alias that adds or removes handlers on the click event.
		/// </summary>
		internal event EventHandler iClick {
			add { click += value; }
			remove { click -= value; }
		}
		[DefaultValue(TextEditStyles.Standard)]
		public virtual TextEditStyles TextEditStyle {
			get {	return textEditStyle; }
			set {
				// The lock is checked before the equality test, so a locked instance neither
				// changes nor raises a change.
				if(LockTextEditStyle) return;
				if(textEditStyle == value) return;
				textEditStyle = value;
				MessageCenter.RaiseChanged(this, "TextEditStyle");
			}
		}
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public virtual MaskData MaskData { get { return maskData;} }
		[DefaultValue(true)]
		public virtual bool HideSelection {
			get { return hideSelection; }
			set {
				if(value == hideSelection) return;
				hideSelection = value;
				MessageCenter.RaiseChanged(this, "HideSelection");
			}
		}
		[DefaultValue(CharacterCasing.Normal)]
		public CharacterCasing CharacterCasing {
			get { return characterCasing; }
			set {
				if(characterCasing == value) return;
				characterCasing = value;
				MessageCenter.RaiseChanged(this, "CharacterCasing");
			}
		}
		[DefaultValue(0)]
		public int MaxLength {
			get { return maxLength; }
			set {
				if(maxLength == value) return;
				maxLength = value;
				MessageCenter.RaiseChanged(this, "MaxLength");
			}
		}
		/// <summary>
		/// PasswordChar is persisted only when it differs from '\0', the value InitializeComponent
		/// assigns.
		/// </summary>
		internal bool ShouldSerializePasswordChar() { return PasswordChar != '\0'; }
		public char PasswordChar {
			get { return passwordChar; }
			set {
				if(passwordChar == value) return;
				passwordChar = value;
				MessageCenter.RaiseChanged(this, "PasswordChar");
			}
		}
		/// <summary>
		/// Attached to maskData.AfterChange in InitializeComponent. When useMaskBox is false, mask
		/// edits are not reported.
		/// </summary>
		protected void maskDataChanged(object sender, ChangeEventArgs e){
			if(useMaskBox) MessageCenter.RaiseChanged(this, "MaskData");
		}
		/// <summary>
		/// Derived classes call this first and then overwrite ClassNameCore. For example, a
		/// PersistentButtonEdit ends up named "ButtonEdit", not "TextEdit". The maskData object is
		/// created here, so MaskData is null until this has run.
		/// </summary>
		protected override void InitializeComponent() {
			useMaskBox = true;
			base.InitializeComponent();
			textEditStyle = TextEditStyles.Standard;
			hideSelection = true;
			passwordChar = '\0';
			maxLength = 0;
			characterCasing = CharacterCasing.Normal;
			readOnly = false;
			maskData= new MaskData();
			maskData.AfterChange +=new ChangeEventHandler(maskDataChanged);
			ClassNameCore = "TextEdit";
		}
		/// <summary>
		/// TextEditStyle goes through its setter, so it honours LockTextEditStyle and may raise a
		/// change. The other values are written straight to fields with no notification. maskData
		/// is filled in place rather than replaced, so the AfterChange handler stays attached. A
		/// sample of another type gets only the base copy and still returns true.
		/// </summary>
		protected override bool AssignCore(PersistentBaseEdit sample) {
			if(!base.AssignCore(sample)) return false;
			PersistentTextEdit pde = sample as PersistentTextEdit;
			if(pde != null) {
				TextEditStyle = pde.TextEditStyle;
				hideSelection = pde.hideSelection;
				characterCasing = pde.characterCasing;
				maxLength = pde.maxLength;
				passwordChar = pde.passwordChar;
				maskData.Assign(pde.maskData);
			}
			return true;
		}
		/// <summary>
		/// The factory overrides tie this settings class to its matching view info, editor, painter
		/// and repository item.
		/// </summary>
		protected override BaseEditViewInfo CreateViewInfoCore() { return new TextEditViewInfo(this); }
		protected override BaseEdit CreateEditorCore() { return new DorleMex.XtraEditors.TextEdit(this); }
		protected override PainterBaseEdit CreatePainterCore() { return new PainterTextEdit(); }
		protected override RepositoryItem CreateRepositoryItemCore() {
			return new RepositoryItemTextEdit(this);
		}
	}

	[ToolboxItem(false), DesignTimeVisible(false)]
	public class PersistentButtonEdit : PersistentTextEdit {
		/// <summary>
		/// Each button event comes as an internal and public pair. The Raise methods fire the
		/// internal one first and pass the same argument object to both.
		/// </summary>
		internal event ButtonClickEventHandler buttonReleased;
		[Browsable(false)]
		public event ButtonClickEventHandler	ButtonReleased;
		internal event ButtonClickEventHandler buttonClick;
		[Browsable(false)]
		public event ButtonClickEventHandler ButtonClick;
		internal event ButtonPressedEventHandler buttonPressed;
		[Browsable(false)]
		public event ButtonPressedEventHandler ButtonPressed;

		internal bool highLightSingleButton;
		/// <summary>
		/// Skips the base call entirely when Style or StyleController is null. Otherwise it takes
		/// the controller's button border through the ButtonsBorderStyle setter, which refreshes
		/// every button and raises a change.
		/// </summary>
		protected override void SyncStyleController() {
			if(Style == null || StyleController == null) return;
			base.SyncStyleController();
			ButtonsBorderStyle = StyleController.ButtonBorderStyle;
		}
		/// <summary>
		/// The three Raise methods build one argument object from the button index and coordinates,
		/// then invoke whichever of the two handlers are attached.
		/// </summary>
		internal void RaiseButtonReleased(object sender, int buttonIndex, int x, int y) {
			DorleMex.XtraEditors.Controls.ButtonClickEventArgs ee = new DorleMex.XtraEditors.Controls.ButtonClickEventArgs(buttonIndex, x, y);
			if(buttonReleased != null) buttonReleased(sender, ee);
			if(ButtonReleased != null) ButtonReleased(sender, ee);
		}
		internal void RaiseButtonClick(object sender, int buttonIndex, int x, int y) {
			DorleMex.XtraEditors.Controls.ButtonClickEventArgs ee = new DorleMex.XtraEditors.Controls.ButtonClickEventArgs(buttonIndex, x, y);
			if(buttonClick != null) buttonClick(sender, ee);
			if(ButtonClick != null) ButtonClick(sender, ee);
		}
		internal void RaiseButtonPressed(object sender, int buttonIndex, int x, int y) {
			DorleMex.XtraEditors.Controls.ButtonPressedEventArgs ee = new DorleMex.XtraEditors.Controls.ButtonPressedEventArgs(buttonIndex, x, y);
			if(buttonPressed != null) buttonPressed(sender, ee);
			if(ButtonPressed != null) ButtonPressed(sender, ee);
		}
		/// <summary>
		/// An empty or missing collection is not persisted.
		/// </summary>
		internal bool ShouldSerializeButtons() {
			if(Buttons == null || Buttons.Count == 0) return false;
			return true;
		}
		Buttons buttons = null;
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public Buttons Buttons {
			get { return buttons; }
			// The handler moves from the old collection to the new one. "Buttons" is raised even
			// when the value is null.
			set {
				if(buttons == value) return;
				if(buttons != null) {
					buttons.MessageCenter.Changed -= new  DorleMex.XtraEditors.Controls.PropertiesChangedEventHandler(ButtonsChanged);
				}
				buttons = value;
				if(buttons != null) {
					buttons.MessageCenter.Changed += new  DorleMex.XtraEditors.Controls.PropertiesChangedEventHandler(ButtonsChanged);
				}
				MessageCenter.RaiseChanged(this, "Buttons");
			}
		}
		[DefaultValue(BorderStyles.Default)]
		public override BorderStyles BorderStyle {
			get {
				return base.BorderStyle;
			}
			// Buttons follow the editor border only when ButtonsBorderStyle is Default. For
			// example, with HotFlat, changing BorderStyle leaves the buttons untouched.
			set {
				if(BorderStyle == value) return;
				base.BorderStyle = value;
				if(ButtonsBorderStyle == BorderStyles.Default) RefreshBordersStyles();
			}
		}
		/// <summary>
		/// The change is wrapped in BeginUpdates/EndUpdates. A Default setting resolves to the
		/// editor's BorderStyleTranslated; otherwise the Borders object is passed.
		/// </summary>
		protected virtual void SetButtonBorderStyle(EditorButton b) {
			if(b == null) return;
			b.BeginUpdates();
			if(buttonsBorderStyle.Value == BorderStyles.Default) b.SetRealBorderStyle(BorderStyleTranslated);
			else b.SetRealBorderStyle(buttonsBorderStyle);
			b.EndUpdates();
		}
		/// <summary>
		/// Out-of-range indexes are ignored.
		/// </summary>
		protected virtual void SetButtonBorderStyle(int index) {
			if(index >= 0 && index < Buttons.Count) SetButtonBorderStyle(Buttons[index]);
		}

		/// <summary>
		/// Reapplies the computed border to every button in the collection.
		/// </summary>
		private void RefreshBordersStyles() {
			for(int i = 0; i < Buttons.Count; i++) SetButtonBorderStyle(i);
		}
		/// <summary>
		/// A Borders wrapper created in InitializeComponent with HotFlat; the property reads and
		/// writes its Value.
		/// </summary>
		private Borders buttonsBorderStyle;
		[DefaultValue(BorderStyles.HotFlat)]
		public BorderStyles ButtonsBorderStyle {
			get { return buttonsBorderStyle.Value; }
			set { 
				if(buttonsBorderStyle.Value == value) return;
				buttonsBorderStyle.Value = value;
				RefreshBordersStyles();
				MessageCenter.RaiseChanged(this, "ButtonsBorderStyle"); 
			}
		}
		/// <summary>
		/// Handles each message in turn. An inserted button whose own border is Default receives
		/// the computed border and gets ButtonChanged attached; a removed button has it detached.
		/// Every message, even from a sender that is not a button, is re-raised with its original
		/// sender as "Buttons.&lt;name&gt;".
		/// </summary>
		protected virtual void ButtonsChanged(object sender, DorleMex.XtraEditors.Controls.PropertiesChangedEventArgs e) {
			for(int i = 0; i < e.Messages.Count; i++) {
				EditorButton b = e.Messages[i].Sender as EditorButton;
				if(b != null) {
					if(e.Messages[i].Name == "Insert") {
						if(b.BorderStyle == BorderStyles.Default) SetButtonBorderStyle(b);
						b.Changed +=new EventHandler(ButtonChanged);
					}
					if(e.Messages[i].Name == "Remove") {
						b.Changed -= new EventHandler(ButtonChanged);
					}
				}
				MessageCenter.RaiseChanged(e.Messages[i].Sender, "Buttons." + e.Messages[i].Name);
			}
		}
		/// <summary>
		/// Clears the collection first, so afterwards it holds exactly the one new button.
		/// </summary>
		protected EditorButton AddDefaultButton(ButtonPredefines style) {
			EditorButton newButton = new EditorButton();
			newButton.Kind = style;
			Buttons.Clear();
			Buttons.Add(newButton);
			return newButton;
		}
		/// <summary>
		/// Combo here; PersistentPopup overrides this with DropDown.
		/// </summary>
		public virtual EditorButton AddDefaultButton() { return AddDefaultButton(ButtonPredefines.Combo); }
		/// <summary>
		/// buttonsBorderStyle is created before AddDefaultButton, because handling an insert reads
		/// it in SetButtonBorderStyle. The collection is created and hooked only if none exists
		/// yet.
		/// </summary>
		protected override void InitializeComponent() {
			base.InitializeComponent();
			isRequiredUpdateOnMouseMove = true;
			highLightSingleButton = true;
			ClassNameCore = "ButtonEdit";
			buttonsBorderStyle = new Borders(BorderStyles.HotFlat);
			if(buttons == null) {
				buttons = new Buttons();
				buttons.MessageCenter.Changed +=new PropertiesChangedEventHandler(ButtonsChanged);
			}
			AddDefaultButton();
		}
		/// <summary>
		/// Buttons are copied into the existing collection, which keeps its ButtonsChanged
		/// subscription. The border goes through the setter, which refreshes all buttons. The
		/// public event delegates replace this instance's handlers; the internal events are not
		/// copied.
		/// </summary>
		protected override bool AssignCore(PersistentBaseEdit sample) {
			if(!base.AssignCore(sample)) return false;
			PersistentButtonEdit pdbe = sample as PersistentButtonEdit;
			if(pdbe != null) {
				buttons.Assign(pdbe.buttons);
				ButtonsBorderStyle = pdbe.ButtonsBorderStyle;
				ButtonReleased = pdbe.ButtonReleased;
				ButtonPressed = pdbe.ButtonPressed;
				ButtonClick = pdbe.ButtonClick;
			}
			return true;
		}
		/// <summary>
		/// Reports an edit to a single button, with the button as the sender.
		/// </summary>
		protected virtual void ButtonChanged(object sender, EventArgs e) {
			MessageCenter.RaiseChanged(sender, "Button");
		}
		protected override BaseEdit CreateEditorCore() { return new DorleMex.XtraEditors.ButtonEdit(this); }
		protected override PainterBaseEdit CreatePainterCore() { return new PainterButtonEdit(); }
		protected override RepositoryItem CreateRepositoryItemCore() {
			return new RepositoryItemButtonEdit(this);
		}
		protected override BaseEditViewInfo CreateViewInfoCore() { 
			return new ButtonEditViewInfo(this);
		}
	}

	[ToolboxItem(false), DesignTimeVisible(false)]
	public class PersistentPopup : PersistentButtonEdit {
		public PersistentPopup() {}
		private bool showPopupShadow = true;
		private ShowDropDown showDropDown;
		private int actionButtonIndex;
		private PopupBorderStyles popupBorderStyle;
		private BorderStyles popupControlsBorderStyle;
		private bool syncButtonsBorderStyleWithPopupControls = false;
		private Keys closeUpKey;
		[Browsable(false)]
		public event  CloseUpEventHandler	CloseUp;
		[Browsable(false)]
		public event System.ComponentModel.CancelEventHandler QueryCloseUp;
		[Browsable(false)]
		public event System.ComponentModel.CancelEventHandler QueryPopUp;
		internal event CloseUpEventHandler closeUp;
		/// <summary>
		/// Returns true only if a handler set Cancel; with no handlers it returns false.
		/// </summary>
		public bool RaiseQueryCloseUp() {
			CancelEventArgs e = new CancelEventArgs(false);
			if(QueryCloseUp != null) QueryCloseUp(this, e);
			return e.Cancel;
		}
		public bool RaiseQueryPopUp() {
			CancelEventArgs e = new CancelEventArgs(false);
			if(QueryPopUp != null) QueryPopUp(this, e);
			return e.Cancel;
		}
		/// <summary>
		/// Fires the internal closeUp before the public CloseUp, both with one argument object
		/// wrapping val.
		/// </summary>
		public void RaiseCloseUp(object sender, object val) {
			CloseUpEventArgs e = new CloseUpEventArgs(val);
			if(closeUp != null) closeUp(sender, e);
			if(CloseUp != null) CloseUp(sender, e);
		}
		[DefaultValue(false)]
		public bool SyncButtonsBorderStyleWithPopupControls {
			get { return syncButtonsBorderStyleWithPopupControls; }
			set {
				if(syncButtonsBorderStyleWithPopupControls == value) return;
				syncButtonsBorderStyleWithPopupControls = value;
				MessageCenter.RaiseChanged(this, "SyncButtonsBorderStyleWithPopupControls");
			}
		}

		[DefaultValue(BorderStyles.Default)]
		public BorderStyles PopupControlsBorderStyle {
			get { return popupControlsBorderStyle; }
			set {
				if(popupControlsBorderStyle == value) return;
				popupControlsBorderStyle = value;
				MessageCenter.RaiseChanged(this, "PopupControlsBorderStyle");
			}
		}

		[DefaultValue(true)]
		public bool ShowPopupShadow {
			get {
				return showPopupShadow;
			}
			set {
				if(showPopupShadow != value) {
					showPopupShadow = value;
					MessageCenter.RaiseChanged(this, "ShowPopupShadow");
				}
			}
		}
		/// <summary>
		/// Hidden from the property browser. Because the setter delegates to the base, the lock
		/// still applies, so the value stays DisableTextEditor after InitializeComponent.
		/// </summary>
		[Browsable(false), DefaultValue(TextEditStyles.DisableTextEditor)]
		public override TextEditStyles TextEditStyle {
			get { return base.TextEditStyle; }
			set { base.TextEditStyle = value; }
		}
		[DefaultValue(Keys.F4)]
		public virtual Keys CloseUpKey {
			get {	return closeUpKey; }
			set {
				if(closeUpKey != value) {
					closeUpKey = value;
					MessageCenter.RaiseChanged(this, "CloseUpKey");
				}
			}
		}
		[DefaultValue(ShowDropDown.SingleClick)]
		public virtual ShowDropDown ShowDropDown {
			get {	return showDropDown; }
			set {
				if(showDropDown != value) {
					showDropDown = value;
					MessageCenter.RaiseChanged(this, "ShowDropDown");
				}
			}
		}
		[DefaultValue(0)]
		public virtual int ActionButtonIndex {
			get {	return actionButtonIndex; }
			set {
				if(value == actionButtonIndex) return;
				actionButtonIndex = value;
				MessageCenter.RaiseChanged(this, "ActionButtonIndex");
			}
		}
		[DefaultValue(PopupBorderStyles.Default)]
		public virtual PopupBorderStyles PopupBorderStyle {
			get { return popupBorderStyle; }
			set {
				if(value == popupBorderStyle) return;
				popupBorderStyle = value;
				MessageCenter.RaiseChanged(this, "PopupBorderStyle");
			}
		}
		protected override BaseEditViewInfo CreateViewInfoCore() {
			return new PopupViewInfo(this);
		}
		/// <summary>
		/// Under the same null guard, the base applies the button border first, then the
		/// controller's popup border style is applied.
		/// </summary>
		protected override void SyncStyleController() {
			if(Style == null || StyleController == null) return;
			base.SyncStyleController();
			PopupBorderStyle = StyleController.PopupBorderStyle;
		}
		public override EditorButton AddDefaultButton() { return AddDefaultButton(ButtonPredefines.DropDown); }
		/// <summary>
		/// Claims the close-up key (F4 by default) and Alt+Down, then defers to the base for other
		/// keys.
		/// </summary>
		public override bool IsNeededKey(KeyEventArgs e) {
			if(e.KeyCode == CloseUpKey || (e.KeyCode == Keys.Down && e.Alt)) return true;
			return base.IsNeededKey (e);
		}
		/// <summary>
		/// TextEditStyle must be set before LockTextEditStyle; in the reverse order the assignment
		/// would be ignored. showPopupShadow is not reset here and relies on its field initializer.
		/// </summary>
		protected override void InitializeComponent() {
			base.InitializeComponent();
			TextEditStyle = TextEditStyles.DisableTextEditor;
			LockTextEditStyle = true;
			ClassNameCore = "Popup";
			showDropDown = ShowDropDown.SingleClick;
			actionButtonIndex = 0;
			popupBorderStyle = PopupBorderStyles.Default;
			popupControlsBorderStyle = BorderStyles.Default;
			syncButtonsBorderStyleWithPopupControls = false;
			closeUpKey = Keys.F4;
		}
		/// <summary>
		/// Values are written to fields directly, so no change messages are raised. The three
		/// public events are copied, but the internal closeUp is not.
		/// </summary>
		protected override bool AssignCore (PersistentBaseEdit sample) {
			if(!base.AssignCore(sample)) return false;
			PersistentPopup pd = sample as PersistentPopup;
			if(pd != null) {
				closeUpKey = pd.closeUpKey;
				showPopupShadow = pd.showPopupShadow;
				showDropDown = pd.showDropDown;
				actionButtonIndex = pd.actionButtonIndex;
				popupBorderStyle = pd.popupBorderStyle;
				syncButtonsBorderStyleWithPopupControls = pd.syncButtonsBorderStyleWithPopupControls;
				popupControlsBorderStyle = pd.popupControlsBorderStyle;
				CloseUp = pd.CloseUp;
				QueryPopUp = pd.QueryPopUp;
				QueryCloseUp = pd.QueryCloseUp;
			}
			return true;
		}
	}

	[ToolboxItem(false), DesignTimeVisible(false)]
	public class PersistentBlobEdit : PersistentPopup {
		public PersistentBlobEdit() {}
		/// <summary>
		/// Set to true in InitializeComponent and copied by AssignCore through the Sizeable
		/// property.
		/// </summary>
		bool sizeable;
		protected override void InitializeComponent() {
			base.InitializeComponent();
			sizeable = true;
			ClassNameCore = "BlobEdit";
		}
		protected override RepositoryItem CreateRepositoryItemCore() {
			return new RepositoryItemBlobEdit(this);
		}
		protected override bool AssignCore (PersistentBaseEdit sample) {
			if(!base.AssignCore(sample)) return false;
			PersistentBlobEdit pd = sample as PersistentBlobEdit;
			if(pd != null) {
				sizeable = pd.Sizeable;
			}
			return true;
		}
		[DefaultValue(true)]
		public bool Sizeable {
			get { return sizeable; }
			// A change is reported only when the value actually differs.
			set {
				if(sizeable == value) return;
				sizeable = value;
				MessageCenter.RaiseChanged(this, "Sizeable");
			}
		}
	}
}
