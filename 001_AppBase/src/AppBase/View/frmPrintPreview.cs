/*
 * Hosts a CrystalReportViewer that fills a 760 by 600 window centred on its parent.
 */
using System.Windows.Forms;
using CrystalDecisions.Windows.Forms;

namespace APPBASE.View
{
    /// <summary>
    /// Shows a report: the caller sets crystalReportViewer1.ReportSource.
    /// </summary>
    public class frmPrintPreview : Form
    {
        private System.ComponentModel.IContainer components = null;
        /// <summary>
        /// A public field so the code that opens the form can set the report before showing it.
        /// </summary>
        public CrystalReportViewer crystalReportViewer1;

        public frmPrintPreview()
        {
            InitializeComponent();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.crystalReportViewer1 = new CrystalDecisions.Windows.Forms.CrystalReportViewer();
            this.SuspendLayout();
            // 
            // crystalReportViewer1
            // 
            this.crystalReportViewer1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.crystalReportViewer1.Name = "crystalReportViewer1";
            // 
            // frmPrintPreview
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(760, 600);
            this.Controls.Add(this.crystalReportViewer1);
            this.Name = "frmPrintPreview";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Pratinjau";
            this.ResumeLayout(false);
        }
    }
}
