/*
 * Lists SSP records from SspDS, filtered by the search text, and opens frmSsp_detail as a modal
 * dialog to add or edit a record. The base list reads the grid again after each dialog closes.
 * Grid column 0 holds RSEQNO and column 1 holds RUID; the detail form and the lookup mode both
 * depend on that order.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using APPBASE.Models;

namespace APPBASE.View
{
    public class frmSsp_list : frmBaseLIST
    {
        private System.ComponentModel.IContainer components = null;
        SspDS oDS = new SspDS();

        public frmSsp_list()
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
            // frmSsp_list
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(763, 387);
            this.Name = "frmSsp_list";
            this.Text = "SSP";
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        public override void New()
        {
            using (frmSsp_detail f = new frmSsp_detail())
            {
                // The detail form's Load then opens empty through New.
                f.IS_NEW = true;
                f.ShowDialog();
            }
        }

        public override void View()
        {
            // The search text is passed exactly as typed; an empty box gives an empty filter
            // string.
            gridList.DataSource = oDS.getDatalistgrid(txtFilter.Text);

            // Ssp_ListgridVM positions 2 and 3: DTA_STS and SEARCH_VALUE.
            gridList.Columns[2].Visible = false;
            gridList.Columns[3].Visible = false;
        }

        public override void Viewdetail()
        {
            using (frmSsp_detail f = new frmSsp_detail())
            {
                f.IS_NEW = false;
                // A row with 12 in column 0 opens at RSEQNO 12; the detail's Load reads the record
                // by RUID, and its arrows step on from 12.
                f.RSEQNO = Convert.ToInt32(gridList[0, gridList.CurrentRow.Index].Value);
                f.RUID = gridList[1, gridList.CurrentRow.Index].Value.ToString();
                f.ShowDialog();
            }
        }
    }
}
