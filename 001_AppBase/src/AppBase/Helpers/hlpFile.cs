/*
 * Finds and reads the licence text that Program.Main compares with the machine's CPU ID.
 */
using System;
using System.IO;
using System.Windows.Forms;

namespace APPBASE.Helpers
{
    public class hlpFile
    {
        public static string readLIC()
        {
            string lsKey = "FveuluhP1uWCG2nuHumfiqpqGgg==";

            string lsFileLoc="";
            lsFileLoc = Path.GetDirectoryName(Application.ExecutablePath) + "\\lic.txt";

            //hanya untuk keperluan dummy, lic.txt tidak di Debug folder
            string lsFindTxt2="bin\\Debug\\";
            // These replacements move the path from the build output folder up to the project
            // folder. For example, ...\AppBase\bin\Debug\lic.txt becomes ...\AppBase\lic.txt.
            lsFileLoc = lsFileLoc.Replace(lsFindTxt2, "");

            string lsFindTxt3 = "bin\\Release\\";
            lsFileLoc = lsFileLoc.Replace(lsFindTxt3, "");

            // If opening or reading fails, the built-in lsKey value is returned unchanged.
            try
            {
                StreamReader sr = new StreamReader(lsFileLoc);
                lsKey = sr.ReadLine();
            }
            catch (Exception)
            {   
            }
            return lsKey;
        }
    }
}
