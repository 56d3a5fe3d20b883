/*
 * A logout page that clears the current sign-on through SystemSignon.ResetCertify in OnInit,
 * before the base page initialization runs.
 */
using System;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using AppBase.Agent.Signon;
using AppBase.Config;

namespace AppBase.Galvanix
{
    public class Logout : System.Web.UI.Page
    {
        protected override void OnInit(EventArgs e)
        {
            SystemSignon.ResetCertify(System.Web.HttpContext.Current);
            base.OnInit(e);
        }
    }
}
