/*
 * Signs a user in from query string values when the page initializes. acc and pwd each have %2B
 * turned back into a plus sign, are run through Encryptor.HashPassword with the MD5 type, and the
 * results go to SystemSignon.CheckScriptLogin. On success the browser is redirected to the
 * workpath of the sysmgmt sign-on settings; otherwise the page renders normally.
 */
using System;
using System.Linq;
using System.Web;
using System.Web.UI;
using Inter.Common.Extensions;
using Inter.Data.SqlQuery;
using AppBase.Model;
using AppBase.Agent.Signon;
using Inter.Common;

namespace AppBase.Galvanix
{
    /// <summary>
    /// 登陆
    /// </summary>
    public class DomainLogin
        : Page
    {
        protected bool State = false;
        protected bool IsLogin = false;

        protected override void OnInit(System.EventArgs e)
        {
            // GetData runs before base.OnInit, so a successful login redirects before the base
            // page initialization.
            GetData();
            base.OnInit(e);
        }

        private void GetData()
        {
            string Acc = Request.GetString("acc").Replace("%2B", "+");
            string Pwd = Request.GetString("pwd").Replace("%2B", "+");
            // Both values must be non-empty; otherwise no login is attempted.
            if (!string.IsNullOrEmpty(Acc) && !string.IsNullOrEmpty(Pwd))
            {
                string acc = Encryptor.HashPassword(Acc, Encryptor.HashType.MD5);
                string pwd = Encryptor.HashPassword(Pwd, Encryptor.HashType.MD5);
                if (SystemLogin(acc, pwd))
                    Response.Redirect(SignonConfig.Instance.sysmgmt.workpath);
            }
            State = false;
        }

        private string GetValue()
        {
            return string.Empty;
        }
        /// <summary>
        /// 系统用户认证
        /// </summary>
        /// <param name="acc">用户名</param>
        /// <param name="pwd">密码</param>
        /// <returns></returns>

        private bool SystemLogin(string acc, string pwd)
        {
            // DateTime.MinValue is passed here just as Login and MemberState pass it.
            LoginState state = SystemSignon.CheckScriptLogin(HttpContext.Current, acc, pwd, DateTime.MinValue);
            return state == LoginState.Success;
        }
        /// <summary>
        /// 改密码
        /// </summary>
        /// <param name="acc"></param>
        /// <param name="pwd"></param>
        /// <returns></returns>
        private bool ChangePassKey(string acc, string pwd)
        {
            var exec = new Execution<MemberInfo>();
            var member = exec.Select().Where(SqlLogic.AndAlso, SqlComparison.Equal, "Account", acc).Take(1).FirstOrDefault();
            if (member == null)
                return false;
            // The password is rehashed with the member's existing salt as MD5(MD5(password) +
            // salt), and success means at least one row was changed.
            var i = exec.Update("PassKey", Encryptor.Md5Hash(Encryptor.Md5Hash(pwd, Encryptor.Md5Option.NET_P) + member.Salt, Encryptor.Md5Option.NET_P)).Where(SqlLogic.AndAlso, SqlComparison.Equal, "Id", member.Id);
            i.Realize();
            return (int)i.Result > 0;
        }
    }
}
