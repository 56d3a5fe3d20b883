/*
 * Gives list forms their toolbar, filter box and read-only, single-row grid. Reading (View),
 * adding (New) and opening (Viewdetail) are left to subclass overrides that do nothing here. Every
 * path that may change data calls View again afterwards. In lookup mode the chosen key is returned
 * through RUID for the caller to read after the form closes.
 */
using System;
using System.Windows.Forms;

namespace APPBASE.View
{
    /// <summary>
    /// Base of the list forms: a search field over a grid. A list shows its rows on opening and on
    /// "Cari" (or Enter in the search field). "Baru" and "Ubah" (or a double click on a row) open the
    /// detail form, after which the list is read again. Opened with AS_LOOKUP, "Pilih" (or a double
    /// click) takes the RUID of the current row, grid column 1, and closes the list.
    /// </summary>
    public class frmBaseLIST : Form
    {
        private System.ComponentModel.IContainer components = null;
        private Panel pnlToolbar;
        private Label lblFilter;
        /// <summary>
        /// Protected so subclasses can read the filter and bind the grid.
        /// </summary>
        protected TextBox txtFilter;
        private Button cmdView;
        private Button cmdNew;
        private Button cmdDetail;
        private Button cmdSelect;
        private Button cmdClose;
        protected DataGridView gridList;

        /// <summary>
        /// Must be set before the form is shown; Load reads it once to show or hide "Pilih".
        /// </summary>
        public bool AS_LOOKUP { get; set; }
        /// <summary>
        /// Output of lookup mode; it stays null if the list closes without a choice.
        /// </summary>
        public string RUID { get; set; }

        public frmBaseLIST()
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
            this.pnlToolbar = new System.Windows.Forms.Panel();
            this.lblFilter = new System.Windows.Forms.Label();
            this.txtFilter = new System.Windows.Forms.TextBox();
            this.cmdView = new System.Windows.Forms.Button();
            this.cmdNew = new System.Windows.Forms.Button();
            this.cmdDetail = new System.Windows.Forms.Button();
            this.cmdSelect = new System.Windows.Forms.Button();
            this.cmdClose = new System.Windows.Forms.Button();
            this.gridList = new System.Windows.Forms.DataGridView();
            this.pnlToolbar.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gridList)).BeginInit();
            this.SuspendLayout();
            // 
            // pnlToolbar
            // 
            this.pnlToolbar.Controls.Add(this.lblFilter);
            this.pnlToolbar.Controls.Add(this.txtFilter);
            this.pnlToolbar.Controls.Add(this.cmdView);
            this.pnlToolbar.Controls.Add(this.cmdNew);
            this.pnlToolbar.Controls.Add(this.cmdDetail);
            this.pnlToolbar.Controls.Add(this.cmdSelect);
            this.pnlToolbar.Controls.Add(this.cmdClose);
            this.pnlToolbar.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlToolbar.Name = "pnlToolbar";
            this.pnlToolbar.Size = new System.Drawing.Size(563, 33);
            // 
            // lblFilter
            // 
            this.lblFilter.AutoSize = true;
            this.lblFilter.Location = new System.Drawing.Point(6, 10);
            this.lblFilter.Name = "lblFilter";
            this.lblFilter.Text = "Cari : ";
            // 
            // txtFilter
            // 
            this.txtFilter.Location = new System.Drawing.Point(45, 6);
            this.txtFilter.Name = "txtFilter";
            this.txtFilter.Size = new System.Drawing.Size(170, 20);
            this.txtFilter.TabIndex = 0;
            this.txtFilter.KeyDown += new System.Windows.Forms.KeyEventHandler(this.txtFilter_KeyDown);
            // 
            // cmdView
            // 
            this.cmdView.Location = new System.Drawing.Point(220, 5);
            this.cmdView.Name = "cmdView";
            this.cmdView.Size = new System.Drawing.Size(60, 23);
            this.cmdView.TabIndex = 1;
            this.cmdView.Text = "Cari";
            this.cmdView.Click += new System.EventHandler(this.cmdView_Click);
            // 
            // cmdNew
            // 
            this.cmdNew.Location = new System.Drawing.Point(290, 5);
            this.cmdNew.Name = "cmdNew";
            this.cmdNew.Size = new System.Drawing.Size(60, 23);
            this.cmdNew.TabIndex = 2;
            this.cmdNew.Text = "Baru";
            this.cmdNew.Click += new System.EventHandler(this.cmdNew_Click);
            // 
            // cmdDetail
            // 
            this.cmdDetail.Location = new System.Drawing.Point(355, 5);
            this.cmdDetail.Name = "cmdDetail";
            this.cmdDetail.Size = new System.Drawing.Size(60, 23);
            this.cmdDetail.TabIndex = 3;
            this.cmdDetail.Text = "Ubah";
            this.cmdDetail.Click += new System.EventHandler(this.cmdDetail_Click);
            // 
            // cmdSelect
            // 
            this.cmdSelect.Location = new System.Drawing.Point(420, 5);
            this.cmdSelect.Name = "cmdSelect";
            this.cmdSelect.Size = new System.Drawing.Size(60, 23);
            this.cmdSelect.TabIndex = 4;
            this.cmdSelect.Text = "Pilih";
            this.cmdSelect.Visible = false;
            this.cmdSelect.Click += new System.EventHandler(this.cmdSelect_Click);
            // 
            // cmdClose
            // 
            this.cmdClose.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.cmdClose.Location = new System.Drawing.Point(497, 5);
            this.cmdClose.Name = "cmdClose";
            this.cmdClose.Size = new System.Drawing.Size(60, 23);
            this.cmdClose.TabIndex = 5;
            this.cmdClose.Text = "Tutup";
            this.cmdClose.Click += new System.EventHandler(this.cmdClose_Click);
            // 
            // gridList
            // 
            this.gridList.AllowUserToAddRows = false;
            this.gridList.AllowUserToDeleteRows = false;
            this.gridList.Dock = System.Windows.Forms.DockStyle.Fill;
            this.gridList.MultiSelect = false;
            this.gridList.Name = "gridList";
            this.gridList.ReadOnly = true;
            this.gridList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.gridList.TabIndex = 6;
            this.gridList.CellDoubleClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.gridList_CellDoubleClick);
            // 
            // frmBaseLIST
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(563, 287);
            this.Controls.Add(this.gridList);
            this.Controls.Add(this.pnlToolbar);
            this.Name = "frmBaseLIST";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Daftar";
            this.Load += new System.EventHandler(this.frmBaseLIST_Load);
            this.pnlToolbar.ResumeLayout(false);
            this.pnlToolbar.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gridList)).EndInit();
            this.ResumeLayout(false);
        }

        public virtual void New()
        {
        }

        public virtual void View()
        {
        }

        public virtual void Viewdetail()
        {
        }

        private void frmBaseLIST_Load(object sender, EventArgs e)
        {
            this.cmdSelect.Visible = AS_LOOKUP;
            View();
        }

        private void txtFilter_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Enter)
                View();
        }

        private void cmdView_Click(object sender, EventArgs e)
        {
            View();
        }

        private void cmdNew_Click(object sender, EventArgs e)
        {
            New();
            // In the subclass, New shows a modal dialog, so this View runs after that dialog
            // closes and picks up new rows.
            View();
        }

        private void cmdDetail_Click(object sender, EventArgs e)
        {
            // With an empty grid there is no current row, so nothing opens.
            if (gridList.CurrentRow == null)
                return;
            Viewdetail();
            View();
        }

        private void cmdSelect_Click(object sender, EventArgs e)
        {
            if (gridList.CurrentRow == null)
                return;
            // Column 1 must hold the RUID, as in the rows frmSsp_list binds.
            RUID = gridList[1, gridList.CurrentRow.Index].Value.ToString();
            Close();
        }

        private void gridList_CellDoubleClick(object sender, DataGridViewCellEventArgs e)
        {
            // A RowIndex of -1 means the column header, so double-clicking a header does nothing.
            if (e.RowIndex < 0)
                return;
            if (AS_LOOKUP)
                cmdSelect_Click(sender, e);
            else
                cmdDetail_Click(sender, e);
        }

        private void cmdClose_Click(object sender, EventArgs e)
        {
            Close();
        }
    }
}
