namespace APPBASE.View
{
    partial class frmWp_detail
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
            this.ID_WP = new System.Windows.Forms.TextBox();
            this.label1 = new System.Windows.Forms.Label();
            this.ALAMAT_WP = new System.Windows.Forms.RichTextBox();
            this.NPWP = new System.Windows.Forms.TextBox();
            this.FAX_WP = new System.Windows.Forms.TextBox();
            this.KODEFAX_WP = new System.Windows.Forms.TextBox();
            this.label8 = new System.Windows.Forms.Label();
            this.KODEPOS_WP = new System.Windows.Forms.TextBox();
            this.label7 = new System.Windows.Forms.Label();
            this.TELP_WP = new System.Windows.Forms.TextBox();
            this.KODETELEPON_WP = new System.Windows.Forms.TextBox();
            this.label6 = new System.Windows.Forms.Label();
            this.KOTA_WP = new System.Windows.Forms.TextBox();
            this.label5 = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.NAMA_WP = new System.Windows.Forms.TextBox();
            this.label2 = new System.Windows.Forms.Label();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.ALAMAT_OP = new System.Windows.Forms.RichTextBox();
            this.label10 = new System.Windows.Forms.Label();
            this.NAMA_OP = new System.Windows.Forms.TextBox();
            this.label9 = new System.Windows.Forms.Label();
            this.groupBox1.SuspendLayout();
            this.groupBox2.SuspendLayout();
            this.SuspendLayout();
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.ID_WP);
            this.groupBox1.Controls.Add(this.label1);
            this.groupBox1.Controls.Add(this.ALAMAT_WP);
            this.groupBox1.Controls.Add(this.NPWP);
            this.groupBox1.Controls.Add(this.FAX_WP);
            this.groupBox1.Controls.Add(this.KODEFAX_WP);
            this.groupBox1.Controls.Add(this.label8);
            this.groupBox1.Controls.Add(this.KODEPOS_WP);
            this.groupBox1.Controls.Add(this.label7);
            this.groupBox1.Controls.Add(this.TELP_WP);
            this.groupBox1.Controls.Add(this.KODETELEPON_WP);
            this.groupBox1.Controls.Add(this.label6);
            this.groupBox1.Controls.Add(this.KOTA_WP);
            this.groupBox1.Controls.Add(this.label5);
            this.groupBox1.Controls.Add(this.label4);
            this.groupBox1.Controls.Add(this.label3);
            this.groupBox1.Controls.Add(this.NAMA_WP);
            this.groupBox1.Controls.Add(this.label2);
            this.groupBox1.Location = new System.Drawing.Point(12, 43);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(539, 180);
            this.groupBox1.TabIndex = 2;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "Wajib Pajak";
            // 
            // ID_WP
            // 
            this.ID_WP.Location = new System.Drawing.Point(442, 22);
            this.ID_WP.MaxLength = 15;
            this.ID_WP.Name = "ID_WP";
            this.ID_WP.Size = new System.Drawing.Size(64, 20);
            this.ID_WP.TabIndex = 5;
            this.ID_WP.Visible = false;
            this.ID_WP.TextChanged += new System.EventHandler(this.ID_WP_TextChanged);
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(428, 25);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(98, 13);
            this.label1.TabIndex = 4;
            this.label1.Text = "Kode Wajib Pajak :";
            this.label1.Visible = false;
            // 
            // ALAMAT_WP
            // 
            this.ALAMAT_WP.Location = new System.Drawing.Point(71, 71);
            this.ALAMAT_WP.MaxLength = 113;
            this.ALAMAT_WP.Name = "ALAMAT_WP";
            this.ALAMAT_WP.Size = new System.Drawing.Size(435, 40);
            this.ALAMAT_WP.TabIndex = 3;
            this.ALAMAT_WP.Text = "";
            // 
            // NPWP
            // 
            this.NPWP.Location = new System.Drawing.Point(71, 45);
            this.NPWP.MaxLength = 15;
            this.NPWP.Name = "NPWP";
            this.NPWP.Size = new System.Drawing.Size(240, 20);
            this.NPWP.TabIndex = 2;
            this.NPWP.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.NPWP_KeyPress);
            // 
            // FAX_WP
            // 
            this.FAX_WP.Location = new System.Drawing.Point(394, 146);
            this.FAX_WP.MaxLength = 20;
            this.FAX_WP.Name = "FAX_WP";
            this.FAX_WP.Size = new System.Drawing.Size(112, 20);
            this.FAX_WP.TabIndex = 9;
            this.FAX_WP.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.FAX_WP_KeyPress);
            // 
            // KODEFAX_WP
            // 
            this.KODEFAX_WP.Location = new System.Drawing.Point(339, 146);
            this.KODEFAX_WP.MaxLength = 4;
            this.KODEFAX_WP.Name = "KODEFAX_WP";
            this.KODEFAX_WP.Size = new System.Drawing.Size(49, 20);
            this.KODEFAX_WP.TabIndex = 8;
            this.KODEFAX_WP.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.KODEFAX_WP_KeyPress);
            // 
            // label8
            // 
            this.label8.AutoSize = true;
            this.label8.Location = new System.Drawing.Point(303, 149);
            this.label8.Name = "label8";
            this.label8.Size = new System.Drawing.Size(33, 13);
            this.label8.TabIndex = 19;
            this.label8.Text = "Fax : ";
            // 
            // KODEPOS_WP
            // 
            this.KODEPOS_WP.Location = new System.Drawing.Point(71, 143);
            this.KODEPOS_WP.MaxLength = 5;
            this.KODEPOS_WP.Name = "KODEPOS_WP";
            this.KODEPOS_WP.Size = new System.Drawing.Size(67, 20);
            this.KODEPOS_WP.TabIndex = 5;
            this.KODEPOS_WP.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.KODEPOS_WP_KeyPress);
            // 
            // label7
            // 
            this.label7.AutoSize = true;
            this.label7.Location = new System.Drawing.Point(3, 146);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(62, 13);
            this.label7.TabIndex = 17;
            this.label7.Text = "Kode Pos : ";
            // 
            // TELP_WP
            // 
            this.TELP_WP.Location = new System.Drawing.Point(394, 117);
            this.TELP_WP.MaxLength = 20;
            this.TELP_WP.Name = "TELP_WP";
            this.TELP_WP.Size = new System.Drawing.Size(112, 20);
            this.TELP_WP.TabIndex = 7;
            this.TELP_WP.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.TELP_WP_KeyPress);
            // 
            // KODETELEPON_WP
            // 
            this.KODETELEPON_WP.Location = new System.Drawing.Point(339, 117);
            this.KODETELEPON_WP.MaxLength = 4;
            this.KODETELEPON_WP.Name = "KODETELEPON_WP";
            this.KODETELEPON_WP.Size = new System.Drawing.Size(49, 20);
            this.KODETELEPON_WP.TabIndex = 6;
            this.KODETELEPON_WP.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.KODETELEPON_WP_KeyPress);
            // 
            // label6
            // 
            this.label6.AutoSize = true;
            this.label6.Location = new System.Drawing.Point(281, 120);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(55, 13);
            this.label6.TabIndex = 14;
            this.label6.Text = "Telepon : ";
            // 
            // KOTA_WP
            // 
            this.KOTA_WP.Location = new System.Drawing.Point(71, 117);
            this.KOTA_WP.MaxLength = 20;
            this.KOTA_WP.Name = "KOTA_WP";
            this.KOTA_WP.Size = new System.Drawing.Size(206, 20);
            this.KOTA_WP.TabIndex = 4;
            // 
            // label5
            // 
            this.label5.AutoSize = true;
            this.label5.Location = new System.Drawing.Point(27, 120);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(38, 13);
            this.label5.TabIndex = 12;
            this.label5.Text = "Kota : ";
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Location = new System.Drawing.Point(17, 74);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(48, 13);
            this.label4.TabIndex = 10;
            this.label4.Text = "Alamat : ";
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(16, 48);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(49, 13);
            this.label3.TabIndex = 8;
            this.label3.Text = "NPWP : ";
            // 
            // NAMA_WP
            // 
            this.NAMA_WP.Location = new System.Drawing.Point(71, 19);
            this.NAMA_WP.MaxLength = 50;
            this.NAMA_WP.Name = "NAMA_WP";
            this.NAMA_WP.Size = new System.Drawing.Size(240, 20);
            this.NAMA_WP.TabIndex = 1;
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(21, 22);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(44, 13);
            this.label2.TabIndex = 6;
            this.label2.Text = "Nama : ";
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.ALAMAT_OP);
            this.groupBox2.Controls.Add(this.label10);
            this.groupBox2.Controls.Add(this.NAMA_OP);
            this.groupBox2.Controls.Add(this.label9);
            this.groupBox2.Location = new System.Drawing.Point(12, 229);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.Size = new System.Drawing.Size(539, 109);
            this.groupBox2.TabIndex = 3;
            this.groupBox2.TabStop = false;
            this.groupBox2.Text = "Object Pajak";
            // 
            // ALAMAT_OP
            // 
            this.ALAMAT_OP.Location = new System.Drawing.Point(71, 54);
            this.ALAMAT_OP.MaxLength = 140;
            this.ALAMAT_OP.Name = "ALAMAT_OP";
            this.ALAMAT_OP.Size = new System.Drawing.Size(435, 40);
            this.ALAMAT_OP.TabIndex = 11;
            this.ALAMAT_OP.Text = "";
            // 
            // label10
            // 
            this.label10.AutoSize = true;
            this.label10.Location = new System.Drawing.Point(17, 57);
            this.label10.Name = "label10";
            this.label10.Size = new System.Drawing.Size(48, 13);
            this.label10.TabIndex = 16;
            this.label10.Text = "Alamat : ";
            // 
            // NAMA_OP
            // 
            this.NAMA_OP.Location = new System.Drawing.Point(71, 19);
            this.NAMA_OP.MaxLength = 18;
            this.NAMA_OP.Name = "NAMA_OP";
            this.NAMA_OP.Size = new System.Drawing.Size(206, 20);
            this.NAMA_OP.TabIndex = 10;
            this.NAMA_OP.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.NAMA_OP_KeyPress);
            // 
            // label9
            // 
            this.label9.AutoSize = true;
            this.label9.Location = new System.Drawing.Point(18, 22);
            this.label9.Name = "label9";
            this.label9.Size = new System.Drawing.Size(47, 13);
            this.label9.TabIndex = 14;
            this.label9.Text = "Nomor : ";
            // 
            // frmWp_detail
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(563, 392);
            this.Controls.Add(this.groupBox2);
            this.Controls.Add(this.groupBox1);
            this.Name = "frmWp_detail";
            this.Text = "Wajib Pajak";
            this.Controls.SetChildIndex(this.groupBox1, 0);
            this.Controls.SetChildIndex(this.groupBox2, 0);
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.groupBox2.ResumeLayout(false);
            this.groupBox2.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.TextBox TELP_WP;
        private System.Windows.Forms.TextBox KODETELEPON_WP;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.TextBox KOTA_WP;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.TextBox NAMA_WP;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.GroupBox groupBox2;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.TextBox ID_WP;
        private System.Windows.Forms.TextBox FAX_WP;
        private System.Windows.Forms.TextBox KODEFAX_WP;
        private System.Windows.Forms.Label label8;
        private System.Windows.Forms.TextBox KODEPOS_WP;
        private System.Windows.Forms.Label label7;
        private System.Windows.Forms.RichTextBox ALAMAT_OP;
        private System.Windows.Forms.Label label10;
        private System.Windows.Forms.TextBox NAMA_OP;
        private System.Windows.Forms.Label label9;
        private System.Windows.Forms.TextBox NPWP;
        private System.Windows.Forms.RichTextBox ALAMAT_WP;
    }
}
