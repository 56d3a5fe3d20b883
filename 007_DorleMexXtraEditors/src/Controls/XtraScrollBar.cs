/*
 * Implements a scroll bar that draws and handles its own parts: two arrow buttons, a thumb, and
 * the track on either side of the thumb. There is a horizontal and a vertical subclass, plus an
 * owner-drawn menu item used for the context menu. The base class keeps the range and value and
 * maps between value and thumb position through virtual geometry members, which each subclass
 * reads from X or from Y. A left press picks a hit region. Buttons and track then start a 50 ms
 * timer that applies a signed step through SetValue, while thumb drags convert the pointer
 * position back to a value. SetValue sorts each change into a ScrollEventType, raises Scroll, and
 * then stores the value, which re-runs layout.
 */
using System;

using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using System.ComponentModel;

using DorleMex.Utils;
using DorleMex.Utils.Paint;
namespace DorleMex.XtraEditors.Controls {
	[ToolboxItem(false)]
	public class XtraScrollBar : XtraControl {
		/// <summary>
		/// DecSpace and IncSpace are the track areas before and after the thumb along the scroll
		/// axis.
		/// </summary>
		protected enum ScrollBarHitInfo { IncButton, DecButton, ThumbButton, IncSpace, DecSpace, None };
		protected ScrollBarHitInfo scrollType;
		/// <summary>
		/// Distance from the thumb's start to the grab point, set on mouse down; mouse up sets it
		/// to -1, and dragging only happens while it is zero or more.
		/// </summary>
		protected int thumbDelta;
		/// <summary>
		/// Margins added around the client rectangle to form mouseWorkSpace; a drag whose pointer
		/// leaves that area snaps the thumb back.
		/// </summary>
		protected int xSpace, ySpace;
		protected Brush workSpaceBrush, selectedWorkSpaceBrush;
		protected string[] cmText;
		protected EditorButton decButton, incButton, thumbButton;
		/// <summary>
		/// Theme part ids handed to NativeControlPaint; they stay -1 in the base and subclasses set
		/// them before calling base.InitializeComponent.
		/// </summary>
		protected int thumbPartThumbBtn = -1, thumbPartLowerTrack = -1, thumbPartUpperTrack = -1, thumbPartGripper = -1;
		private bool forceRefresh = false;
		/// <summary>
		/// deltaValue is the signed step each timer tick adds to Value: plus or minus SmallChange
		/// or LargeChange, or 0 while dragging.
		/// </summary>
		private int maximum, minimum, largeChange, smallChange, val, deltaValue;
		private Timer timer;
		/// <summary>
		/// True during a thumb drag, so RecalcThumbSize leaves the thumb where the mouse put it
		/// instead of recomputing it from Value.
		/// </summary>
		private bool thumbTrack;
		/// <summary>
		/// Blocks a timer tick from running SetValue again while a previous tick is still inside
		/// it.
		/// </summary>
		private bool pauseEvents;
		private ContextMenu contextMenu;
		protected StringFormat strFormat;
		protected Rectangle textRect;
		protected Rectangle decWorkSpace, incWorkSpace;
		private Rectangle  mouseWorkSpace;
		/// <summary>
		/// Value when the thumb was pressed; it is restored if the drag leaves mouseWorkSpace.
		/// </summary>
		private int valueBeforeTracking;
		#region Events

		public event ScrollEventHandler Scroll;
		protected override bool ResetUseXPPaint() {
			bool resetUseXPPaint = base.ResetUseXPPaint();
			this.incButton.UseXPPaint = resetUseXPPaint;
			this.decButton.UseXPPaint = resetUseXPPaint;
			this.thumbButton.UseXPPaint = resetUseXPPaint;
			return resetUseXPPaint;
		}
		
		[DefaultValue(false)]
		public bool ForceRefresh {
			get { return forceRefresh; }
			set { forceRefresh = value; }
		}

		protected void ReflectChanges() {
			this.ReflectChanges(ClientRectangle);
		}
		/// <summary>
		/// Invalidate only queues a repaint; with ForceRefresh set, Update paints the region at
		/// once.
		/// </summary>
		protected void ReflectChanges(Rectangle rect) {
			Invalidate(rect);
			if(ForceRefresh) Update();
		}
		/// <summary>
		/// Called from SetValue before Value is stored, so handlers that read Value still see the
		/// old value while e.NewValue holds the new one.
		/// </summary>
		protected virtual void OnScroll(ScrollEventArgs e) {
			this.ReflectChanges();
			if(Scroll != null) {
				Scroll(this, e);
			}
		}	
		/// <summary>
		/// Order matters: button bounds come first, the thumb is placed between them, and the track
		/// rectangles are cut from both.
		/// </summary>
		protected override void LayoutChangedCore() {
			RefreshButtonProperties(incButton);
			RefreshButtonProperties(decButton);
			RefreshButtonProperties(thumbButton);
			mouseWorkSpace = ClientRectangle;
			// Inflate grows each side; for example, a horizontal bar at 0,0 sized 200x17 with
			// margins 50 and 130 gives a drag area from -50,-130 sized 300x277.
			mouseWorkSpace.Inflate(xSpace, ySpace );
			RecalcButtonSizes();
			RecalcThumbSize();			
			RecalcWorkSpaces();
		}
		protected virtual void RecalcButtonSizes() {
		}
		protected override void SetBorder(BorderStyles border) {
			base.SetBorder(border);
			decButton.BorderStyle = border;
			incButton.BorderStyle = border;
			thumbButton.BorderStyle = border;
		}
		protected void SystemChanges() {
			SetupButton(decButton, true);
			SetupButton(incButton, false);
			LayoutChanged();
			// Brushes are rebuilt here so that a system colour change gives the 50% hatch its new
			// colours.
			workSpaceBrush = new HatchBrush(HatchStyle.Percent50, SystemColors.Control, SystemColors.Window);
			selectedWorkSpaceBrush = new HatchBrush(HatchStyle.Percent50, SystemColors.ControlDark, SystemColors.WindowText);
			ReflectChanges();
		}
		protected override void OnSystemColorsChanged(EventArgs e) {
			base.OnSystemColorsChanged(e);
			SystemChanges();
		}
		#endregion
		#region Properties
		[DefaultValue(10)]
		public int LargeChange {
			get { return largeChange; }
			set {
				// Clamps to the range 1 to Maximum - Minimum - 1. For example, with 0..100, 500
				// becomes 99 and 0 becomes 1; with a range of 1 the inner bound is 0, so the outer
				// Max still gives 1.
				int val = Math.Max(Math.Min(Maximum - Minimum - 1, Math.Max(value, 1)), 1);
				if(largeChange != val) {
					largeChange = val;
					LayoutChanged();
				}
			}	
		}
		[DefaultValue(100)]
		public int Maximum {
			get { return maximum; }
			set {
				if(maximum != value) {
					BeginUpdates();
					// Keeps Maximum at least Minimum + 1, so the divisions by Maximum - Minimum in
					// the thumb maths never divide by zero.
					maximum = Math.Max(value, Minimum + 1);
					// Assigning LargeChange to itself re-clamps it to the new range.
					LargeChange = LargeChange;
					EndUpdates();
				}
			}
		}
		[DefaultValue(0)]
		public int Minimum {
			get { return minimum; }
			set {
				if(minimum != value) {
					BeginUpdates();
					minimum = Math.Min(value, Maximum - 1);
					LargeChange = LargeChange;
					EndUpdates();
				}
			}
		}
		[DefaultValue(0)]
		public int Value {
			get { return val; }
			set {
				if(val != value) {
					// Clamps and re-lays out but raises no Scroll event; only SetValue does.
					int newValue = Math.Min(Maximum, Math.Max(value, Minimum));
					val = newValue;
					LayoutChanged();
				}
			}
		}
		/// <summary>
		/// Public entry point that goes through SetValue, so it raises Scroll the same way user
		/// input does.
		/// </summary>
		public void RaiseScroll(int value) {
			SetValue(value);
		}
		/// <summary>
		/// If the clamped value equals the current one, it only reports First or Last at a limit
		/// and returns. Otherwise the event type comes from the region being pressed, or, with
		/// none, from the size of the step.
		/// </summary>
		private void SetValue(int value) {
			int newValue = Math.Min(Maximum, Math.Max(value, Minimum));
			if(newValue == Value) {
				if(newValue == Minimum) OnScroll(new ScrollEventArgs(ScrollEventType.First, newValue));
				if(newValue == Maximum) OnScroll(new ScrollEventArgs(ScrollEventType.Last, newValue));
				return;
			}
			// Stays EndScroll when nothing matches; for example, with no region, SmallChange 1 and
			// LargeChange 10, a step of 5 is reported as EndScroll.
			ScrollEventType eventType = ScrollEventType.EndScroll;
			switch(scrollType) {
				case ScrollBarHitInfo.DecButton:
					eventType = ScrollEventType.SmallDecrement;
					break;
				case ScrollBarHitInfo.IncButton:
					eventType = ScrollEventType.SmallIncrement;
					break;
				case ScrollBarHitInfo.DecSpace:
					eventType = ScrollEventType.LargeDecrement;
					break;
				case ScrollBarHitInfo.IncSpace:
					eventType = ScrollEventType.LargeIncrement;
					break;
				case ScrollBarHitInfo.ThumbButton:
					eventType = ScrollEventType.ThumbTrack;
					break;
				case ScrollBarHitInfo.None: {
					// Steps from the menu and the timer match the change sizes; for example, 30 to
					// 40 with LargeChange 10 is LargeIncrement.
					int delta = newValue - val;
					if(delta != 0) {
						if(thumbTrack) eventType = ScrollEventType.ThumbTrack;
						else if(delta == LargeChange) eventType = ScrollEventType.LargeIncrement;
						else if(delta == -LargeChange) eventType = ScrollEventType.LargeDecrement;
						else if(delta == SmallChange) eventType = ScrollEventType.SmallIncrement;
						else if(delta == -SmallChange) eventType = ScrollEventType.SmallDecrement;
					}
					break;
				}
			}
			// Scroll is raised first and Value is assigned after it, and that assignment also
			// triggers LayoutChanged.
			OnScroll(new ScrollEventArgs(eventType, newValue));
			Value = newValue;
		}
		[DefaultValue(1)]
		public int SmallChange {
			get { return smallChange; }
			set {
				if(smallChange != value) {
					// Capped at LargeChange; the comparison above uses the value before it is
					// capped.
					smallChange = Math.Min(value, LargeChange);
					LayoutChanged();
				}
			}	
		}
		#endregion
		#region private properties
		/// <summary>
		/// The base geometry is all zero; the subclasses map these members to the X or Y edges of
		/// the buttons.
		/// </summary>
		protected virtual int WorkPlace { get { return 0; } }
		protected virtual int ThumbSize { get { return 0; } set { } }
		protected virtual int ThumbStart { get { return 0; } set { } }
		protected virtual int ThumbEnd { get { return 0; } }
		protected virtual int DecButtonStart { get { return 0; } }
		protected virtual int DecButtonEnd { get { return 0; } }
		protected virtual int IncButtonStart { get { return 0; } }
		protected virtual int IncButtonEnd { get { return 0; } }
		/// <summary>
		/// Maps the thumb's offset from the dec button linearly onto the range, with integer
		/// division. For example, DecButtonEnd 16, WorkPlace 168, ThumbSize 20, ThumbStart 90 and
		/// range 0..100 give 74*100/148 = 50.
		/// </summary>
		protected int ThumbToValue() {
			return Minimum + (ThumbStart - DecButtonEnd) * (Maximum - Minimum) / (WorkPlace - ThumbSize);
		}
		protected virtual void RecalcWorkSpaces() { }
		protected virtual void RecalcThumbSize() {
			if(!thumbTrack) {
				// Thumb length is WorkPlace scaled by LargeChange over the range, minus 8, and at
				// least 8; for example, 168*10/100 - 8 = 8.
				ThumbSize = Math.Max(8, WorkPlace * LargeChange / (Maximum - Minimum) - 8);
				// For Value 50 in 0..100 with the numbers above, the start is 16 + 160*50/100 =
				// 96.
				ThumbStart = DecButtonEnd + (WorkPlace - ThumbSize) * (Value - Minimum) / (Maximum - Minimum);
			}
		}
		#endregion

		/// <summary>
		/// Seven menu texts are expected, matching the array created in InitializeComponent and the
		/// menu built from it.
		/// </summary>
		protected virtual void SetupContextMenuStrings() {
			cmText[0] = "0";
			cmText[1] = "1";
			cmText[2] = "2";
			cmText[3] = "3";
			cmText[4] = "4";
			cmText[5] = "5";
			cmText[6] = "6";
		}
		/// <summary>
		/// Base width only; the subclasses set the full bounds and glyph after calling this.
		/// </summary>
		protected virtual void SetupButton(EditorButton button, bool isDecButton) { button.Width = 16; }
		/// <summary>
		/// Any change to one of the three buttons triggers a full relayout.
		/// </summary>
		protected void buttonChanged(object sender, EventArgs e) {
			LayoutChanged();
		}
		/// <summary>
		/// Fields are set directly, skipping the clamping setters. cmText must be filled by
		/// SetupContextMenuStrings before the menu items read it. SystemChanges runs last and sets
		/// up the arrows, layout and track brushes.
		/// </summary>
		protected override void InitializeComponent() {
			base.InitializeComponent();
			this.scrollType = ScrollBarHitInfo.None;
			this.thumbDelta = 0;
			this.mouseWorkSpace = Rectangle.Empty;
			this.xSpace = 0; this.ySpace = 0;
			this.Selectable = false;

			this.strFormat = new StringFormat();
			this.strFormat.Alignment = StringAlignment.Center;
			this.strFormat.LineAlignment = StringAlignment.Center;

			this.val = 0; 
			this.largeChange = 10;
			this.maximum = 100; this.minimum = 0;
			this.smallChange = 1;
			this.deltaValue = 0;

			this.pauseEvents = false;
			this.timer = new Timer();
			timer.Enabled = false;
			timer.Interval = 50;
			timer.Tick += new EventHandler(timer_Tick);
			
			this.decButton = new EditorButton();
			decButton.Changed += new EventHandler(buttonChanged);
			this.incButton = new EditorButton(); 
			incButton.Changed += new EventHandler(buttonChanged);
			this.thumbButton = new EditorButton(" ");
			thumbButton.Changed += new EventHandler(buttonChanged);
			thumbButton.Bounds = Rectangle.Empty;

			cmText = new string[7];
			SetupContextMenuStrings();
			
			this.contextMenu = new ContextMenu( 
				new MenuItem[] {
								   new XtraMenuItem(cmText[0], new EventHandler(onScrollHere)),
								   new XtraMenuItem("-"),
								   new XtraMenuItem(cmText[1], new EventHandler(onBegin)),
								   new XtraMenuItem(cmText[2], new EventHandler(onEnd)),
								   new XtraMenuItem("-"),
								   new XtraMenuItem(cmText[3], new EventHandler(onLargeDec)),
								   new XtraMenuItem(cmText[4], new EventHandler(onLargeInc)),
								   new XtraMenuItem("-"),
								   new XtraMenuItem(cmText[5], new EventHandler(onSmallDec)),
								   new XtraMenuItem(cmText[6], new EventHandler(onSmallInc))
							   });
			this.ContextMenu = this.contextMenu;
			this.Font = new Font(this.Font, FontStyle.Bold);
			this.BackColor = ControlPaint.LightLight(SystemColors.ScrollBar);
			SystemChanges();
		}
		private void onScrollHere(object sender, EventArgs e) {}
		/// <summary>
		/// All menu commands go through SetValue; with no region pressed, the event type comes from
		/// the step size.
		/// </summary>
		private void onBegin(object sender, EventArgs e) { SetValue(Minimum); }
		private void onEnd(object sender, EventArgs e) { SetValue(Maximum); }
		private void onLargeDec(object sender, EventArgs e) { SetValue(Value - LargeChange); }
		private void onLargeInc(object sender, EventArgs e) { SetValue(Value + LargeChange); }
		private void onSmallDec(object sender, EventArgs e) { SetValue(Value - SmallChange); }
		private void onSmallInc(object sender, EventArgs e) { SetValue(Value + SmallChange); }
		/// <summary>
		/// The base gives 0; subclasses return the coordinate along their scroll axis.
		/// </summary>
		protected virtual int GetMousePos(int x, int y) { return 0; }
		/// <summary>
		/// Converts the screen pointer to client coordinates before taking the axis position.
		/// </summary>
		protected int GetMousePos() {
			Point point = PointToClient(MousePosition);
			return GetMousePos(point.X, point.Y);
		}
		protected ScrollBarHitInfo HitTest() {
			return HitTest(MousePosition.X, MousePosition.Y);
		}
		/// <summary>
		/// Draws both arrows, then either themed thumb, gripper and track parts or a plain thumb
		/// with hatched track; the track half being paged is drawn pressed, or with the darker
		/// brush.
		/// </summary>
		protected override void OwnerPaint(System.Windows.Forms.PaintEventArgs e) {
		    incButton.DoDraw(e.Graphics, BackColor);
			decButton.DoDraw(e.Graphics, BackColor);
		    if(button.UseXPPaint) {
			    NativeControlAdvPaintArgs paintArgs = new NativeControlAdvPaintArgs(e.Graphics, thumbButton.Bounds, ButtonPredefines.Glyph, thumbButton.State, null, this.Enabled, "ScrollBar", this.thumbPartThumbBtn, -1, false);
			    NativeControlPaint.DrawControl(paintArgs);
			    paintArgs.Part = this.thumbPartGripper;
			    NativeControlPaint.DrawControl(paintArgs);
			    if (!this.decWorkSpace.IsEmpty) {
				    paintArgs.Part = this.thumbPartLowerTrack;
				    paintArgs.Bounds = this.decWorkSpace;
				    paintArgs.State = (this.scrollType == ScrollBarHitInfo.DecSpace) ? ButtonStates.Pressed : ButtonStates.Normal;
                    NativeControlPaint.DrawControl(paintArgs);
			    }
                if (!this.incWorkSpace.IsEmpty) {
                    paintArgs.Part = this.thumbPartUpperTrack;
                    paintArgs.Bounds = this.incWorkSpace;
                    paintArgs.State = (this.scrollType == ScrollBarHitInfo.IncSpace)? ButtonStates.Pressed: ButtonStates.Normal;
                    NativeControlPaint.DrawControl(paintArgs);
				}
			} else {
				thumbButton.DoDraw(e.Graphics, BackColor);
				if(!this.decWorkSpace.IsEmpty)
					XPaint.Graphics.FillRectangle(e.Graphics, (this.scrollType == ScrollBarHitInfo.DecSpace)? this.selectedWorkSpaceBrush: this.workSpaceBrush, this.decWorkSpace);
				if (!this.incWorkSpace.IsEmpty)
					XPaint.Graphics.FillRectangle(e.Graphics, (this.scrollType == ScrollBarHitInfo.IncSpace)? this.selectedWorkSpaceBrush: this.workSpaceBrush, this.incWorkSpace);				
			}
		}
		/// <summary>
		/// Later checks overwrite earlier ones, so if rectangles overlap the result follows the
		/// order inc, dec, thumb, dec track, inc track.
		/// </summary>
		protected virtual ScrollBarHitInfo HitTest(int x, int y) {
			ScrollBarHitInfo result = ScrollBarHitInfo.None;
			if(incButton.Bounds.Contains(x, y)) result = ScrollBarHitInfo.IncButton;
			if(decButton.Bounds.Contains(x, y)) result = ScrollBarHitInfo.DecButton;
			if(thumbButton.Bounds.Contains(x, y)) result = ScrollBarHitInfo.ThumbButton;
			if(decWorkSpace.Contains(x, y)) result = ScrollBarHitInfo.DecSpace;
			if(incWorkSpace.Contains(x, y)) result = ScrollBarHitInfo.IncSpace;
			return result;
		}
		#region private mouse handling
		/// <summary>
		/// Buttons and track set a signed step and enable the timer, so the first step lands on the
		/// first tick rather than at the press. The thumb instead records the grab offset and the
		/// starting value.
		/// </summary>
		protected override void OnMouseDown(MouseEventArgs e) {
			base.OnMouseDown (e);
			if(e.Button == MouseButtons.Left) {
				scrollType = HitTest(e.X, e.Y);
				switch(scrollType) {
					case ScrollBarHitInfo.DecButton:
						deltaValue = -SmallChange;
						decButton.State = ButtonStates.Pressed;
						timer.Enabled = true;
						break;
					case ScrollBarHitInfo.IncButton:
						deltaValue = SmallChange;
						incButton.State = ButtonStates.Pressed;
						timer.Enabled = true;
						break;
					case ScrollBarHitInfo.DecSpace:
						deltaValue = -LargeChange;
						timer.Enabled = true;
						break;
					case ScrollBarHitInfo.IncSpace:
						deltaValue = LargeChange;
						timer.Enabled = true;
						break;
					case ScrollBarHitInfo.ThumbButton:
						deltaValue = 0;
						thumbButton.State = ButtonStates.Pressed;
						thumbDelta = GetMousePos(e.X, e.Y) - ThumbStart;
						valueBeforeTracking = Value;
						break;
				}
			}
		}
		/// <summary>
		/// Pressed while this region is the one being held, Highlighted when hovered with nothing
		/// held, otherwise Normal.
		/// </summary>
		protected ButtonStates CalcButtonState(ScrollBarHitInfo hitInfo, ScrollBarHitInfo toCompare) {
			ButtonStates result = ButtonStates.Normal;
			if(hitInfo == toCompare) {
				if(scrollType == hitInfo) result = ButtonStates.Pressed;
				else if(scrollType == ScrollBarHitInfo.None) result = ButtonStates.Highlighted;
			}			
			return result;
		}
		protected void RefreshButtons(ScrollBarHitInfo hitInfo) {
			decButton.State = CalcButtonState(hitInfo, ScrollBarHitInfo.DecButton);
			incButton.State = CalcButtonState(hitInfo, ScrollBarHitInfo.IncButton);
			thumbButton.State = CalcButtonState(hitInfo, ScrollBarHitInfo.ThumbButton);
		}
		/// <summary>
		/// Ends any hold: a thumb drag reports ThumbPosition then EndScroll, and other regions
		/// report EndScroll. It then clears the state and recomputes hover highlighting at the
		/// release point.
		/// </summary>
		protected override void OnMouseUp(MouseEventArgs e) {
			base.OnMouseUp (e);
			if(e.Button == MouseButtons.Left && scrollType != ScrollBarHitInfo.None) {
				thumbTrack = false;
				thumbDelta = -1;
				deltaValue = 0;
				if(scrollType == ScrollBarHitInfo.ThumbButton) 
					OnScroll(new ScrollEventArgs(ScrollEventType.ThumbPosition, Value));
				OnScroll(new ScrollEventArgs(ScrollEventType.EndScroll, Value));
				timer.Enabled = false;
				scrollType = ScrollBarHitInfo.None;
				RefreshButtons(HitTest(e.X, e.Y));
			}
		}				
		protected override void OnMouseEnter(EventArgs e) {
			base.OnMouseEnter (e);
			onMouseMove(new MouseEventArgs(MouseButtons, 0, Control.MousePosition.X, Control.MousePosition.Y, 0));
		}
		protected override void OnMouseLeave(EventArgs e) {
			base.OnMouseLeave (e);
			// -1,-1 falls outside every part, so all button states return to Normal.
			onMouseMove(new MouseEventArgs(MouseButtons, 0, -1, -1, 0));
		}
		/// <summary>
		/// Repeating runs only while the pointer stays over the region that was pressed, so moving
		/// off pauses it and moving back resumes it.
		/// </summary>
		protected void CheckTimer(ScrollBarHitInfo hitInfo) {
			if(this.scrollType == ScrollBarHitInfo.None || hitInfo != this.scrollType) {
				timer.Enabled = false;
				return;
			}
			timer.Enabled = true;
		}
		protected void onMouseMove(MouseEventArgs e) {
			ScrollBarHitInfo hitInfo = HitTest(e.X, e.Y);
			if(e.Button == MouseButtons.Left && scrollType == ScrollBarHitInfo.ThumbButton && thumbDelta >= 0) {
				thumbTrack = true;
				int newThumbStart = GetMousePos(e.X, e.Y) - thumbDelta;
				// Keeps the thumb between the arrows; for example, DecButtonEnd 16, IncButtonStart
				// 184 and ThumbSize 20 allow starts from 16 to 164.
				newThumbStart = Math.Min(Math.Max(DecButtonEnd, newThumbStart), IncButtonStart - ThumbSize);

				if(mouseWorkSpace.Contains(e.X, e.Y)) {
					// No movement means no new value and no Scroll event.
					if(newThumbStart == ThumbStart) return;
					ThumbStart = newThumbStart;
					// The track rectangles are recomputed around the thumb's new position before
					// the value is derived from it.
					RecalcWorkSpaces();
					SetValue(ThumbToValue());					
				}
				else {
					// thumbTrack is cleared for a moment so the layout run by the Value setter
					// places the thumb back from the restored value; no Scroll event is raised.
					bool oldThumbTrack = thumbTrack;
					this.thumbTrack = false;
					Value = valueBeforeTracking;
					this.thumbTrack = oldThumbTrack;
				}
			}
			else {
				RefreshButtons(hitInfo);
				CheckTimer(hitInfo);
			}
		}
		protected override void OnMouseMove (MouseEventArgs e) {
			base.OnMouseMove (e);
			onMouseMove(e);
		}
		#endregion
		private void timer_Tick(object sender, EventArgs e) {
			if(this.pauseEvents) return;
			// The flag is set only around SetValue, so a Scroll handler that pumps messages cannot
			// start a nested step.
			this.pauseEvents = true;
				SetValue(Value + deltaValue);
			this.pauseEvents = false;

			// Paging stops once the thumb has moved past the pointer, so a held track click ends
			// under the cursor; the synthetic release raises EndScroll.
			if(scrollType == ScrollBarHitInfo.DecSpace && GetMousePos() > ThumbStart || 
			   scrollType == ScrollBarHitInfo.IncSpace && GetMousePos() < ThumbEnd) {
				Point point = PointToClient(MousePosition);
				OnMouseUp(new MouseEventArgs(System.Windows.Forms.MouseButtons.Left, 1, point.X, point.Y, 0));
			}
		}
	}			
	
	/// <summary>
	/// Horizontal bar: positions along X, arrows at the left and right ends.
	/// </summary>
	[ToolboxItem(true)]
	public class XtraHScrollBar : XtraScrollBar {
		/// <summary>
		/// Part ids are set before base initialization, and the drag margins after it, because the
		/// base sets both margins to 0.
		/// </summary>
		protected override void InitializeComponent() {
			this.thumbPartThumbBtn = 2;
			this.thumbPartLowerTrack = 4;
			this.thumbPartUpperTrack = 5;
			this.thumbPartGripper = 8;
			base.InitializeComponent();
			this.xSpace = 50; this.ySpace = 130;
		}
		protected override void SetupContextMenuStrings() {
			cmText[0] = "Scroll Here";
			cmText[1] = "Left Edge";
			cmText[2] = "Right Edge";
			cmText[3] = "Page Left";
			cmText[4] = "Page Right";
			cmText[5] = "Scroll Left";
			cmText[6] = "Scroll Right";
		}
		protected override void RecalcWorkSpaces() {
			// Track before the thumb runs from the dec arrow's right edge to the thumb; the track
			// after it runs from the thumb to the inc arrow, both at full height.
			decWorkSpace = Rectangle.FromLTRB(decButton.Bounds.Right, 0, thumbButton.Bounds.Left, Height);
			incWorkSpace = Rectangle.FromLTRB(thumbButton.Bounds.Right, 0, incButton.Bounds.Left, Height);		
		}
		protected override void SetupButton(EditorButton button, bool isDecButton) {
			base.SetupButton (button, isDecButton);
			button.Bounds = new Rectangle(0, 0, SystemInformation.HorizontalScrollBarThumbWidth, SystemInformation.HorizontalScrollBarHeight);
			if(isDecButton)
				button.Kind = ButtonPredefines.UpScroll;
			else
				button.Kind = ButtonPredefines.DownScroll;
		}
		protected override int GetMousePos(int x, int y) { return x; }
		/// <summary>
		/// The arrow buttons take the two ends and every part the full height.
		/// </summary>
		protected override void RecalcButtonSizes() {
			// Each arrow takes at most half the width, so the two never overlap; for example, a
			// 20-pixel-wide bar gets 10-pixel arrows.
			int w = Math.Min(SystemInformation.HorizontalScrollBarArrowWidth, Width / 2);
			decButton.Bounds = new Rectangle(0, 0, w, Height);
			incButton.Bounds = new Rectangle(Width - w, 0, w, Height);
			// The thumb keeps its position and length; only its height follows the control.
			thumbButton.Bounds = new Rectangle(thumbButton.Left, 0, thumbButton.Bounds.Width, Height);
		}
		protected override int ThumbSize { 
			get { return thumbButton.Bounds.Width; } 
			set { thumbButton.Width = value; }
		}
		protected override int ThumbStart { 
			get { return thumbButton.Left; } 
			set { thumbButton.Left = value; }
		}
		protected override int ThumbEnd { get { return thumbButton.Bounds.Right; } }
		protected override int DecButtonStart { get { return decButton.Bounds.Left; } }
		protected override int DecButtonEnd { get { return decButton.Bounds.Right; } }
		protected override int IncButtonStart { get { return incButton.Bounds.Left; } }
		protected override int IncButtonEnd { get { return incButton.Bounds.Right; } }
		/// <summary>
		/// Track length is the width left between the two arrows.
		/// </summary>
		protected override int WorkPlace { get { return Width - incButton.Bounds.Width - decButton.Bounds.Width; } }
	}

	/// <summary>
	/// Vertical bar: positions along Y, arrows at the top and bottom.
	/// </summary>
	[ToolboxItem(true)]
	public class XtraVScrollBar : XtraScrollBar {
		protected override void InitializeComponent() {
			this.thumbPartThumbBtn = 3;
			this.thumbPartLowerTrack = 6;
			this.thumbPartUpperTrack = 7;
			this.thumbPartGripper = 9;
			base.InitializeComponent();
			this.strFormat.FormatFlags |= StringFormatFlags.DirectionVertical;
			this.ySpace = 50; this.xSpace = 130;
		}
		protected override void SetupContextMenuStrings() {
			cmText[0] = "Scroll Here";
			cmText[1] = "Top";
			cmText[2] = "Bottom";
			cmText[3] = "Page Up";
			cmText[4] = "Page Down";
			cmText[5] = "Scroll Up";
			cmText[6] = "Scroll Down";
		}
		protected override void RecalcWorkSpaces() {
			// Track rectangles span the full width, above and below the thumb.
			decWorkSpace = Rectangle.FromLTRB(0, decButton.Bounds.Bottom, Width, thumbButton.Bounds.Top);
			incWorkSpace = Rectangle.FromLTRB(0, thumbButton.Bounds.Bottom, Width, incButton.Bounds.Top);
		}
		protected override void SetupButton(EditorButton button, bool isDecButton) {
			base.SetupButton(button, isDecButton);
			button.Bounds = new Rectangle(0, 0, SystemInformation.VerticalScrollBarWidth, SystemInformation.VerticalScrollBarThumbHeight);
			if(isDecButton)
				button.Kind = ButtonPredefines.Minus;
			else
				button.Kind = ButtonPredefines.Plus;
		}
		protected override int WorkPlace { 
			get { return Height - incButton.Bounds.Height - decButton.Bounds.Height; } 
		}
		protected override int ThumbSize { 
			get { return thumbButton.Bounds.Height; } 
			set { thumbButton.Height = value; }
		}
		protected override int ThumbStart { 
			get { return thumbButton.Bounds.Top; } 
			set { thumbButton.Top = value; }
		}
		protected override int ThumbEnd { get { return thumbButton.Bounds.Bottom; } }
		protected override int DecButtonStart { get { return decButton.Bounds.Top; } }
		protected override int DecButtonEnd { get { return decButton.Bounds.Bottom; } }
		protected override int IncButtonStart { get { return incButton.Bounds.Top; } }
		protected override int IncButtonEnd { get { return incButton.Bounds.Bottom; } }
		protected override int GetMousePos(int x, int y) { return y; }
		/// <summary>
		/// The arrow buttons take the two ends and every part the full width.
		/// </summary>
		protected override void RecalcButtonSizes() {
			// Each arrow takes at most half the height, so the two never overlap.
			int h = Math.Min(SystemInformation.VerticalScrollBarArrowHeight, Height / 2);
			decButton.Bounds = new Rectangle(0, 0, Width, h);
			incButton.Bounds = new Rectangle(0, Height - h, Width, h);
			// The thumb keeps its top and length; only its width follows the control.
			thumbButton.Bounds = new Rectangle(0, thumbButton.Top, Width, thumbButton.Bounds.Height);
		}
	}

	/// <summary>
	/// Menu item that can draw itself, with a left gutter for an optional image or check mark.
	/// </summary>
	[ToolboxItem(false)]
	public class XtraMenuItem : MenuItem {
		/// <summary>
		/// Width of the left gutter that holds the image or check mark.
		/// </summary>
		private const int indention=20;
		private Bitmap image;
		private bool compsiteWidth;
		private int textheight;
		/// <summary>
		/// Only this constructor leaves the item not owner-drawn; it is used for the "-"
		/// separators.
		/// </summary>
		public XtraMenuItem(string s) : this (s, null, null, false, false) {}
		public XtraMenuItem(string s, EventHandler e) : this(s, e, null, true, false) {}
		public XtraMenuItem(string s, EventHandler e, Image im) : this(s, e, im, true, false) {}
		public XtraMenuItem(string s, EventHandler e, Image im, bool ownerdraw) : this(s, e, im, ownerdraw, false) {}
		public XtraMenuItem(string s, EventHandler e, Image im, bool ownerdraw, bool compositewidth) {
			this.compsiteWidth = compositewidth;
			this.Text=s;
			this.Click+=e;
			this.image=(Bitmap)im;
			if(this.image != null) this.image.MakeTransparent();
			this.DrawItem+=new DrawItemEventHandler(mi_DrawItem);
			this.MeasureItem+=new MeasureItemEventHandler(mi_MeasureItem);
			this.OwnerDraw=ownerdraw;
			// Row height is the menu font plus 4, but at least the 20-pixel gutter.
			this.textheight = Math.Max(SystemInformation.MenuFont.Height + 4, indention);
		}
		private void mi_MeasureItem(object sender, MeasureItemEventArgs e) {
			// Width is the measured text; composite width adds the gutter.
			e.ItemWidth = (int)e.Graphics.MeasureString(Text, SystemInformation.MenuFont).Width;
			e.ItemHeight = textheight;
			if(this.compsiteWidth)
			   e.ItemWidth += XtraMenuItem.indention;
		}

		private void mi_DrawItem(object sender, DrawItemEventArgs e) {
			MenuItem mi=sender as MenuItem;
			Brush b=new SolidBrush(e.ForeColor);
			int x = e.Bounds.Left + indention + ((image == null)? 4: 4);
			// Centres the text vertically; for example, a row of 20 with a 13-pixel font gives an
			// offset of 3.
			int y = e.Bounds.Top + (textheight - e.Font.Height)/2;
			// Centres a 16-pixel image in the row; for a 20-pixel row it sits 2 pixels down.
			int imageTop = e.Bounds.Top + (textheight - 16)/2;
			Rectangle imgrect = new Rectangle(4, imageTop, 16, 16);
			Graphics gr=e.Graphics;
			StringFormat sf=new StringFormat();
			if(image != null) imgrect.Inflate(1, 1);
			sf.HotkeyPrefix=System.Drawing.Text.HotkeyPrefix.Show;
			e.DrawBackground();
			e.DrawFocusRectangle();
			// Unselected rows are refilled with the menu colour; disabled ones first get a white
			// copy of the text at +1,+1, and the final grey text drawn over it looks embossed.
			if((e.State & DrawItemState.Selected) == 0) {
				gr.FillRectangle(SystemBrushes.Menu, e.Bounds);
				if((e.State & DrawItemState.Disabled) != 0) {
					b=Brushes.White as SolidBrush;
					gr.DrawString(mi.Text, e.Font, b, x + 1, y + 1, sf);
				}
			}
			// Checked items get a sunken box in the gutter, with a flat check mark drawn only when
			// there is no image.
			if((e.State & DrawItemState.Checked) != 0) {
				gr.FillRectangle(SystemBrushes.ControlLightLight, imgrect);
				ControlPaint.DrawBorder3D(gr, imgrect, Border3DStyle.SunkenOuter);
				if(image == null) ControlPaint.DrawCheckBox(gr, imgrect, ButtonState.Checked | ButtonState.Flat);
			}
			if((e.State & DrawItemState.Disabled) != 0) {
				b=SystemBrushes.ControlDark as SolidBrush;
				if((e.State & DrawItemState.Selected) != 0) gr.FillRectangle(SystemBrushes.ControlDarkDark, e.Bounds);
				if(image != null) ControlPaint.DrawImageDisabled(gr, image, 4, imageTop, Color.Black);
			}
			else if(image != null) gr.DrawImageUnscaled(image, 4, imageTop);
			gr.DrawString(mi.Text, e.Font, b, x, y, sf);
		}
	}
}
