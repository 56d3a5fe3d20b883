/*
 * Compile-time string constants holding Indonesian display labels for role and user fields.
 * Svcbiz.lblFIELD inherits them.
 */
using System.Data.Entity;
using APPBASE.Svcapp;
using AutoMapper;

namespace APPBASE.Svcapp
{
    public class lblFIELD
    {
        public const string ROLE_NM = "Hak Akses";
        public const string USR_ID = "User ID";
        public const string USR_PSWD = "Password";
        public const string USR_NM = "User Name";
        public const string USR_STS = "Status User";
        public const string USR_STS_ACTIVE = "Aktif";
        public const string USR_STS_INACTIVE = "Tidak Aktif";
    }
}
