/*
 * Implements a calculator popup for an editor. CalcDecorator creates and paints a set of keys
 * whose array index equals their ButtonType value. CalcPopup lays those keys out, turns mouse and
 * keyboard input into key presses, and runs the arithmetic. Every press goes through DoClick,
 * which updates the shared state (status, pending operator, accumulated result, displayed value,
 * typed operand and memory) and writes the current value into the editor as text. Text becomes a
 * number through the editor's decimal converter and goes back to text with a G format limited by
 * Precision. The layout is recomputed on resize and on any property change other than button style
 * or frame.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using DorleMex.Utils;
using DorleMex.Utils.Win;
using DorleMex.Utils.Paint;
using DorleMex.Utils.Drawing;
using DorleMex.XtraEditors.Persistent;

namespace DorleMex.XtraEditors.Controls {
	/// <summary>
	/// buttons and btnMem stay null until InitializeComponent runs InitButtons, so painting and the
	/// style helpers depend on that call having happened first.
	/// </summary>
	public class CalcDecorator : PopupBaseControl {
		/// <summary>
		/// The order of these values does two jobs. It is the index into buttons, and MapButtons
		/// reads it as six columns of four keys followed by Back, Cancel and Clear. None (27) has
		/// no key.
		/// </summary>
		public enum ButtonType {
			MC,					MR,						MS,						MAdd,
			Seven,				Four,					One,					Null,
			Eight,				Five,					Two,					Sign,
			Nine,				Six,					Three,					Decimal,
			Div,				Mul,					Sub,					Add,
			Sqrt,				Percent,				Fract,					Equal,
			Back,				Cancel,					Clear,					None
		};

		/// <summary>
		/// Indexed by (int)ButtonType. DrawPushed, DoClick and the focus code all read
		/// buttons[(int)bt] directly.
		/// </summary>
		protected CalcButton[] buttons;
		/// <summary>
		/// The memory indicator in the top-left corner. It is not in buttons, so MouseHitTest never
		/// returns it and it cannot be clicked.
		/// </summary>
		protected CalcButton btnMem;

		protected CalcDecorator(PopupBase be) : base(be) {}

		protected override void InitializeComponent() {
			base.InitializeComponent();
			InitButtons();
		}

		protected override void OnPaint(PaintEventArgs e) {
			Graphics graphics = e.Graphics;
			XPaint.Graphics.BeginPaint(graphics);
			try {
				for (int i = 0; i < buttons.Length; i++) buttons[i].OnDraw(graphics, Properties.Style.Font);
				btnMem.OnDraw(graphics, Properties.Style.Font);
			}
			finally {
				XPaint.Graphics.EndPaint(graphics);
			}
		}

		protected override void OnPaintBackground(System.Windows.Forms.PaintEventArgs e) {
			Graphics graphics = e.Graphics;
			XPaint.Graphics.BeginPaint(graphics);
			try {
				Rectangle drawRect = DrawBorder(graphics);
				Region region = new Region(drawRect);
				for (int i = 0; i < buttons.Length; i++) region.Xor(buttons[i].place);
				// The whole area inside the border is filled with the system control colour, and
				// OnPaint then draws the keys on top.
				e.Graphics.FillRectangle(SystemBrushes.Control, drawRect);
			}
			finally {
				XPaint.Graphics.EndPaint(graphics);
			}
		}
	
		protected PersistentCalcEdit Properties {get{return editor.Properties as PersistentCalcEdit;}}

		/// <summary>
		/// Any failure while measuring is swallowed and gives Size.Empty. The Graphics object is
		/// disposed either way.
		/// </summary>
		private Size TextSize(string s) {
			Graphics graphics = null;
			Size size = Size.Empty;
			try {
				graphics = this.CreateGraphics();
				size = Properties.Style.CalcTextSize(graphics, s, 0).ToSize();
			} catch {}
			finally {if (graphics != null) graphics.Dispose();}
			return size;
		}

		private void InitButtons() {
			// The three arrays are parallel. Entry i of each describes the same key in ButtonType
			// order, so every key's userData equals its own index. The decimal key's caption
			// follows CalcEdit.CharSeparator.
			string[] _captions= new string[] {"MC", "MR", "MS", "M+", 
												 "7",  "4", "1", "0",
												 "8",  "5", "2", "+/-",
												 "9",  "6", "3", CalcEdit.CharSeparator.ToString(),
												 "/",  "*", "-", "+",
												 "sqrt","%","1/x","=",
												 "Back", "CE", "C"};
			Color[] _textColors = new Color[] {Color.Red, Color.Red, Color.Red, Color.Red,
												  Color.Blue, Color.Blue, Color.Blue, Color.Blue,
												  Color.Blue, Color.Blue, Color.Blue, Color.Blue,
												  Color.Blue, Color.Blue, Color.Blue, Color.Blue,
												  Color.Red,  Color.Red,  Color.Red,  Color.Red,
											      Color.DarkRed,Color.DarkBlue,Color.DarkBlue,Color.Red,
												  Color.DarkRed, Color.DarkRed, Color.DarkRed};
			ButtonType[] _buttonTypes = new ButtonType[] { 
				 ButtonType.MC,		ButtonType.MR,			ButtonType.MS,			ButtonType.MAdd,
				 ButtonType.Seven, 	ButtonType.Four,		ButtonType.One,			ButtonType.Null,
				 ButtonType.Eight,	ButtonType.Five,		ButtonType.Two,			ButtonType.Sign,
				 ButtonType.Nine,	ButtonType.Six, 		ButtonType.Three,		ButtonType.Decimal,
				 ButtonType.Div,	ButtonType.Mul,			ButtonType.Sub,			ButtonType.Add,
				 ButtonType.Sqrt,	ButtonType.Percent,		ButtonType.Fract,		ButtonType.Equal,
				 ButtonType.Back,	ButtonType.Cancel,		ButtonType.Clear
				};

			int i;
			 
			buttons = new CalcButton[_captions.Length];
			btnMem = new CalcButton();
			for (i=0; i<_captions.Length; i++) {
				buttons[i] = new CalcButton();
				buttons[i].caption = _captions[i];
				buttons[i].textColor = _textColors[i];
				buttons[i].userData = (int)_buttonTypes[i];
			}
			// The indicator is always drawn pressed and focused. Only its caption changes, in
			// OnMemoryChanged.
			btnMem.pressed = true;
			btnMem.focused = true;
			btnMem.textColor = System.Drawing.SystemColors.ControlText;
			ButtonStyleChanged(Properties.ButtonStyle);
			ButtonFrameChanged(Properties.ButtonFrame);
		}

		protected void DrawPushed(ButtonType bt, bool Pushed) {
			int n;
			Region r;
			// None has no entry in buttons, so indexing with it would go out of range.
			if (bt == ButtonType.None) return;
			n = (int)bt;
			buttons[n].pressed = Pushed;
			r = new Region(buttons[n].place);
			// Only this key's rectangle is invalidated. Update repaints it at once, so the press
			// shows before DoClick does its work.
			Invalidate(r);
			Update();
		}

		protected void ButtonStyleChanged(CalcButtonStyle style) {
			int i;

			switch (style) {
				// Standard leaves each key's focused flag as it was.
				case CalcButtonStyle.Standard:
					for (i=0; i<buttons.Length; i++) buttons[i].flat = false;
					break;
				case CalcButtonStyle.Soft:
					for (i=0; i<buttons.Length; i++) {
						buttons[i].flat = true;
						buttons[i].focused = true;
					}
					break;
				// Flat clears focus on every key, and OnChangeMouseFocus and the key handlers then
				// focus only the hovered or key-held key.
				case CalcButtonStyle.Flat:
					for (i=0; i<buttons.Length; i++) {
						buttons[i].flat = true;
						buttons[i].focused = false;
					}
					break;
			}
		}

		protected void ButtonFrameChanged(bool drawButtonFrame) {
			for (int i=0; i<buttons.Length; i++) {
				buttons[i].rndRect = drawButtonFrame;
			}
		}

		protected string toString(double val) {
			// Builds a format such as "{0:G10}" from Precision, rounding the value to that many
			// significant digits; Trim then drops any surrounding spaces.
			string s = "{0:G" + Properties.Precision.ToString() + "}";
			return string.Format(s, val).Trim();
		}

		/// <summary>
		/// A null value gives 0. Text the converter rejects is reduced by GetRightStrDigit, so
		/// "12a3" becomes "123".
		/// </summary>
		protected double toDouble(string val) {
			if(val == null) return 0.0;
			try {  
				return decimal.ToDouble((decimal)CalcEdit.DConverter.ConvertFromString(val));
			}
			catch { //for a cases such as  'mouse + number' | 'letter + number' | etc.
				val = GetRightStrDigit(val);
			}
			// The cleanup can leave nothing, as with "abc", which gives 0. A trailing separator is
			// dropped, so "5," is read as "5".
			if(val.Length == 0) return 0.0;
			if(val[val.Length - 1] == CalcEdit.CharSeparator) val = val.Remove(val.Length - 1, 1);
			// No catch surrounds this second conversion, so any exception here reaches the caller.
			// ShowPopup catches it.
			return decimal.ToDouble((decimal)CalcEdit.DConverter.ConvertFromString(val));
		}
		/// <summary>
		/// Keeps digits, a '-' only while nothing has been kept yet, and the first ',' or '.'
		/// (rewritten as CharSeparator). Every other character is dropped. For example, "x-1,5.2"
		/// becomes "-1", then the separator, then "52".
		/// </summary>
		internal static string GetRightStrDigit(string val) {
			string result = string.Empty;
			bool isSuccess = false;
			int isSeparator = 0;
			for(int i = 0; i < val.Length; i++) {
				isSuccess = false;
				char ch = val[i];
				isSuccess = Char.IsDigit(ch);
				if(result.Length == 0 && ch == '-') isSuccess = true;	//minus
				if(Char.IsPunctuation(ch) && isSeparator == 0) {
					if(ch == ',' || ch == '.') {
						ch = CalcEdit.CharSeparator;
						isSeparator++;
						isSuccess = true; //separator
					}
				}
				if(isSuccess) result += ch;
			}
			return result;
		}
	}

	public class CalcPopup : CalcDecorator {
		/// <summary>
		/// First means the next digit starts a new operand, Valid means an operand is being typed
		/// or was just produced, and Error blocks every key except Clear.
		/// </summary>
		protected enum Status { First, Valid, Error }
		/// <summary>
		/// The key the left mouse button went down on. It is cleared on mouse up.
		/// </summary>
		ButtonType mousePushedButton;
		/// <summary>
		/// The key currently held through the keyboard. Matching against it lets the code ignore
		/// auto-repeat and a KeyPress that follows its KeyDown.
		/// </summary>
		ButtonType keyPushedButton;
		/// <summary>
		/// The key under the mouse, or None.
		/// </summary>
		ButtonType focusButton;
		/// <summary>
		/// The pending operator. Equal means none is pending, and result then simply follows the
		/// displayed value.
		/// </summary>
		ButtonType keyOperator; // The last operation made

		private Status status;
		/// <summary>
		/// The accumulator that the pending operator combines with displayValue.
		/// </summary>
		private double result;
		private double displayValue;
		private double memory;
		/// <summary>
		/// The text being typed, kept unformatted so entries such as "0," still display as typed.
		/// </summary>
		private string operand;



		public CalcPopup(PopupBase be) : base(be) {}

		protected override void InitializeComponent() {
			base.InitializeComponent();
			mousePushedButton = ButtonType.None;
			keyPushedButton = ButtonType.None;
			focusButton = ButtonType.None;
			keyOperator = ButtonType.Equal;
			status = Status.First;
			memory = 0.0;
			operand = "0";
			Properties.iChanged += new PropertiesChangedEventHandler(PropertiesChanged);
			MapButtons();
		}

		/// <summary>
		/// Setting ClientSize raises OnResize, which calls MapButtons again. This flag makes that
		/// nested call return at once.
		/// </summary>
		bool mapping = false;
		/// <summary>
		/// Lays the keys out: the memory indicator and Back, CE and C on the top row, then the
		/// six columns of four keys in the order of ButtonType. The key size follows the font, and
		/// the popup takes the size of the keys.
		/// </summary>
		void MapButtons() {
			if(buttons == null || mapping) return;
			mapping = true;
			try {
				const int gap = 4, margin = 6;
				Size sqrt = TextSizeOf("sqrt");
				// The width comes from "sqrt", the longest caption in the grid, with a minimum of
				// 34 by 22 pixels.
				int bw = Math.Max(sqrt.Width + 10, 34);
				int bh = Math.Max(sqrt.Height + 8, 22);
				int x0 = BorderWidth + margin, y0 = BorderWidth + margin;
				btnMem.place = new Rectangle(x0, y0, bw, bh);
				int rightWidth = 5 * bw + 4 * gap;
				// Back, CE and C share the width of the five columns to the right of the memory
				// column. With bw 34 and gap 4, rightWidth is 186 and each key is (186 - 8) / 3 =
				// 59 wide.
				int topWidth = (rightWidth - 2 * gap) / 3;
				for(int i = 0; i < 3; i++)
					buttons[(int)ButtonType.Back + i].place = new Rectangle(x0 + bw + 2 * gap + i * (topWidth + gap), y0, topWidth, bh);
				for(int i = 0; i < (int)ButtonType.Back; i++) {
					int col = i / 4, row = i % 4;
					// Columns after the first get one extra gap, which separates the memory keys.
					// With bw 34 and gap 4, column 5 starts at x0 + 194 and ends at x0 + 228.
					int x = x0 + col * (bw + gap) + (col > 0 ? gap : 0);
					buttons[i].place = new Rectangle(x, y0 + (row + 1) * (bh + gap), bw, bh);
				}
				// 6 * bw + 6 * gap matches the right edge of the last column computed above. The
				// five rows (top row plus four grid rows) end at y0 + 5 * bh + 4 * gap.
				Size need = new Size(x0 + 6 * bw + 6 * gap + margin + BorderWidth, y0 + 5 * bh + 4 * gap + margin + BorderWidth);
				if(ClientSize != need) ClientSize = need;
			}
			finally {
				mapping = false;
			}
			Invalidate();
		}
		/// <summary>
		/// Unlike TextSize, this lets measuring errors propagate.
		/// </summary>
		Size TextSizeOf(string s) {
			Graphics g = CreateGraphics();
			try {
				return Properties.Style.CalcTextSize(g, s, 0).ToSize();
			}
			finally {
				g.Dispose();
			}
		}

		protected override void Dispose(bool disposing) {
			base.Dispose(disposing);
			if(disposing) {
				Properties.iChanged -= new PropertiesChangedEventHandler(PropertiesChanged);
			}
		}
		public override void ShowPopup() {
			if(Properties != null) {
				try {
					// The calculator starts from the editor's current text. Memory, operand,
					// status and the pending operator keep their values from before.
					result = toDouble(editor.Text);
					displayValue = result;
				}
				catch {
					result = displayValue = 0.0;
				}
			}
			base.ShowPopup();
		}

		protected override void OnMouseDown(MouseEventArgs e) {
			base.OnMouseDown(e);
			RefreshParentsTitle();
			// Only the left button pushes keys.
			if((e.Button & System.Windows.Forms.MouseButtons.Left) == 0) return;
			Point pt = new Point(e.X, e.Y);
			ButtonType bt = MouseHitTest(pt);
			if(bt != ButtonType.None) {
				mousePushedButton = bt;
				DrawPushed(mousePushedButton, true);
			}
		}

		protected override void OnMouseMove(MouseEventArgs e) {
			base.OnMouseMove(e);
			Point pt = new Point(e.X, e.Y);
			ButtonType newFocus = MouseHitTest(pt);
			if(focusButton != newFocus) {
				OnChangeMouseFocus(newFocus);
				focusButton = newFocus;
			}
		}

		protected override void OnMouseUp(MouseEventArgs e) {
			base.OnMouseUp(e);
			Point pt = new Point(e.X, e.Y);
			if(mousePushedButton != ButtonType.None) {
				// A key still held on the keyboard keeps its pressed look.
				if(mousePushedButton != keyPushedButton) DrawPushed(mousePushedButton, false);
				// The click fires only if the mouse is released over the same key it went down on,
				// so dragging off cancels it.
				if(MouseHitTest(pt) == mousePushedButton) DoClick(mousePushedButton);
				mousePushedButton = ButtonType.None;
			}
		}
		protected override void OnMouseLeave(EventArgs e) {
			OnChangeMouseFocus(ButtonType.None);
			focusButton = ButtonType.None;
		}

		protected override void OnKeyDown(KeyEventArgs e) {
			ButtonType bt = ButtonByKey(e.KeyCode, e.Shift, e.Control);
			e.Handled = bt != ButtonType.None;
			// Auto-repeat of the held key returns here, so holding a key enters it once. Handled
			// is true only for keys that map to a button.
			if(bt == keyPushedButton) return;
			if(bt != ButtonType.None) {
				ReleaseKeyButton();
				keyPushedButton = bt;
				if(Properties.ButtonStyle == CalcButtonStyle.Flat) buttons[(int)keyPushedButton].focused = true;
				DrawPushed(keyPushedButton, true);
				DoClick(keyPushedButton);
			}
		}

		protected override void OnKeyUp(KeyEventArgs e) {
			base.OnKeyUp(e);
			if(keyPushedButton != ButtonType.None) {
				// The key is released visually unless the mouse is also pressing it and hovering
				// over it. In Flat style, a key under the mouse keeps its focus highlight.
				if(mousePushedButton != keyPushedButton || mousePushedButton != focusButton) {
					if(Properties.ButtonStyle == CalcButtonStyle.Flat && keyPushedButton != focusButton) buttons[(int)keyPushedButton].focused = false;
					DrawPushed(keyPushedButton, false);
				}
				keyPushedButton = ButtonType.None;
			}
		}

		protected override void OnKeyPress(KeyPressEventArgs e) {
			// The character is left unhandled, so it still reaches other handlers.
			e.Handled = false;
			ButtonType bt = ButtonByKey(e.KeyChar);
			// A numpad digit raises KeyDown and then KeyPress for the same key. Since KeyDown
			// already set keyPushedButton, this check stops the digit being entered twice.
			if(bt == keyPushedButton) return;
			if(bt != ButtonType.None) {
				ReleaseKeyButton();
				keyPushedButton = bt;
				if(Properties.ButtonStyle == CalcButtonStyle.Flat) buttons[(int)keyPushedButton].focused = true;
				DrawPushed(keyPushedButton, true);
				DoClick(keyPushedButton);
			}
		}

		protected override void OnResize(EventArgs e) {
			base.OnResize(e);
			if(buttons != null) MapButtons();
		}

		private ButtonType MouseHitTest(Point pt) {
			for (int i=0; i<buttons.Length; i++) 
				if(buttons[i].place.Contains(pt)) return (ButtonType)(int)buttons[i].userData;
			return ButtonType.None;
		}

		private void DoClick(ButtonType pushedButton) {
			if(status == Status.Error && pushedButton != ButtonType.Clear) return;
			if(IsNumber(pushedButton)) {
				CheckFirst();
				// At most Precision characters, counting the sign and separator. With Precision
				// 10, a digit is refused once the operand has 10 characters.
				if(operand.Length > (Properties.Precision - 1)) return;
				// Replacing "0" avoids a leading zero, so typing 5 after "0" gives "5" rather than
				// "05".
				if(operand == "0") operand = "";
				operand += buttons[(int)pushedButton].caption;
				SetDisplayText(toDouble(operand), false);
				return;
			}
			int len;
			switch(pushedButton) {
				case ButtonType.Decimal:
					EnterDecimal();
					SetDisplayText(toDouble(operand), false);
					break;
				case ButtonType.Percent:
					// Percent applies only to a freshly entered operand and scales it by the
					// accumulator. Result 200, typed 10, then % gives 20.
					if(status != Status.Valid) break;
					status = Status.First;
					displayValue *= result/100.0;
					SetDisplayText(displayValue, true);
					break;
				case ButtonType.Equal: 
					// For 12 + 3 =, pressing + stores 12 in result with Add pending. Typing 3 sets
					// displayValue, and = gives 15. A second = finds Equal pending and keeps 15.
					switch(keyOperator) {
						case ButtonType.Add:
							result += displayValue;
							break;
						case ButtonType.Sub:
							result -= displayValue;
							break;
						case ButtonType.Mul:
							result *= displayValue;
							break;
						case ButtonType.Div:
							if(displayValue == 0.0) {
								// Returning here skips CheckForOverflow, which is harmless because
								// Error already set the status.
								Error(); return;
							}
							result /= displayValue;
							break;
						case ButtonType.Equal:
							result = displayValue;
							break;
					}
					keyOperator = ButtonType.Equal;
					status = Status.First;
					SetDisplayText(result, true);
					break;
				case ButtonType.Div:
				case ButtonType.Mul:
				case ButtonType.Sub:
				case ButtonType.Add:
					// Chaining 12 + 3 * applies the pending Add when * is pressed, shows 15 and
					// stores it in result. A second operator key in a row only replaces
					// keyOperator.
					if(status == Status.Valid) {
						status = Status.First;
						switch(keyOperator) {
							case ButtonType.Add:
								SetDisplayText(result + displayValue, true); break;
							case ButtonType.Sub:
								SetDisplayText(result - displayValue, true); break;
							case ButtonType.Mul:
								SetDisplayText(result * displayValue, true); break;
							case ButtonType.Div:
								if(displayValue == 0.0) Error();
								else SetDisplayText(result / displayValue, true); break;
						}
						result = displayValue;
					}
					keyOperator = pushedButton;
					break;
				case ButtonType.Sqrt:
					if(displayValue < 0.0) {
						Error();
						break;
					}
					status = Status.First;
					SetDisplayText(System.Math.Sqrt(displayValue), true);
					// If an operator is pending, the root becomes its second operand. Otherwise it
					// becomes the accumulator.
					if(keyOperator != ButtonType.Equal) status = Status.Valid;
					else result = displayValue;
					break;
				case ButtonType.Fract:
					if(displayValue == 0.0) {Error(); break;}
					status = Status.First;
					SetDisplayText(1.0/displayValue, true);
					if(keyOperator != ButtonType.Equal) status = Status.Valid;
					else result = displayValue;
					break;
				case ButtonType.Sign:
					// With no operator pending, result must follow the displayed value.
					if(keyOperator == ButtonType.Equal) result = -displayValue;
					SetDisplayText(-displayValue, true);
					break;
				case ButtonType.Back:
					CheckFirst();
					len = operand.Length;
					// Deleting the last digit, or the digit after a lone minus, leaves "0". After
					// a finished result, CheckFirst has already reset the operand to "0".
					if(len == 1 || (len == 2 && operand[0] == '-')) operand = "0";
					else operand = operand.Remove(len - 1, 1);
					SetEditingText(operand);
					displayValue = toDouble(operand);
					if(keyOperator == ButtonType.Equal) result = displayValue;
					break;
				case ButtonType.Cancel:
					// CE clears only the current entry. result and the pending operator stay.
					status = Status.First;
					SetDisplayText(0.0, true);
					break;
				case ButtonType.Clear:
					// C resets everything except memory.
					status = Status.First;
					keyOperator = ButtonType.Equal;
					operand = "0";
					result = 0.0;
					SetDisplayText(result, true);
					break;
				case ButtonType.MC:
					memory = 0.0;
					OnMemoryChanged();
					break;
				case ButtonType.MR:
					status = Status.First;
					SetDisplayText(memory, true);
					break;
				case ButtonType.MS:
					status = Status.First;
					memory = displayValue;
					OnMemoryChanged();
					break;
				case ButtonType.MAdd:
					status = Status.First;
					memory += displayValue;
					OnMemoryChanged();
					break;
			}
			CheckForOverflow();
		}

		private void OnChangeMouseFocus(ButtonType newFocus) {
			if(Properties.ButtonStyle == CalcButtonStyle.Flat) {
				// In Flat style the focus highlight follows the mouse. A key held through the
				// keyboard keeps its highlight when the mouse leaves it.
				if(focusButton != ButtonType.None && focusButton != keyPushedButton) {
					buttons[(int)focusButton].focused = false;
					DrawPushed(focusButton, false);
				}
				if(newFocus != ButtonType.None) {
					buttons[(int)newFocus].focused = true;

					if(newFocus == keyPushedButton || newFocus == mousePushedButton) DrawPushed(newFocus, true);
					else DrawPushed(newFocus, false);
				}
			}
			else {
				// In other styles only a mouse-held key reacts. Dragging off it draws it released,
				// and dragging back draws it pressed again. focusButton still holds the previous
				// key here.
				if(mousePushedButton != ButtonType.None && mousePushedButton != keyPushedButton) {
					if(mousePushedButton == focusButton) DrawPushed(mousePushedButton, false);
					else if(mousePushedButton == newFocus) DrawPushed(mousePushedButton, true);
				}
			}
		}

		private void OnMemoryChanged() {
			btnMem.caption = (memory != 0.0)?"M":"";
			// Only the inside of the indicator is repainted.
			Rectangle r = Rectangle.Inflate(btnMem.place, -1, -1);
			Region region = new Region(r);
			Invalidate(region);
			Update();
			region.Dispose();
		}

		private void ReleaseKeyButton() {
			if(keyPushedButton != ButtonType.None) {
				if(Properties.ButtonStyle == CalcButtonStyle.Flat) buttons[(int)keyPushedButton].focused = false;
				DrawPushed(keyPushedButton, false);
				keyPushedButton = ButtonType.None;
			}
		}

		private void EnterDecimal() {
			CheckFirst();
			if(operand.Length > (Properties.Precision - 1)) return;
			if(operand.IndexOf(CalcEdit.CharSeparator) == -1) operand += CalcEdit.CharSeparator;
		}

		/// <summary>
		/// When convert is true, the operand text is rebuilt from the number. When it is false, the
		/// typed text is shown as it is.
		/// </summary>
		private void SetDisplayText(double val, bool convert) {
			displayValue = val;
			if(convert) operand = toString(val);
			SetEditingText(operand);
		}

		private void Error() {
			status = Status.Error;
			// The pending operator is dropped, and the message replaces the value in the editor.
			keyOperator = ButtonType.Equal;
			SetEditingText("Calculation error");
		}

		/// <summary>
		/// On the first key of a new entry, the operand is started from "0".
		/// </summary>
		private void CheckFirst() {
			if(status != Status.First) return;
			status = Status.Valid;
			operand = "0";
		}

		private void CheckForOverflow() {
			// Comparing against the double limits catches the infinities produced by overflow.
			if(displayValue >= System.Double.MaxValue) {
				Error();
				return;
			}
			if(displayValue <= System.Double.MinValue) Error();
		}

		private ButtonType ButtonByKey(char ch) {
			ButtonType bt = ButtonType.None;
			switch(ch) {
				case '0':
					bt = ButtonType.Null;
					break;
				case '1':
					bt = ButtonType.One;
					break;
				case '2':
					bt = ButtonType.Two;
					break;
				case '3':
					bt = ButtonType.Three;
					break;
				case '4':
					bt = ButtonType.Four;
					break;
				case '5':
					bt = ButtonType.Five;
					break;
				case '6':
					bt = ButtonType.Six;
					break;
				case '7':
					bt = ButtonType.Seven;
					break;
				case '8':
					bt = ButtonType.Eight;
					break;
				case '9':
					bt = ButtonType.Nine;
					break;
				// Both separators map to the decimal key, whatever CharSeparator is.
				case ',':
				case '.':
					bt = ButtonType.Decimal;
					break;
				case '/':
					bt = ButtonType.Div;
					break;
				case '*':
					bt = ButtonType.Mul;
					break;
				case '+':
					bt = ButtonType.Add;
					break;
				// '-' always means subtraction. The sign is changed only with the +/- key.
				case '-':
					bt = ButtonType.Sub;
					break;
				case '=':
					bt = ButtonType.Equal;
					break;
			}
			return bt;
		}

		private ButtonType ButtonByKey(Keys key, bool shift, bool ctrl) {
			ButtonType bt = ButtonType.None;
			switch(key) {
				case Keys.Back:
					bt = ButtonType.Back;
					break;
				// Return and Space both evaluate. Escape does a full Clear, not CE.
				case Keys.Return:
				case Keys.Space:
					bt = ButtonType.Equal;
					break;
				case Keys.Escape:
					bt = ButtonType.Clear;
					break;
				case Keys.NumPad0:
					bt = ButtonType.Null;
					break;
				case Keys.NumPad1:
					bt = ButtonType.One;
					break;
				case Keys.NumPad2:
					bt = ButtonType.Two;
					break;
				case Keys.NumPad3:
					bt = ButtonType.Three;
					break;
				case Keys.NumPad4:
					bt = ButtonType.Four;
					break;
				case Keys.NumPad5:
					bt = ButtonType.Five;
					break;
				case Keys.NumPad6:
					bt = ButtonType.Six;
					break;
				case Keys.NumPad7:
					bt = ButtonType.Seven;
					break;
				case Keys.NumPad8:
					bt = ButtonType.Eight;
					break;
				case Keys.NumPad9:
					bt = ButtonType.Nine;
					break;
				case Keys.Decimal:
					bt = ButtonType.Decimal;
					break;
				case Keys.Divide:
					bt = ButtonType.Div;
					break;
				case Keys.Multiply:
					bt = ButtonType.Mul;
					break;
				case Keys.Subtract:
					bt = ButtonType.Sub;
					break;
				case Keys.Add:
					bt = ctrl ? ButtonType.MAdd : ButtonType.Add;
					break;
				// Shift+Insert is MR and Ctrl+Insert is MS. Both together, or neither, give None.
				case Keys.Insert:
					if(shift) bt = ButtonType.MR;
					if(!ctrl) break;
					bt = bt == ButtonType.MR ? ButtonType.None : ButtonType.MS;
					break;
				case Keys.Delete:
					if(shift || ctrl) bt = ButtonType.MC;
					break;
			}
			return bt;
		}

		protected virtual void PropertiesChanged(object sender, PropertiesChangedEventArgs e) {
			// Only one branch runs per change. Any property other than the button style or frame,
			// such as the font, triggers a full relayout.
			if(e.IsExists("ButtonStyle")) ButtonStyleChanged(Properties.ButtonStyle);
			else if(e.IsExists("ButtonFrame")) ButtonFrameChanged(Properties.ButtonFrame);
			else MapButtons();
		}

		private void SetEditingText(string editValue) {
			// Every displayed value goes straight into the editor, so the popup itself draws no
			// display.
			editor.EditValueCore = editValue;
		}

		bool IsNumber(ButtonType bt) {
			// The two ranges cover the ten digit keys (values 4 to 10 and 12 to 14) and skip Sign
			// at 11 and Decimal at 15.
			return (bt >= ButtonType.Seven && bt <= ButtonType.Two) || (bt >= ButtonType.Nine && bt <= ButtonType.Three);
		}
	}
}
