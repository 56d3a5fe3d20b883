/*
 * Checks user credentials and menu grants through UserDS. isValidDBLogin loads the user row by the
 * upper-cased ID. It decrypts the stored password with hlpObf.randomDecrypt and compares both
 * values, and any exception during that lookup makes it return false. isGranted_menu passes its
 * argument straight to UserDS.isGranted_menu.
 */
using System;
using APPBASE.Models;
using APPBASE.Helpers;

namespace APPBASE.Helpers
{
    public class hlpCredentialInfo
    {       
        public static bool isValidDBLogin(string psUserID, string psPassword, string psMdleRUID)
        {

            bool lBoolResult = false;
            // The ID match is case-insensitive because both sides are upper-cased, while the
            // password match stays case-sensitive. A null psUserID or psMdleRUID throws here,
            // outside the try, so that exception reaches the caller.
            string lsPsUserID = psUserID.ToUpper();
            string lsPsPassword = psPassword;
            string lsMdleRUID = psMdleRUID.ToUpper();
            string lsUSR_ID = null;
            string lsUSR_PWD = null;

            try
            {
                using (DBMAINContext appBaseContext = new DBMAINContext())
                {
                    UserDS appMax01UserDS = new UserDS();
                    User_DetailVM User = appMax01UserDS.getData_byUSR_ID(lsPsUserID);
                    
                    lsUSR_ID = User.USR_ID.ToUpper();                
                    lsUSR_PWD = Obfuscator.hlpObf.randomDecrypt(User.USR_PSWD.ToString());
                    string lsUSR_RUID = User.RUID.ToString();
                    string lsRES_RUID="";
                    if (User.RES_RUID!=null)
                        lsRES_RUID= User.RES_RUID.ToString();
                    
                    if ((lsPsUserID == lsUSR_ID) && (lsPsPassword == lsUSR_PWD))
                        lBoolResult = true;
                }

            }
            catch (Exception ex)
            {
                lsUSR_ID = ex.Message;
            }
            return lBoolResult;
        
        }
        
        public static void isValidAccessMenu(string psAppMnuRUID)
        {       }

        public static bool isGranted_menu(string psAC_MENU_RUID)
        {
            UserDS appUserDS = new UserDS();
            return appUserDS.isGranted_menu(psAC_MENU_RUID);
        }
    }
}
