/*
 * A list form over frmBaseLIST. View fills the grid from AkunDS using the filter text and hides
 * two columns. New and Viewdetail open frmAkun_detail as a modal dialog: empty for a new entry, or
 * keyed by grid columns 0 and 1 of the current row.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using APPBASE.Models;

namespace APPBASE.View
{
    public class frmAkun_list : frmBaseLIST
    {
        private System.ComponentModel.IContainer components = null;
        /// <summary>
        /// A single data source is created with the form and reused by every View call.
        /// </summary>
        AkunDS oDS = new AkunDS();
        public frmAkun_list()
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
            this.SuspendLayout();
            // 
            // frmAkun_list
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(563, 287);
            this.Name = "frmAkun_list";
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        public override void New()
        {
            // The using block disposes the dialog once ShowDialog returns. The grid is not rebound
            // here, so new data shows only after View runs again.
            using (frmAkun_detail f = new frmAkun_detail())
            {
                f.IS_NEW = true;
                f.ShowDialog();
            }
        }

        public override void View()
        {
            gridList.DataSource = oDS.getDatalist(txtFilter.Text);

            // The hidden columns are picked by position, so the returned data needs at least nine
            // columns in a fixed order. Any column with index 8 or higher must exist, or the
            // indexer throws.
            gridList.Columns[2].Visible = false;
            gridList.Columns[8].Visible = false;
        }

        public override void Viewdetail()
        {
            using (frmAkun_detail f = new frmAkun_detail())
            {
                f.IS_NEW = false;
                // This needs a current row, because CurrentRow null throws here. Column 0 supplies
                // RSEQNO and column 1 supplies RUID.
                f.RSEQNO = Convert.ToInt32(gridList[0, gridList.CurrentRow.Index].Value);
                f.RUID = gridList[1, gridList.CurrentRow.Index].Value.ToString();
                f.ShowDialog();
            }
        }
    }
}
