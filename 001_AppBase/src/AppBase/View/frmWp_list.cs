/*
 * A list form over frmBaseLIST titled Wajib Pajak. View binds the grid to WpDS.getDatalistgrid
 * with the filter text and hides columns 2 and 3. New and Viewdetail open frmWp_detail as a modal
 * dialog, either blank or keyed by the current row's columns 0 and 1.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using APPBASE.Models;

namespace APPBASE.View
{
    public class frmWp_list : frmBaseLIST
    {
        private System.ComponentModel.IContainer components = null;
        /// <summary>
        /// One data source instance lives as long as the form and serves every refresh.
        /// </summary>
        WpDS oDS = new WpDS();

        public frmWp_list()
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
            // frmWp_list
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(563, 287);
            this.Name = "frmWp_list";
            this.Text = "Wajib Pajak";
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        public override void New()
        {
            using (frmWp_detail f = new frmWp_detail())
            {
                f.IS_NEW = true;
                // The dialog is disposed after it closes. The list is not refreshed here, so View
                // must run again to show changes.
                f.ShowDialog();
            }
        }

        public override void View()
        {
            gridList.DataSource = oDS.getDatalistgrid(txtFilter.Text);

            // Columns are hidden by index after each binding, so the returned data must keep at
            // least four columns in this order.
            gridList.Columns[2].Visible = false;
            gridList.Columns[3].Visible = false;
        }

        public override void Viewdetail()
        {
            using (frmWp_detail f = new frmWp_detail())
            {
                f.IS_NEW = false;
                // This requires a selected row, because a null CurrentRow throws. Column 0 gives
                // RSEQNO and column 1 gives RUID to the detail form.
                f.RSEQNO = Convert.ToInt32(gridList[0, gridList.CurrentRow.Index].Value);
                f.RUID = gridList[1, gridList.CurrentRow.Index].Value.ToString();
                f.ShowDialog();
            }
        }
    }
}
