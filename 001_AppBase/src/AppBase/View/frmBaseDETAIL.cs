/*
 * Holds the state every detail form shares, IS_NEW, RSEQNO and RUID. It routes each toolbar click
 * to a virtual hook that does nothing here, so a subclass supplies all the data work. IS_NEW is
 * the mode switch: Load, Save, Delete and the browse buttons read or set it, so the subclass hooks
 * need not track whether the shown record is stored.
 */
using System;
using System.Windows.Forms;

namespace APPBASE.View
{
    /// <summary>
    /// Base of the detail forms: a button bar over the fields. Opened with IS_NEW the form starts
    /// empty (New), otherwise it shows the record RUID (viewData). "Simpan" builds the view model
    /// from the screen (setVM) and stores it as a new record (Create) or over the shown one
    /// (Update). "Hapus" deletes the shown record after a question and empties the form. The arrows
    /// browse the records by sequence number; "Cetak" and "Pratinjau" print and preview.
    /// </summary>
    public class frmBaseDETAIL : Form
    {
        private System.ComponentModel.IContainer components = null;
        private Panel pnlToolbar;
        private Button cmdNew;
        private Button cmdSave;
        private Button cmdDelete;
        private Button cmdFirst;
        private Button cmdPrevious;
        private Button cmdNext;
        private Button cmdLast;
        private Button cmdPrint;
        private Button cmdPrintPreview;
        private Button cmdClose;

        /// <summary>
        /// Set by the opener before the form is shown; afterwards only the handlers below change
        /// it.
        /// </summary>
        public bool IS_NEW { get; set; }
        /// <summary>
        /// The subclass hooks set RSEQNO and RUID; the base reads only RUID, in browsed.
        /// </summary>
        public int? RSEQNO { get; set; }
        public string RUID { get; set; }

        public frmBaseDETAIL()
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

        /// <summary>
        /// Every button sits at top 5 with height 23; only its left edge and width differ.
        /// pnlToolbar must already exist when this is called.
        /// </summary>
        private Button newButton(string psName, string psText, int pnLeft, int pnWidth, EventHandler poClick)
        {
            Button loButton = new Button();
            loButton.Name = psName;
            loButton.Text = psText;
            loButton.Location = new System.Drawing.Point(pnLeft, 5);
            loButton.Size = new System.Drawing.Size(pnWidth, 23);
            loButton.Click += poClick;
            this.pnlToolbar.Controls.Add(loButton);
            return loButton;
        }

        private void InitializeComponent()
        {
            this.pnlToolbar = new System.Windows.Forms.Panel();
            this.pnlToolbar.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlToolbar
            // 
            this.pnlToolbar.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlToolbar.Name = "pnlToolbar";
            this.pnlToolbar.Size = new System.Drawing.Size(563, 33);
            this.cmdNew = newButton("cmdNew", "Baru", 6, 50, this.cmdNew_Click);
            this.cmdSave = newButton("cmdSave", "Simpan", 58, 55, this.cmdSave_Click);
            this.cmdDelete = newButton("cmdDelete", "Hapus", 115, 50, this.cmdDelete_Click);
            this.cmdFirst = newButton("cmdFirst", "|<", 175, 30, this.cmdFirst_Click);
            this.cmdPrevious = newButton("cmdPrevious", "<", 207, 30, this.cmdPrevious_Click);
            this.cmdNext = newButton("cmdNext", ">", 239, 30, this.cmdNext_Click);
            this.cmdLast = newButton("cmdLast", ">|", 271, 30, this.cmdLast_Click);
            this.cmdPrint = newButton("cmdPrint", "Cetak", 311, 50, this.cmdPrint_Click);
            this.cmdPrintPreview = newButton("cmdPrintPreview", "Pratinjau", 363, 65, this.cmdPrintPreview_Click);
            this.cmdClose = newButton("cmdClose", "Tutup", 438, 50, this.cmdClose_Click);
            // 
            // frmBaseDETAIL
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(563, 392);
            this.Controls.Add(this.pnlToolbar);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.Name = "frmBaseDETAIL";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Load += new System.EventHandler(this.frmBaseDETAIL_Load);
            this.pnlToolbar.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        public virtual void New()
        {
        }

        public virtual void Create()
        {
        }

        /// <summary>
        /// "new" hides Control.Update, so a call through a Control reference still repaints the
        /// control instead of reaching this hook.
        /// </summary>
        public new virtual void Update()
        {
        }

        public virtual void Delete()
        {
        }

        public virtual void viewData()
        {
        }

        public virtual void Print()
        {
        }

        public virtual void PrintPreview()
        {
        }

        public virtual void setVM()
        {
        }

        public virtual void setFieldmaping()
        {
        }

        public virtual void First()
        {
        }

        public virtual void Previous()
        {
        }

        public virtual void Next()
        {
        }

        public virtual void Last()
        {
        }

        /// <summary>
        /// IS_NEW, and RUID for an existing record, must be set before the form is shown.
        /// </summary>
        private void frmBaseDETAIL_Load(object sender, EventArgs e)
        {
            if (IS_NEW)
                New();
            else
                viewData();
        }

        private void cmdNew_Click(object sender, EventArgs e)
        {
            // After New, the next save runs Create.
            New();
            IS_NEW = true;
        }

        private void cmdSave_Click(object sender, EventArgs e)
        {
            // setVM runs first because Create and Update send the view model built from the
            // screen.
            setVM();
            if (IS_NEW)
            {
                Create();
                // After a create the form holds a stored record, so later saves update it.
                IS_NEW = false;
            }
            else
            {
                Update();
            }
        }

        private void cmdDelete_Click(object sender, EventArgs e)
        {
            // A new record has nothing stored, so nothing is asked; answering No also cancels.
            if (IS_NEW || MessageBox.Show("Hapus data ini?", this.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) != DialogResult.Yes)
                return;
            Delete();
            // After deleting, the form is left empty and in new mode.
            New();
            IS_NEW = true;
        }

        /// <summary>
        /// After browsing, the form shows a stored record unless none was found.
        /// </summary>
        private void browsed()
        {
            // RUID stays null only if no record was ever loaded; in that case IS_NEW is left as it
            // was.
            if (RUID != null)
                IS_NEW = false;
        }

        private void cmdFirst_Click(object sender, EventArgs e)
        {
            First();
            // browsed must run after the hook, because it reads the RUID that the hook just set.
            browsed();
        }

        private void cmdPrevious_Click(object sender, EventArgs e)
        {
            Previous();
            browsed();
        }

        private void cmdNext_Click(object sender, EventArgs e)
        {
            Next();
            browsed();
        }

        private void cmdLast_Click(object sender, EventArgs e)
        {
            Last();
            browsed();
        }

        private void cmdPrint_Click(object sender, EventArgs e)
        {
            Print();
        }

        private void cmdPrintPreview_Click(object sender, EventArgs e)
        {
            PrintPreview();
        }

        private void cmdClose_Click(object sender, EventArgs e)
        {
            Close();
        }
    }
}
