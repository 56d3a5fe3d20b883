namespace APPBASE.View
{
    partial class frmAkun_detail
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.label1 = new System.Windows.Forms.Label();
            this.KODE_AKUN = new System.Windows.Forms.TextBox();
            this.label2 = new System.Windows.Forms.Label();
            this.AKUN_PAJAK = new System.Windows.Forms.TextBox();
            this.label3 = new System.Windows.Forms.Label();
            this.KODE_SETORAN = new System.Windows.Forms.TextBox();
            this.label4 = new System.Windows.Forms.Label();
            this.JENIS_SETORAN = new System.Windows.Forms.TextBox();
            this.label5 = new System.Windows.Forms.Label();
            this.KETERANGAN = new System.Windows.Forms.RichTextBox();
            this.groupBox1.SuspendLayout();
            this.SuspendLayout();
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.label1);
            this.groupBox1.Controls.Add(this.KODE_AKUN);
            this.groupBox1.Controls.Add(this.label2);
            this.groupBox1.Controls.Add(this.AKUN_PAJAK);
            this.groupBox1.Controls.Add(this.label3);
            this.groupBox1.Controls.Add(this.KODE_SETORAN);
            this.groupBox1.Controls.Add(this.label4);
            this.groupBox1.Controls.Add(this.JENIS_SETORAN);
            this.groupBox1.Controls.Add(this.label5);
            this.groupBox1.Controls.Add(this.KETERANGAN);
            this.groupBox1.Location = new System.Drawing.Point(12, 43);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(539, 200);
            this.groupBox1.TabIndex = 2;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "Kode Akun dan Setoran";
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(23, 25);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(96, 13);
            this.label1.Text = "Kode Akun Pajak : ";
            // 
            // KODE_AKUN
            // 
            this.KODE_AKUN.Location = new System.Drawing.Point(128, 22);
            this.KODE_AKUN.MaxLength = 6;
            this.KODE_AKUN.Name = "KODE_AKUN";
            this.KODE_AKUN.Size = new System.Drawing.Size(100, 20);
            this.KODE_AKUN.TabIndex = 1;
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(49, 51);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(70, 13);
            this.label2.Text = "Akun Pajak : ";
            // 
            // AKUN_PAJAK
            // 
            this.AKUN_PAJAK.Location = new System.Drawing.Point(128, 48);
            this.AKUN_PAJAK.MaxLength = 100;
            this.AKUN_PAJAK.Name = "AKUN_PAJAK";
            this.AKUN_PAJAK.Size = new System.Drawing.Size(395, 20);
            this.AKUN_PAJAK.TabIndex = 2;
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(11, 77);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(108, 13);
            this.label3.Text = "Kode Jenis Setoran : ";
            // 
            // KODE_SETORAN
            // 
            this.KODE_SETORAN.Location = new System.Drawing.Point(128, 74);
            this.KODE_SETORAN.MaxLength = 3;
            this.KODE_SETORAN.Name = "KODE_SETORAN";
            this.KODE_SETORAN.Size = new System.Drawing.Size(100, 20);
            this.KODE_SETORAN.TabIndex = 3;
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Location = new System.Drawing.Point(37, 103);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(82, 13);
            this.label4.Text = "Jenis Setoran : ";
            // 
            // JENIS_SETORAN
            // 
            this.JENIS_SETORAN.Location = new System.Drawing.Point(128, 100);
            this.JENIS_SETORAN.MaxLength = 100;
            this.JENIS_SETORAN.Name = "JENIS_SETORAN";
            this.JENIS_SETORAN.Size = new System.Drawing.Size(395, 20);
            this.JENIS_SETORAN.TabIndex = 4;
            // 
            // label5
            // 
            this.label5.AutoSize = true;
            this.label5.Location = new System.Drawing.Point(8, 129);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(111, 13);
            this.label5.Text = "Uraian Pembayaran : ";
            // 
            // KETERANGAN
            // 
            this.KETERANGAN.Location = new System.Drawing.Point(128, 126);
            this.KETERANGAN.MaxLength = 255;
            this.KETERANGAN.Name = "KETERANGAN";
            this.KETERANGAN.Size = new System.Drawing.Size(395, 56);
            this.KETERANGAN.TabIndex = 5;
            this.KETERANGAN.Text = "";
            // 
            // frmAkun_detail
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(563, 257);
            this.Controls.Add(this.groupBox1);
            this.Name = "frmAkun_detail";
            this.Text = "Kode Akun dan Setoran";
            this.Controls.SetChildIndex(this.groupBox1, 0);
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.TextBox KODE_AKUN;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.TextBox AKUN_PAJAK;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.TextBox KODE_SETORAN;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.TextBox JENIS_SETORAN;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.RichTextBox KETERANGAN;
    }
}
