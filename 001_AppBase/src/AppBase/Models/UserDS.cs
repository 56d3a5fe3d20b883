using System;

namespace APPBASE.Models
{
    /// <summary>
    /// User look-ups of the sign-in template (hlpCredentialInfo, reached from no form). This program
    /// has no user table, so there is nothing to read.
    /// </summary>
    public class UserDS
    {
        public User_DetailVM getData_byUSR_ID(string psUSR_ID)
        {
            throw new NotSupportedException("Aplikasi SSP tidak memiliki tabel user.");
        }

        public bool isGranted_menu(string psAC_MENU_RUID)
        {
            throw new NotSupportedException("Aplikasi SSP tidak memiliki tabel user.");
        }
    }
}
