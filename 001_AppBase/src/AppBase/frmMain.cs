/*
 * Main MDI window. Each menu item either opens a list form modally, disposing it once closed, or
 * exits the application.
 */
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
            // ShowDialog blocks until the list form closes. The using block then disposes it,
            // which a modal form needs because closing it doesn't dispose it.
            using (frmAkun_list frm = new frmAkun_list())
            {
                frm.ShowDialog();
            }
        }

        private void sSPToolStripMenuItem_Click(object sender, EventArgs e)
        {
            using (frmSsp_list frm = new frmSsp_list())
            {
                frm.ShowDialog();
            }
        }

        private void keluarToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Closes all forms, so Application.Run in Program.Main returns.
            Application.Exit();
        }

        private void wajibPajakToolStripMenuItem_Click(object sender, EventArgs e)
        {
            using (frmWp_list frm = new frmWp_list())
            {
                frm.ShowDialog();
            }            
        }
    }
}
