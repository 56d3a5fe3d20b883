namespace APPBASE.View
{
    partial class frmSsp_detail
    {
        /// <summary>
        /// Variabel designer yang diperlukan.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Membersihkan semua sumber daya yang digunakan.
        /// </summary>
        /// <param name="disposing">true jika sumber daya terkelola harus dibuang; jika tidak, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Kode yang dibuat oleh Desainer Komponen

        /// <summary>
        /// Metode yang diperlukan untuk mendukung Desainer - jangan modifikasi 
        /// konten metode ini dengan editor kode.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmSsp_detail));
            this.label1 = new System.Windows.Forms.Label();
            this.ID_SSP = new System.Windows.Forms.TextBox();
            this.cmdLookup_WP = new System.Windows.Forms.Button();
            this.cmdLookup_AKUN = new System.Windows.Forms.Button();
            this.label2 = new System.Windows.Forms.Label();
            this.label11 = new System.Windows.Forms.Label();
            this.label12 = new System.Windows.Forms.Label();
            this.label13 = new System.Windows.Forms.Label();
            this.JMLPEMBAYARAN = new System.Windows.Forms.TextBox();
            this.label14 = new System.Windows.Forms.Label();
            this.TERBILANG = new System.Windows.Forms.RichTextBox();
            this.label15 = new System.Windows.Forms.Label();
            this.tabControl1 = new System.Windows.Forms.TabControl();
            this.tabPageWP = new System.Windows.Forms.TabPage();
            this.label8 = new System.Windows.Forms.Label();
            this.ALAMAT_OP = new System.Windows.Forms.RichTextBox();
            this.label6 = new System.Windows.Forms.Label();
            this.NAMA_OP = new System.Windows.Forms.TextBox();
            this.label7 = new System.Windows.Forms.Label();
            this.ALAMAT_WP = new System.Windows.Forms.RichTextBox();
            this.label5 = new System.Windows.Forms.Label();
            this.NAMA_WP = new System.Windows.Forms.TextBox();
            this.label4 = new System.Windows.Forms.Label();
            this.NPWP = new System.Windows.Forms.TextBox();
            this.label3 = new System.Windows.Forms.Label();
            this.tabPageAKUN = new System.Windows.Forms.TabPage();
            this.label17 = new System.Windows.Forms.Label();
            this.KETERANGAN = new System.Windows.Forms.RichTextBox();
            this.KODE_SETORAN = new System.Windows.Forms.TextBox();
            this.label16 = new System.Windows.Forms.Label();
            this.KODE_AKUN = new System.Windows.Forms.TextBox();
            this.label10 = new System.Windows.Forms.Label();
            this.textBox2 = new System.Windows.Forms.TextBox();
            this.KETETAPAN = new System.Windows.Forms.TextBox();
            this.label9 = new System.Windows.Forms.Label();
            this.label18 = new System.Windows.Forms.Label();
            this.TEMPAT = new System.Windows.Forms.TextBox();
            this.label19 = new System.Windows.Forms.Label();
            this.TANDATANGAN = new System.Windows.Forms.TextBox();
            this.label20 = new System.Windows.Forms.Label();
            this.TANGGAL = new System.Windows.Forms.DateTimePicker();
            this.label21 = new System.Windows.Forms.Label();
            this.label22 = new System.Windows.Forms.Label();
            this.MASAPAJAK = new System.Windows.Forms.ComboBox();
            this.TAHUNPAJAK = new System.Windows.Forms.NumericUpDown();
            this.label23 = new System.Windows.Forms.Label();
            this.CURRENCY_RUID = new System.Windows.Forms.ComboBox();
            this.tabControl1.SuspendLayout();
            this.tabPageWP.SuspendLayout();
            this.tabPageAKUN.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.TAHUNPAJAK)).BeginInit();
            this.SuspendLayout();
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(330, 46);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(51, 13);
            this.label1.TabIndex = 2;
            this.label1.Text = "ID SSP : ";
            this.label1.Visible = false;
            // 
            // ID_SSP
            // 
            this.ID_SSP.Location = new System.Drawing.Point(387, 39);
            this.ID_SSP.MaxLength = 15;
            this.ID_SSP.Name = "ID_SSP";
            this.ID_SSP.Size = new System.Drawing.Size(59, 20);
            this.ID_SSP.TabIndex = 3;
            this.ID_SSP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.ID_SSP.Visible = false;
            // 
            // cmdLookup_WP
            // 
            this.cmdLookup_WP.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.cmdLookup_WP.Image = ((System.Drawing.Image)(resources.GetObject("cmdLookup_WP.Image")));
            this.cmdLookup_WP.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.cmdLookup_WP.Location = new System.Drawing.Point(452, 38);
            this.cmdLookup_WP.Name = "cmdLookup_WP";
            this.cmdLookup_WP.Size = new System.Drawing.Size(87, 23);
            this.cmdLookup_WP.TabIndex = 8;
            this.cmdLookup_WP.Text = "    Pilih WP";
            this.cmdLookup_WP.UseVisualStyleBackColor = true;
            this.cmdLookup_WP.Click += new System.EventHandler(this.cmdLookup_WP_Click);
            // 
            // cmdLookup_AKUN
            // 
            this.cmdLookup_AKUN.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.cmdLookup_AKUN.Image = ((System.Drawing.Image)(resources.GetObject("cmdLookup_AKUN.Image")));
            this.cmdLookup_AKUN.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.cmdLookup_AKUN.Location = new System.Drawing.Point(545, 37);
            this.cmdLookup_AKUN.Name = "cmdLookup_AKUN";
            this.cmdLookup_AKUN.Size = new System.Drawing.Size(87, 23);
            this.cmdLookup_AKUN.TabIndex = 9;
            this.cmdLookup_AKUN.Text = "    Pilih Akun";
            this.cmdLookup_AKUN.UseVisualStyleBackColor = true;
            this.cmdLookup_AKUN.Click += new System.EventHandler(this.cmdLookup_AKUN_Click);
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(46, 107);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(72, 13);
            this.label2.TabIndex = 10;
            this.label2.Text = "Masa Pajak : ";
            // 
            // label11
            // 
            this.label11.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.label11.Location = new System.Drawing.Point(12, 94);
            this.label11.Name = "label11";
            this.label11.Size = new System.Drawing.Size(620, 2);
            this.label11.TabIndex = 12;
            // 
            // label12
            // 
            this.label12.AutoSize = true;
            this.label12.Location = new System.Drawing.Point(254, 107);
            this.label12.Name = "label12";
            this.label12.Size = new System.Drawing.Size(77, 13);
            this.label12.TabIndex = 13;
            this.label12.Text = "Tahun Pajak : ";
            // 
            // label13
            // 
            this.label13.AutoSize = true;
            this.label13.Location = new System.Drawing.Point(20, 221);
            this.label13.Name = "label13";
            this.label13.Size = new System.Drawing.Size(98, 13);
            this.label13.TabIndex = 16;
            this.label13.Text = "Pembayaran Lain : ";
            this.label13.Visible = false;
            // 
            // JMLPEMBAYARAN
            // 
            this.JMLPEMBAYARAN.Location = new System.Drawing.Point(124, 130);
            this.JMLPEMBAYARAN.Name = "JMLPEMBAYARAN";
            this.JMLPEMBAYARAN.Size = new System.Drawing.Size(184, 20);
            this.JMLPEMBAYARAN.TabIndex = 7;
            this.JMLPEMBAYARAN.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.JMLPEMBAYARAN.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.JMLPEMBAYARAN_KeyPress);
            this.JMLPEMBAYARAN.Leave += new System.EventHandler(this.JMLPEMBAYARAN_Leave);
            // 
            // label14
            // 
            this.label14.AutoSize = true;
            this.label14.Location = new System.Drawing.Point(7, 133);
            this.label14.Name = "label14";
            this.label14.Size = new System.Drawing.Size(111, 13);
            this.label14.TabIndex = 17;
            this.label14.Text = "Jumlah Pembayaran : ";
            // 
            // TERBILANG
            // 
            this.TERBILANG.Location = new System.Drawing.Point(124, 156);
            this.TERBILANG.Name = "TERBILANG";
            this.TERBILANG.ReadOnly = true;
            this.TERBILANG.Size = new System.Drawing.Size(427, 56);
            this.TERBILANG.TabIndex = 19;
            this.TERBILANG.Text = "";
            // 
            // label15
            // 
            this.label15.AutoSize = true;
            this.label15.Location = new System.Drawing.Point(58, 156);
            this.label15.Name = "label15";
            this.label15.Size = new System.Drawing.Size(60, 13);
            this.label15.TabIndex = 20;
            this.label15.Text = "Terbilang : ";
            // 
            // tabControl1
            // 
            this.tabControl1.Controls.Add(this.tabPageWP);
            this.tabControl1.Controls.Add(this.tabPageAKUN);
            this.tabControl1.Location = new System.Drawing.Point(10, 249);
            this.tabControl1.Name = "tabControl1";
            this.tabControl1.SelectedIndex = 0;
            this.tabControl1.Size = new System.Drawing.Size(616, 263);
            this.tabControl1.TabIndex = 8;
            // 
            // tabPageWP
            // 
            this.tabPageWP.Controls.Add(this.label8);
            this.tabPageWP.Controls.Add(this.ALAMAT_OP);
            this.tabPageWP.Controls.Add(this.label6);
            this.tabPageWP.Controls.Add(this.NAMA_OP);
            this.tabPageWP.Controls.Add(this.label7);
            this.tabPageWP.Controls.Add(this.ALAMAT_WP);
            this.tabPageWP.Controls.Add(this.label5);
            this.tabPageWP.Controls.Add(this.NAMA_WP);
            this.tabPageWP.Controls.Add(this.label4);
            this.tabPageWP.Controls.Add(this.NPWP);
            this.tabPageWP.Controls.Add(this.label3);
            this.tabPageWP.Location = new System.Drawing.Point(4, 22);
            this.tabPageWP.Name = "tabPageWP";
            this.tabPageWP.Padding = new System.Windows.Forms.Padding(3);
            this.tabPageWP.Size = new System.Drawing.Size(608, 237);
            this.tabPageWP.TabIndex = 0;
            this.tabPageWP.Text = "Wajib Pajak";
            this.tabPageWP.UseVisualStyleBackColor = true;
            // 
            // label8
            // 
            this.label8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.label8.Location = new System.Drawing.Point(9, 131);
            this.label8.Name = "label8";
            this.label8.Size = new System.Drawing.Size(518, 2);
            this.label8.TabIndex = 29;
            // 
            // ALAMAT_OP
            // 
            this.ALAMAT_OP.Location = new System.Drawing.Point(74, 175);
            this.ALAMAT_OP.Name = "ALAMAT_OP";
            this.ALAMAT_OP.ReadOnly = true;
            this.ALAMAT_OP.Size = new System.Drawing.Size(340, 56);
            this.ALAMAT_OP.TabIndex = 28;
            this.ALAMAT_OP.Text = "";
            // 
            // label6
            // 
            this.label6.AutoSize = true;
            this.label6.Location = new System.Drawing.Point(9, 178);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(66, 13);
            this.label6.TabIndex = 27;
            this.label6.Text = "Alamat OP : ";
            // 
            // NAMA_OP
            // 
            this.NAMA_OP.BackColor = System.Drawing.SystemColors.Control;
            this.NAMA_OP.Location = new System.Drawing.Point(74, 146);
            this.NAMA_OP.Name = "NAMA_OP";
            this.NAMA_OP.ReadOnly = true;
            this.NAMA_OP.Size = new System.Drawing.Size(184, 20);
            this.NAMA_OP.TabIndex = 26;
            // 
            // label7
            // 
            this.label7.AutoSize = true;
            this.label7.Location = new System.Drawing.Point(36, 152);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(39, 13);
            this.label7.TabIndex = 25;
            this.label7.Text = "NOP : ";
            // 
            // ALAMAT_WP
            // 
            this.ALAMAT_WP.Location = new System.Drawing.Point(74, 68);
            this.ALAMAT_WP.Name = "ALAMAT_WP";
            this.ALAMAT_WP.ReadOnly = true;
            this.ALAMAT_WP.Size = new System.Drawing.Size(340, 56);
            this.ALAMAT_WP.TabIndex = 24;
            this.ALAMAT_WP.Text = "";
            // 
            // label5
            // 
            this.label5.AutoSize = true;
            this.label5.Location = new System.Drawing.Point(9, 71);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(69, 13);
            this.label5.TabIndex = 23;
            this.label5.Text = "Alamat WP : ";
            // 
            // NAMA_WP
            // 
            this.NAMA_WP.BackColor = System.Drawing.SystemColors.Control;
            this.NAMA_WP.Location = new System.Drawing.Point(74, 39);
            this.NAMA_WP.Name = "NAMA_WP";
            this.NAMA_WP.ReadOnly = true;
            this.NAMA_WP.Size = new System.Drawing.Size(184, 20);
            this.NAMA_WP.TabIndex = 22;
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Location = new System.Drawing.Point(13, 45);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(65, 13);
            this.label4.TabIndex = 21;
            this.label4.Text = "Nama WP : ";
            // 
            // NPWP
            // 
            this.NPWP.BackColor = System.Drawing.SystemColors.Control;
            this.NPWP.Location = new System.Drawing.Point(74, 13);
            this.NPWP.Name = "NPWP";
            this.NPWP.ReadOnly = true;
            this.NPWP.Size = new System.Drawing.Size(184, 20);
            this.NPWP.TabIndex = 9;
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(29, 19);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(49, 13);
            this.label3.TabIndex = 19;
            this.label3.Text = "NPWP : ";
            // 
            // tabPageAKUN
            // 
            this.tabPageAKUN.Controls.Add(this.label17);
            this.tabPageAKUN.Controls.Add(this.KETERANGAN);
            this.tabPageAKUN.Controls.Add(this.KODE_SETORAN);
            this.tabPageAKUN.Controls.Add(this.label16);
            this.tabPageAKUN.Controls.Add(this.KODE_AKUN);
            this.tabPageAKUN.Controls.Add(this.label10);
            this.tabPageAKUN.Location = new System.Drawing.Point(4, 22);
            this.tabPageAKUN.Name = "tabPageAKUN";
            this.tabPageAKUN.Padding = new System.Windows.Forms.Padding(3);
            this.tabPageAKUN.Size = new System.Drawing.Size(608, 237);
            this.tabPageAKUN.TabIndex = 1;
            this.tabPageAKUN.Text = "Akun";
            this.tabPageAKUN.UseVisualStyleBackColor = true;
            // 
            // label17
            // 
            this.label17.AutoSize = true;
            this.label17.Location = new System.Drawing.Point(10, 68);
            this.label17.Name = "label17";
            this.label17.Size = new System.Drawing.Size(109, 13);
            this.label17.TabIndex = 24;
            this.label17.Text = "Uraian Pembayaran : ";
            // 
            // KETERANGAN
            // 
            this.KETERANGAN.Location = new System.Drawing.Point(128, 68);
            this.KETERANGAN.Name = "KETERANGAN";
            this.KETERANGAN.ReadOnly = true;
            this.KETERANGAN.Size = new System.Drawing.Size(427, 56);
            this.KETERANGAN.TabIndex = 23;
            this.KETERANGAN.Text = "";
            // 
            // KODE_SETORAN
            // 
            this.KODE_SETORAN.BackColor = System.Drawing.SystemColors.Control;
            this.KODE_SETORAN.Location = new System.Drawing.Point(128, 42);
            this.KODE_SETORAN.Name = "KODE_SETORAN";
            this.KODE_SETORAN.ReadOnly = true;
            this.KODE_SETORAN.Size = new System.Drawing.Size(184, 20);
            this.KODE_SETORAN.TabIndex = 22;
            // 
            // label16
            // 
            this.label16.AutoSize = true;
            this.label16.Location = new System.Drawing.Point(11, 45);
            this.label16.Name = "label16";
            this.label16.Size = new System.Drawing.Size(108, 13);
            this.label16.TabIndex = 21;
            this.label16.Text = "Kode Jenis Setoran : ";
            // 
            // KODE_AKUN
            // 
            this.KODE_AKUN.BackColor = System.Drawing.SystemColors.Control;
            this.KODE_AKUN.Location = new System.Drawing.Point(128, 16);
            this.KODE_AKUN.Name = "KODE_AKUN";
            this.KODE_AKUN.ReadOnly = true;
            this.KODE_AKUN.Size = new System.Drawing.Size(184, 20);
            this.KODE_AKUN.TabIndex = 20;
            // 
            // label10
            // 
            this.label10.AutoSize = true;
            this.label10.Location = new System.Drawing.Point(23, 19);
            this.label10.Name = "label10";
            this.label10.Size = new System.Drawing.Size(96, 13);
            this.label10.TabIndex = 19;
            this.label10.Text = "Kode Akun Pajak :";
            // 
            // textBox2
            // 
            this.textBox2.Location = new System.Drawing.Point(124, 218);
            this.textBox2.Name = "textBox2";
            this.textBox2.Size = new System.Drawing.Size(101, 20);
            this.textBox2.TabIndex = 22;
            this.textBox2.Visible = false;
            // 
            // KETETAPAN
            // 
            this.KETETAPAN.Location = new System.Drawing.Point(497, 104);
            this.KETETAPAN.MaxLength = 15;
            this.KETETAPAN.Name = "KETETAPAN";
            this.KETETAPAN.Size = new System.Drawing.Size(129, 20);
            this.KETETAPAN.TabIndex = 6;
            this.KETETAPAN.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.KETETAPAN_KeyPress);
            // 
            // label9
            // 
            this.label9.AutoSize = true;
            this.label9.Location = new System.Drawing.Point(415, 107);
            this.label9.Name = "label9";
            this.label9.Size = new System.Drawing.Size(85, 13);
            this.label9.TabIndex = 23;
            this.label9.Text = "No. Ketetapan : ";
            // 
            // label18
            // 
            this.label18.AutoSize = true;
            this.label18.Location = new System.Drawing.Point(6, 74);
            this.label18.Name = "label18";
            this.label18.Size = new System.Drawing.Size(55, 13);
            this.label18.TabIndex = 25;
            this.label18.Text = "Tanggal : ";
            // 
            // TEMPAT
            // 
            this.TEMPAT.Location = new System.Drawing.Point(220, 70);
            this.TEMPAT.MaxLength = 25;
            this.TEMPAT.Name = "TEMPAT";
            this.TEMPAT.Size = new System.Drawing.Size(176, 20);
            this.TEMPAT.TabIndex = 2;
            // 
            // label19
            // 
            this.label19.AutoSize = true;
            this.label19.Location = new System.Drawing.Point(173, 74);
            this.label19.Name = "label19";
            this.label19.Size = new System.Drawing.Size(52, 13);
            this.label19.TabIndex = 27;
            this.label19.Text = "Tempat : ";
            // 
            // TANDATANGAN
            // 
            this.TANDATANGAN.Location = new System.Drawing.Point(443, 70);
            this.TANDATANGAN.MaxLength = 25;
            this.TANDATANGAN.Name = "TANDATANGAN";
            this.TANDATANGAN.Size = new System.Drawing.Size(189, 20);
            this.TANDATANGAN.TabIndex = 3;
            // 
            // label20
            // 
            this.label20.AutoSize = true;
            this.label20.Location = new System.Drawing.Point(402, 74);
            this.label20.Name = "label20";
            this.label20.Size = new System.Drawing.Size(44, 13);
            this.label20.TabIndex = 29;
            this.label20.Text = "Nama : ";
            // 
            // TANGGAL
            // 
            this.TANGGAL.CustomFormat = "dd/MM/yyyy";
            this.TANGGAL.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
            this.TANGGAL.Location = new System.Drawing.Point(61, 71);
            this.TANGGAL.Name = "TANGGAL";
            this.TANGGAL.Size = new System.Drawing.Size(106, 20);
            this.TANGGAL.TabIndex = 1;
            // 
            // label21
            // 
            this.label21.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.label21.Location = new System.Drawing.Point(13, 63);
            this.label21.Name = "label21";
            this.label21.Size = new System.Drawing.Size(620, 2);
            this.label21.TabIndex = 32;
            // 
            // label22
            // 
            this.label22.AutoSize = true;
            this.label22.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, ((System.Drawing.FontStyle)((System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Italic))), System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label22.Location = new System.Drawing.Point(3, 48);
            this.label22.Name = "label22";
            this.label22.Size = new System.Drawing.Size(114, 17);
            this.label22.TabIndex = 33;
            this.label22.Text = "Tanda Tangan";
            // 
            // MASAPAJAK
            // 
            this.MASAPAJAK.FormattingEnabled = true;
            this.MASAPAJAK.Items.AddRange(new object[] {
            "Januari",
            "Februari",
            "Maret",
            "April",
            "Mei",
            "Juni",
            "Juli",
            "Agustus",
            "September",
            "Oktober",
            "November",
            "Desember"});
            this.MASAPAJAK.Location = new System.Drawing.Point(124, 104);
            this.MASAPAJAK.Name = "MASAPAJAK";
            this.MASAPAJAK.Size = new System.Drawing.Size(132, 21);
            this.MASAPAJAK.TabIndex = 4;
            // 
            // TAHUNPAJAK
            // 
            this.TAHUNPAJAK.Location = new System.Drawing.Point(337, 105);
            this.TAHUNPAJAK.Maximum = new decimal(new int[] {
            2025,
            0,
            0,
            0});
            this.TAHUNPAJAK.Minimum = new decimal(new int[] {
            1900,
            0,
            0,
            0});
            this.TAHUNPAJAK.Name = "TAHUNPAJAK";
            this.TAHUNPAJAK.Size = new System.Drawing.Size(72, 20);
            this.TAHUNPAJAK.TabIndex = 5;
            this.TAHUNPAJAK.Value = new decimal(new int[] {
            2015,
            0,
            0,
            0});
            // 
            // label23
            // 
            this.label23.AutoSize = true;
            this.label23.Location = new System.Drawing.Point(312, 132);
            this.label23.Name = "label23";
            this.label23.Size = new System.Drawing.Size(69, 13);
            this.label23.TabIndex = 34;
            this.label23.Text = "Mata Uang : ";
            // 
            // CURRENCY_RUID
            // 
            this.CURRENCY_RUID.FormattingEnabled = true;
            this.CURRENCY_RUID.Items.AddRange(new object[] {
            "IDR",
            "USD",
            "SGD",
            "AUD",
            "CAD",
            "JPY",
            "DKK",
            "HKD",
            "MYR",
            "NZD",
            "GBP",
            "SEK",
            "CHF",
            "EUR",
            "KRW"});
            this.CURRENCY_RUID.Location = new System.Drawing.Point(387, 129);
            this.CURRENCY_RUID.Name = "CURRENCY_RUID";
            this.CURRENCY_RUID.Size = new System.Drawing.Size(113, 21);
            this.CURRENCY_RUID.TabIndex = 8;
            this.CURRENCY_RUID.Text = "IDR";
            // 
            // frmSsp_detail
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(646, 579);
            this.Controls.Add(this.CURRENCY_RUID);
            this.Controls.Add(this.label23);
            this.Controls.Add(this.TAHUNPAJAK);
            this.Controls.Add(this.MASAPAJAK);
            this.Controls.Add(this.label22);
            this.Controls.Add(this.label21);
            this.Controls.Add(this.TANGGAL);
            this.Controls.Add(this.TANDATANGAN);
            this.Controls.Add(this.label20);
            this.Controls.Add(this.TEMPAT);
            this.Controls.Add(this.label19);
            this.Controls.Add(this.label18);
            this.Controls.Add(this.KETETAPAN);
            this.Controls.Add(this.label9);
            this.Controls.Add(this.textBox2);
            this.Controls.Add(this.tabControl1);
            this.Controls.Add(this.label15);
            this.Controls.Add(this.TERBILANG);
            this.Controls.Add(this.JMLPEMBAYARAN);
            this.Controls.Add(this.label14);
            this.Controls.Add(this.label13);
            this.Controls.Add(this.label12);
            this.Controls.Add(this.label11);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.ID_SSP);
            this.Controls.Add(this.cmdLookup_AKUN);
            this.Controls.Add(this.cmdLookup_WP);
            this.Controls.Add(this.label1);
            this.Name = "frmSsp_detail";
            this.Text = "SSP";
            this.Controls.SetChildIndex(this.label1, 0);
            this.Controls.SetChildIndex(this.cmdLookup_WP, 0);
            this.Controls.SetChildIndex(this.cmdLookup_AKUN, 0);
            this.Controls.SetChildIndex(this.ID_SSP, 0);
            this.Controls.SetChildIndex(this.label2, 0);
            this.Controls.SetChildIndex(this.label11, 0);
            this.Controls.SetChildIndex(this.label12, 0);
            this.Controls.SetChildIndex(this.label13, 0);
            this.Controls.SetChildIndex(this.label14, 0);
            this.Controls.SetChildIndex(this.JMLPEMBAYARAN, 0);
            this.Controls.SetChildIndex(this.TERBILANG, 0);
            this.Controls.SetChildIndex(this.label15, 0);
            this.Controls.SetChildIndex(this.tabControl1, 0);
            this.Controls.SetChildIndex(this.textBox2, 0);
            this.Controls.SetChildIndex(this.label9, 0);
            this.Controls.SetChildIndex(this.KETETAPAN, 0);
            this.Controls.SetChildIndex(this.label18, 0);
            this.Controls.SetChildIndex(this.label19, 0);
            this.Controls.SetChildIndex(this.TEMPAT, 0);
            this.Controls.SetChildIndex(this.label20, 0);
            this.Controls.SetChildIndex(this.TANDATANGAN, 0);
            this.Controls.SetChildIndex(this.TANGGAL, 0);
            this.Controls.SetChildIndex(this.label21, 0);
            this.Controls.SetChildIndex(this.label22, 0);
            this.Controls.SetChildIndex(this.MASAPAJAK, 0);
            this.Controls.SetChildIndex(this.TAHUNPAJAK, 0);
            this.Controls.SetChildIndex(this.label23, 0);
            this.Controls.SetChildIndex(this.CURRENCY_RUID, 0);
            this.tabControl1.ResumeLayout(false);
            this.tabPageWP.ResumeLayout(false);
            this.tabPageWP.PerformLayout();
            this.tabPageAKUN.ResumeLayout(false);
            this.tabPageAKUN.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.TAHUNPAJAK)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.TextBox ID_SSP;
        private System.Windows.Forms.Button cmdLookup_WP;
        private System.Windows.Forms.Button cmdLookup_AKUN;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label label11;
        private System.Windows.Forms.Label label12;
        private System.Windows.Forms.Label label13;
        private System.Windows.Forms.TextBox JMLPEMBAYARAN;
        private System.Windows.Forms.Label label14;
        private System.Windows.Forms.RichTextBox TERBILANG;
        private System.Windows.Forms.Label label15;
        private System.Windows.Forms.TabControl tabControl1;
        private System.Windows.Forms.TabPage tabPageWP;
        private System.Windows.Forms.TabPage tabPageAKUN;
        private System.Windows.Forms.TextBox textBox2;
        private System.Windows.Forms.RichTextBox ALAMAT_WP;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.TextBox NAMA_WP;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.TextBox NPWP;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Label label8;
        private System.Windows.Forms.RichTextBox ALAMAT_OP;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.TextBox NAMA_OP;
        private System.Windows.Forms.Label label7;
        private System.Windows.Forms.TextBox KETETAPAN;
        private System.Windows.Forms.Label label9;
        private System.Windows.Forms.Label label17;
        private System.Windows.Forms.RichTextBox KETERANGAN;
        private System.Windows.Forms.TextBox KODE_SETORAN;
        private System.Windows.Forms.Label label16;
        private System.Windows.Forms.TextBox KODE_AKUN;
        private System.Windows.Forms.Label label10;
        private System.Windows.Forms.Label label18;
        private System.Windows.Forms.TextBox TEMPAT;
        private System.Windows.Forms.Label label19;
        private System.Windows.Forms.TextBox TANDATANGAN;
        private System.Windows.Forms.Label label20;
        private System.Windows.Forms.DateTimePicker TANGGAL;
        private System.Windows.Forms.Label label21;
        private System.Windows.Forms.Label label22;
        private System.Windows.Forms.ComboBox MASAPAJAK;
        private System.Windows.Forms.NumericUpDown TAHUNPAJAK;
        private System.Windows.Forms.Label label23;
        private System.Windows.Forms.ComboBox CURRENCY_RUID;
    }
}
