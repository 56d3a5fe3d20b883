/*
 * Handles the posted login form. When exs is posted true, the filtered key and pwd are checked by
 * SystemSignon.CheckLogin. A success redirects to the workpath plus startpage of the sysmgmt
 * sign-on settings, and each known failure state sets err for the page to show.
 */
using System;
using System.Web;
using System.Web.UI;
using Inter.Common.Extensions;
using AppBase.Agent.Signon;

namespace AppBase.Galvanix
{
    /// <summary>
    /// 登陆
    /// </summary>
    public class Login
        : Page
    {
        protected string err = string.Empty;
        protected bool IsLogin = false;

        protected override void OnInit(System.EventArgs e)
        {
            LoginMgmt();
            base.OnInit(e);
        }

        protected string account
        {
            // The posted key goes through Filter with the pattern [^\w_-], an empty replacement
            // and 20 before it is used as the account.
            get { return Context.Request.PostString("key").Filter("[^\\w_-]", string.Empty, 20); }
        }

        protected string passkey
        {
            get { return Context.Request.PostString("pwd"); }
        }

        protected void LoginMgmt()
        {
            if (!Context.Request.PostBoolean("exs"))
                return;
            LoginState state = SystemSignon.CheckLogin(HttpContext.Current, account, passkey, DateTime.MinValue);
            if (state == LoginState.Success)
            {
                IsLogin = true;
                Response.Redirect(SignonConfig.Instance.sysmgmt.workpath + SignonConfig.Instance.sysmgmt.startpage);
            }
            // Response.Redirect ends the response on success, so these checks only set err after a
            // failure. A state not listed here leaves err empty.
            if (state == LoginState.Locked)
                err = "账户被锁定。";
            if (state == LoginState.NotAudit)
                err = "账户未审核。";
            if (state == LoginState.SystemError)
                err = "系统错误。";
            if (state == LoginState.WrongCheckCode)
                err = "验证码错误。";
            if (state == LoginState.WrongId)
                err = "账户名或身份错误";
        }
    }
}
