/*
 * Sends pointer and key events to the X server through XTEST and then drains the Windows Forms
 * message queue, so the caller sees the form after it has handled the input. The display
 * connection opens on first use and stays in a static field. Each input call flushes the Xlib
 * buffer before pumping.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Threading;
using System.Windows.Forms;

namespace DorleMex.XtraBars.Tests {
	/// <summary>
	/// Real pointer and key input through the X server's XTEST extension (Xvfb has it), so that a
	/// click reaches the bars the way a user's does.
	/// </summary>
	static class XInput {
		[DllImport("libX11.so.6")] static extern IntPtr XOpenDisplay(string name);
		[DllImport("libX11.so.6")] static extern int XFlush(IntPtr display);
		[DllImport("libX11.so.6")] static extern int XKeysymToKeycode(IntPtr display, IntPtr keysym);
		[DllImport("libXtst.so.6")] static extern int XTestFakeMotionEvent(IntPtr display, int screen, int x, int y, IntPtr delay);
		[DllImport("libXtst.so.6")] static extern int XTestFakeButtonEvent(IntPtr display, uint button, bool press, IntPtr delay);
		[DllImport("libXtst.so.6")] static extern int XTestFakeKeyEvent(IntPtr display, uint keycode, bool press, IntPtr delay);
		static IntPtr display;
		static IntPtr Display {
			get {
				// A null name makes Xlib use the DISPLAY environment variable; a failed open
				// leaves the field zero, so the next access tries again.
				if(display == IntPtr.Zero) display = XOpenDisplay(null);
				return display;
			}
		}
		public static void Pump() {
			// Twelve rounds of DoEvents with 15 ms sleeps, about 180 ms, leave time for the events
			// to arrive and for the messages they trigger.
			for(int i = 0; i < 12; i++) {
				Application.DoEvents();
				Thread.Sleep(15);
			}
		}
		public static void MoveTo(Point screen) {
			// Screen -1 moves the pointer on the current screen.
			XTestFakeMotionEvent(Display, -1, screen.X, screen.Y, IntPtr.Zero);
			XFlush(Display);
			Pump();
		}
		public static void Click(Point screen) {
			MoveTo(screen);
			XTestFakeButtonEvent(Display, 1, true, IntPtr.Zero);
			XFlush(Display);
			// Pumping between press and release lets the press be handled on its own.
			Pump();
			XTestFakeButtonEvent(Display, 1, false, IntPtr.Zero);
			XFlush(Display);
			Pump();
		}
		public static void DoubleClick(Point screen) {
			MoveTo(screen);
			// No pump between the two clicks, so they arrive close enough together to count as a
			// double click.
			for(int i = 0; i < 2; i++) {
				XTestFakeButtonEvent(Display, 1, true, IntPtr.Zero);
				XTestFakeButtonEvent(Display, 1, false, IntPtr.Zero);
			}
			XFlush(Display);
			Pump();
		}
		/// <summary>
		/// Presses the keys of an X keysym, with Control held when asked.
		/// </summary>
		public static void Key(int keysym, bool control) {
			// Keysyms are mapped to keycodes of the current keymap; Control is pressed before the
			// key and released after it.
			uint ctrl = (uint)XKeysymToKeycode(Display, (IntPtr)0xffe3);
			uint code = (uint)XKeysymToKeycode(Display, (IntPtr)keysym);
			if(control) XTestFakeKeyEvent(Display, ctrl, true, IntPtr.Zero);
			XTestFakeKeyEvent(Display, code, true, IntPtr.Zero);
			XTestFakeKeyEvent(Display, code, false, IntPtr.Zero);
			if(control) XTestFakeKeyEvent(Display, ctrl, false, IntPtr.Zero);
			XFlush(Display);
			Pump();
		}
	}
}
