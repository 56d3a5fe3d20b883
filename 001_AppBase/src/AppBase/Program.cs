/*
 * Starts the main form only when the licence text from hlpFile.readLIC, decrypted, equals the CPU
 * ID from hlpSystem.getCPUID. Otherwise it shows an error message and exits.
 */
using System;
using System.Windows.Forms;
using Obfuscator;
using APPBASE.Helpers;

namespace APPBASE
{
    static class Program
    {
        /// <summary>
        /// The main entry point for the application.
        /// </summary>
        [STAThread]
        static void Main()
        {
            string lsCPUID="";
            string lsInstalledItems = hlpFile.readLIC();
            string lsError = "Aplikasi tidak bisa dijalankan, silahkan hubungi administrator";
            try
            {
                lsCPUID = hlpSystem.getCPUID();
                
                // Decryption is skipped when readLIC returns null, which an empty licence file
                // gives.
                if (lsInstalledItems != null)
                {
                    lsInstalledItems = hlpObf.randomDecrypt(lsInstalledItems);
                }

                // Application.Run blocks until the main form closes. The second comparison is
                // still false then, so a normal exit shows no error.
                if (lsCPUID == lsInstalledItems)
                {
                    Application.EnableVisualStyles();
                    Application.SetCompatibleTextRenderingDefault(false);
                    Application.Run(new frmMain());
                }
                if (lsCPUID != lsInstalledItems)
                {
                    MessageBox.Show(lsError); 
                    Application.Exit(); 
                }
            }
            catch (Exception e)
            {
                // Failures from getCPUID or from decryption end here, showing the same message
                // with the exception text appended.
                MessageBox.Show(lsError+" (Exception : "+ e.Message + ")");
                Application.Exit(); 
            }
        }
    }
}
