namespace APPBASE
{
    partial class frmMain
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.menuStrip1 = new System.Windows.Forms.MenuStrip();
            this.pendataanToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.wajibPajakToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.kodeAkunDanSetoranToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.sSPToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.keluarToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.label1 = new System.Windows.Forms.Label();
            this.menuStrip1.SuspendLayout();
            this.SuspendLayout();
            // 
            // menuStrip1
            // 
            this.menuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.pendataanToolStripMenuItem});
            this.menuStrip1.Location = new System.Drawing.Point(0, 0);
            this.menuStrip1.Name = "menuStrip1";
            this.menuStrip1.Size = new System.Drawing.Size(818, 24);
            this.menuStrip1.TabIndex = 1;
            this.menuStrip1.Text = "menuStrip1";
            // 
            // pendataanToolStripMenuItem
            // 
            this.pendataanToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.wajibPajakToolStripMenuItem,
            this.kodeAkunDanSetoranToolStripMenuItem,
            this.sSPToolStripMenuItem,
            this.keluarToolStripMenuItem});
            this.pendataanToolStripMenuItem.Name = "pendataanToolStripMenuItem";
            this.pendataanToolStripMenuItem.Size = new System.Drawing.Size(88, 20);
            this.pendataanToolStripMenuItem.Text = "Menu Utama";
            // 
            // wajibPajakToolStripMenuItem
            // 
            this.wajibPajakToolStripMenuItem.Name = "wajibPajakToolStripMenuItem";
            this.wajibPajakToolStripMenuItem.Size = new System.Drawing.Size(198, 22);
            this.wajibPajakToolStripMenuItem.Text = "Wajib Pajak";
            this.wajibPajakToolStripMenuItem.Click += new System.EventHandler(this.wajibPajakToolStripMenuItem_Click);
            // 
            // kodeAkunDanSetoranToolStripMenuItem
            // 
            this.kodeAkunDanSetoranToolStripMenuItem.Name = "kodeAkunDanSetoranToolStripMenuItem";
            this.kodeAkunDanSetoranToolStripMenuItem.Size = new System.Drawing.Size(198, 22);
            this.kodeAkunDanSetoranToolStripMenuItem.Text = "Kode Akun dan Setoran";
            this.kodeAkunDanSetoranToolStripMenuItem.Click += new System.EventHandler(this.kodeAkunDanSetoranToolStripMenuItem_Click);
            // 
            // sSPToolStripMenuItem
            // 
            this.sSPToolStripMenuItem.Name = "sSPToolStripMenuItem";
            this.sSPToolStripMenuItem.Size = new System.Drawing.Size(198, 22);
            this.sSPToolStripMenuItem.Text = "SSP";
            this.sSPToolStripMenuItem.Click += new System.EventHandler(this.sSPToolStripMenuItem_Click);
            // 
            // keluarToolStripMenuItem
            // 
            this.keluarToolStripMenuItem.Name = "keluarToolStripMenuItem";
            this.keluarToolStripMenuItem.Size = new System.Drawing.Size(198, 22);
            this.keluarToolStripMenuItem.Text = "Keluar";
            this.keluarToolStripMenuItem.Click += new System.EventHandler(this.keluarToolStripMenuItem_Click);
            // 
            // label1
            // 
            this.label1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.label1.Font = new System.Drawing.Font("Verdana", 25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label1.Location = new System.Drawing.Point(0, 24);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(818, 294);
            this.label1.TabIndex = 3;
            this.label1.Text = "Jalankan LICGetter.exe dan Tweet Result ke @jalsanor untuk mendapatkan LIC.txt yang valid";
            this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.label1.UseMnemonic = false;
            // 
            // frmMain
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(818, 318);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.menuStrip1);
            this.IsMdiContainer = true;
            this.MainMenuStrip = this.menuStrip1;
            this.Name = "frmMain";
            this.Text = "Aplikasi SSP Ver. 2.0";
            this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
            this.menuStrip1.ResumeLayout(false);
            this.menuStrip1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.MenuStrip menuStrip1;
        private System.Windows.Forms.ToolStripMenuItem pendataanToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem wajibPajakToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem kodeAkunDanSetoranToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem sSPToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem keluarToolStripMenuItem;
        private System.Windows.Forms.Label label1;
    }
}
