using System;
using System.Drawing;
using System.Windows.Forms;

namespace DorleMex.XtraEditors.Controls {
	public class NativeControlPaintArgs {
		public Graphics Graphics;
		public Rectangle Bounds;
		public ButtonPredefines Kind;
		public ButtonStates State;
		public Brush BackBrush;
		public bool Enabled;
		/// <summary>
		/// Set by the painter when it drew the symbol of Kind itself.
		/// </summary>
		public bool KindDrawn;
		public NativeControlPaintArgs(Graphics g, Rectangle bounds, ButtonPredefines kind, ButtonStates state, Brush backBrush, bool enabled) {
			Graphics = g; Bounds = bounds; Kind = kind; State = state; BackBrush = backBrush; Enabled = enabled;
		}
	}
	/// <summary>
	/// A check mark (Kind MdiMinimize) or a radio mark (Kind MdiMaximize) in a check state.
	/// </summary>
	public class NativeCheckControlPaintArgs : NativeControlPaintArgs {
		public CheckState CheckState;
		public NativeCheckControlPaintArgs(Graphics g, Rectangle bounds, ButtonPredefines kind, ButtonStates state, Brush backBrush, bool enabled, CheckState checkState)
			: base(g, bounds, kind, state, backBrush, enabled) {
			CheckState = checkState;
		}
	}
	/// <summary>
	/// A part of a composite native control, such as the thumb or the track of a scroll bar.
	/// </summary>
	public class NativeControlAdvPaintArgs : NativeControlPaintArgs {
		public string ClassName;
		public int Part, PartState;
		public bool Vertical;
		public NativeControlAdvPaintArgs(Graphics g, Rectangle bounds, ButtonPredefines kind, ButtonStates state, Brush backBrush, bool enabled, string className, int part, int partState, bool vertical)
			: base(g, bounds, kind, state, backBrush, enabled) {
			ClassName = className; Part = part; PartState = partState; Vertical = vertical;
		}
	}

	/// <summary>
	/// Draws buttons, check marks and scroll bar parts the way the system draws its own controls.
	/// DrawControl returns the area inside the drawn frame.
	/// </summary>
	public class NativeControlPaint {
		public static readonly NativeControlPaint Default = new NativeControlPaint();
		const int FrameWidth = 2;
		static ButtonState ToButtonState(NativeControlPaintArgs args) {
			ButtonState res = ButtonState.Normal;
			if(args.State == ButtonStates.Pressed || args.State == ButtonStates.Checked) res |= ButtonState.Pushed;
			if(!args.Enabled) res |= ButtonState.Inactive;
			return res;
		}
		public static Rectangle DrawControl(NativeControlPaintArgs args) {
			Graphics g = args.Graphics;
			Rectangle r = args.Bounds;
			args.KindDrawn = false;
			if(g == null || r.Width <= 0 || r.Height <= 0) return r;
			ButtonState bs = ToButtonState(args);
			NativeCheckControlPaintArgs check = args as NativeCheckControlPaintArgs;
			if(check != null) {
				bs &= ~ButtonState.Pushed;
				if(check.CheckState == CheckState.Checked) bs |= ButtonState.Checked;
				if(check.CheckState == CheckState.Indeterminate) bs |= ButtonState.Checked | ButtonState.Inactive;
				if(args.State == ButtonStates.Pressed) bs |= ButtonState.Pushed;
				if(args.Kind == ButtonPredefines.MdiMaximize) ControlPaint.DrawRadioButton(g, r, bs);
				else ControlPaint.DrawCheckBox(g, r, bs);
				args.KindDrawn = true;
				return r;
			}
			NativeControlAdvPaintArgs adv = args as NativeControlAdvPaintArgs;
			if(adv != null && adv.ClassName == "ScrollBar") {
				switch(adv.Part) {
					case 2: case 3:
						ControlPaint.DrawButton(g, r, bs);
						break;
					case 4: case 5: case 6: case 7:
						g.FillRectangle(adv.State == ButtonStates.Pressed ? SystemBrushes.ControlDark : SystemBrushes.ControlLight, r);
						break;
				}
				args.KindDrawn = true;
				return r;
			}
			switch(args.Kind) {
				case ButtonPredefines.Combo:
					ControlPaint.DrawComboButton(g, r, bs);
					args.KindDrawn = true;
					return r;
				case ButtonPredefines.Up:
				case ButtonPredefines.UpScroll:
					ControlPaint.DrawScrollButton(g, r, ScrollButton.Up, bs);
					args.KindDrawn = true;
					return r;
				case ButtonPredefines.Down:
				case ButtonPredefines.DownScroll:
					ControlPaint.DrawScrollButton(g, r, ScrollButton.Down, bs);
					args.KindDrawn = true;
					return r;
				case ButtonPredefines.Left:
					ControlPaint.DrawScrollButton(g, r, ScrollButton.Left, bs);
					args.KindDrawn = true;
					return r;
				case ButtonPredefines.Right:
					ControlPaint.DrawScrollButton(g, r, ScrollButton.Right, bs);
					args.KindDrawn = true;
					return r;
				case ButtonPredefines.MdiMinimize:
					ControlPaint.DrawCaptionButton(g, r, CaptionButton.Minimize, bs);
					args.KindDrawn = true;
					return r;
				case ButtonPredefines.MdiMaximize:
					ControlPaint.DrawCaptionButton(g, r, CaptionButton.Maximize, bs);
					args.KindDrawn = true;
					return r;
			}
			ControlPaint.DrawButton(g, r, bs);
			r.Inflate(-FrameWidth, -FrameWidth);
			return r;
		}
		/// <summary>
		/// Bounds of a button whose content has the size of args.Bounds.
		/// </summary>
		public Rectangle CalcButtonBounds(NativeControlPaintArgs args) {
			Rectangle r = args.Bounds;
			r.Inflate(FrameWidth + 1, FrameWidth + 1);
			r.Offset(FrameWidth + 1, FrameWidth + 1);
			return r;
		}
		/// <summary>
		/// Smallest size of a button the system draws with its own symbol.
		/// </summary>
		public Size CalcButtonMinSize(NativeControlPaintArgs args) {
			return new Size(SystemInformation.VerticalScrollBarWidth, Math.Max(args.Bounds.Height, SystemInformation.HorizontalScrollBarHeight));
		}
	}
}
