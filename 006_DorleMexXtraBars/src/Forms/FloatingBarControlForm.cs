/*
 * Makes the bar form a floating toolbar window: it turns on the title bar and edge sizing, starts
 * bar moving when a drag begins, and keeps the bar's stored float location and size in step with
 * the window. The stored float size excludes the frame, and CalcSizeByWidth adds the frame back
 * when rebuilding the window from it.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using DorleMex.XtraBars;
using DorleMex.XtraBars.Objects;
using DorleMex.XtraBars.ViewInfo;
using DorleMex.XtraBars.Controls;
using DorleMex.XtraBars.Painters;
using DorleMex.Utils;
using DorleMex.Utils.Win;

namespace DorleMex.XtraBars.Forms {
	[ToolboxItem(false)]
	public class FloatingBarControlForm : BarControlForm {
		protected override bool IsNeedTitleBar { get { return true; } }
		protected override bool CanDragged(MouseEventArgs e) { return this.BarControl == null || !this.BarControl.IsRequiredMouseDown(e); }
		public override bool ShowTitleBar { get { return true; } }
		protected override bool CanSized { get { return true; } }
		internal new FloatFormBarControl BarControl { get { return (FloatFormBarControl)this.barControl; } }
		internal FloatingBarControlForm(CustomBarControl aBarControl) : base(aBarControl) { this.painter = new FloatingBarControlFormPainter(); Location = BarControl.FloatLocation; Visible = true; }
		protected override Size CalcSizeByHeight(int width, int heightDelta) { Size sz = BarControl.CalcSizeByHeight(width, heightDelta); CalcFormSize(ref sz, true); return sz; }
		protected override CustomViewInfo CreateViewInfo() { return new FloatingBarControlFormViewInfo(BarControl.Manager.DrawParameters); }
		protected override void DraggingChanged() { if(IsFormDragging && BarControl.Bar != null) BarControl.Bar.StartMoving(this); else base.DraggingChanged(); }
		/// <summary>
		/// A location whose X equals zeroPoint.X, as set when Dispose parks the form, isn't
		/// recorded as the float location.
		/// </summary>
		protected override void OnMove(EventArgs e) { base.OnMove(e); if(Location.X != BarManager.zeroPoint.X) SetDockObjectFloatLocation(Location); }
		protected virtual void SetDockObjectFloatLocation(Point p) { if(BarControl.Bar != null) BarControl.Bar.floatLocation = p; }
		protected override Size CalcSizeByWidth(int width) {
			// A width of -1 means restore: the stored float width is used when one exists,
			// otherwise -1 goes to the bar unchanged.
			if(width == -1 && BarControl.Bar != null) {
				if(BarControl.Bar.FloatSize.IsEmpty) width = -1;
				else width = BarControl.Bar.FloatSize.Width;
			}
			Size sz = BarControl.CalcSize(width); CalcFormSize(ref sz, true); return sz;
		}
		/// <summary>
		/// The float size is stored as client size minus frame; a 106x60 client with a 6x20 minimum
		/// stores 100x40.
		/// </summary>
		protected override void UpdateViewInfo() { base.UpdateViewInfo(); if(BarControl.Bar != null) { BarControl.Bar.floatSize = ClientSize; Size sz = BarControl.Bar.floatSize; CalcFormSize(ref sz, false); BarControl.Bar.floatSize = sz; } }
	}
}
