/*
 * Adds personal, contact and organisational label constants on top of the Svcapp set, so one
 * Svcbiz class name reaches both.
 */
using APPBASE.Models;
using APPBASE.Svcapp;
using System.Data.Entity;
using AutoMapper;


namespace APPBASE.Svcbiz
{
    /// <summary>
    /// Constants are static, so inheriting only makes the base constants reachable here, as
    /// lblFIELD.USR_ID; nothing overrides them.
    /// </summary>
    public class lblFIELD : APPBASE.Svcapp.lblFIELD
    {
        public const string SEX = "J.Kelamin";
        public const string MRTL_STS = "Status Perkawinan";
        public const string POB = "Tempat Lahir";
        public const string DOB = "Tanggal Lahir";
        public const string JOIN_DT = "Tanggal Bergabung";
        public const string PHN_HMO = "Telepon Rumah";

        public const string DEPT_NM = "Departemen";
        public const string BRNCH_NM = "Cabang/Pusat";
        public const string JOB_TITLE_NM = "Jabatan";
        public const string RES_NM = "Nama Karyawan";
        public const string NOTES = "Catatan";      
    }

    /// <summary>
    /// Empty, and a distinct type from the Svcapp class that has the same name.
    /// </summary>
    public class lblFIELD_VALMSG
    {
    }
}
