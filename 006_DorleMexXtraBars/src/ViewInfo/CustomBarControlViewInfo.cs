/*
 * Holds layout state for one bar control: its bar rectangle and owning control. Its virtual
 * lookup, sizing and region methods return empty defaults (null, zero, Size.Empty) until a derived
 * view info overrides them. Brush and orientation are read from the control on every access.
 */
using System.Drawing;
using DorleMex.XtraBars.Controls;
using DorleMex.XtraEditors.Repository;
namespace DorleMex.XtraBars.ViewInfo {
    public class CustomBarControlViewInfo : CustomViewInfo {
        public Rectangle BarRect;
        public CustomBarControl BarControl;
        public CustomBarControlViewInfo(BarDrawParameters parameters, CustomBarControl bar) : base(parameters) { 
            this.BarControl = bar;
            Clear();
        }
        internal virtual BarLinkViewInfo GetNextLinkViewInfo(BarItemLink link) { return null; }
        public virtual BarLinkViewInfo GetLinkViewInfo(BarItemLink link, LinkViewInfoRange infoRange) { return null; }
        public virtual BarLinkViewInfo GetLinkViewInfoByPoint(Point p, bool includeSeparator) { return null; }
        /// <summary>
        /// The constructor also calls this, so BarRect starts as Rectangle.Empty before any layout
        /// runs.
        /// </summary>
        public override void Clear() {
            BarRect = Rectangle.Empty;
            base.Clear();
        }
        internal virtual int CalcMinWidth(Graphics g, object sourceObject) { return 0; }
        internal virtual Size CalcMinSize(Graphics g, object sourceObject) { return Size.Empty; }
        public virtual Size CalcBarSize(Graphics g, object sourceObject, int width) { return Size.Empty;  }
        public virtual Region GetBarLinksRegion(object sourceObject) { return null; }
        /// <summary>
        /// Not cached, so a null control given to the constructor makes this throw on first read.
        /// </summary>
        public virtual Brush BarBackBrush { get { return BarControl.BarBackBrushCore; } }
        public virtual bool IsVertical { get { return BarControl.Vertical; } }
    }
}
