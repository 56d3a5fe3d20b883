using System;
using System.Windows.Forms;
using APPBASE.Helpers;
using APPBASE.View;

namespace APPBASE
{
    public partial class frmMain : Form
    {
        public frmMain()
        {
            InitializeComponent();
        }

        private void kodeAkunDanSetoranToolStripMenuItem_Click(object sender, EventArgs e)
        {
            using (frmAkun_list frmAkun_list = new frmAkun_list())
            {
                frmAkun_list.ShowDialog();
            }
        }

        private void sSPToolStripMenuItem_Click(object sender, EventArgs e)
        {
            using (frmSsp_list frmSsp_list = new frmSsp_list())
            {
                frmSsp_list.ShowDialog();
            }
        }

        private void keluarToolStripMenuItem_Click(object sender, EventArgs e)
        {
            Application.Exit();
        }

        private void wajibPajakToolStripMenuItem_Click(object sender, EventArgs e)
        {
            using (frmWp_list frmWp_list = new frmWp_list())
            {
                frmWp_list.ShowDialog();
            }            
        }
    }
}
