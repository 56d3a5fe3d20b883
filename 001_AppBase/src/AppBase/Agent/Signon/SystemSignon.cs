/*
 * Signs members in and out and tells each request who is signed in, by using a cookie whose id and
 * certify must match the member row. CheckLogin and CheckScriptLogin pass an MD5 hex hash to
 * Login. Login checks that hash against the salted stored key, then calls SetScriptCertify to
 * store the login data and write the cookie. GetIdentity reads the cookie back, and Check and
 * ResetCertify build on it. All of them share one cache per request in HttpContext.Items, so
 * GetIdentity queries the database at most once per request unless a sign-in or sign-out replaces
 * the cached member.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using System.Web;
using AppBase.Model;
using Inter.Common;
using Inter.Data.SqlQuery;

namespace AppBase.Agent.Signon
{
    /// <summary>
    /// 系统登录：登录成员的Cookie（SignonParams.cookiename）保存成员标识(id)、
    /// 与成员记录(Member.Certify)相同的登录凭证(certify)及其登录页(page)。
    /// </summary>
    public static class SystemSignon
    {
        /// <summary>
        /// Key under which the request's member, or null, is kept in HttpContext.Items.
        /// </summary>
        private const string ItemKey = "AppBase.Agent.Signon.SystemSignon";

        private static SignonParams Setting
        {
            get { return SignonConfig.Instance.sysmgmt; }
        }

        /// <summary>
        /// 当前请求的登录成员，未登录为null
        /// </summary>
        public static MemberInfo GetIdentity(HttpContext context)
        {
            // Contains is used rather than a null test, so a request already found signed out
            // keeps its cached null and skips the cookie and database work.
            if (context.Items.Contains(ItemKey))
                return (MemberInfo)context.Items[ItemKey];
            MemberInfo member = null;
            HttpCookie cookie = context.Request.Cookies[Setting.cookiename];
            int id; Guid certify;
            // The cookie must carry an integer id and a non-empty Guid certify; SetScriptCertify
            // writes certify in the "N" form, which Guid.TryParse accepts.
            if (cookie != null && int.TryParse(cookie.Values.Get("id"), out id)
                && Guid.TryParse(cookie.Values.Get("certify"), out certify) && certify != Guid.Empty)
            {
                // Both Id and Certify must match, so a certify cleared by ResetCertify, or
                // replaced by a later single-session sign-in, no longer signs anyone in.
                member = new Execution<MemberInfo>().Select()
                    .Where(SqlLogic.And, SqlComparison.Equal, "Id", id)
                    .And(SqlComparison.Equal, "Certify", certify).Take(1).FirstOrDefault();
                // A locked member counts as signed out even when the cookie is valid.
                if (member != null && member.Locked)
                    member = null;
                if (member != null)
                    member.Menu = GetMenu(member);
            }
            context.Items[ItemKey] = member;
            return member;
        }

        /// <summary>
        /// 是否已登录
        /// </summary>
        public static bool Check(HttpContext context)
        {
            return GetIdentity(context) != null;
        }

        /// <summary>
        /// 帐号密码登录
        /// </summary>
        public static LoginState CheckLogin(HttpContext context, string account, string passkey, DateTime expires)
        {
            //客户端加密时提交的密码已经过一次MD5
            string hash = Setting.clientencrypt ? passkey : Encryptor.Md5Hash(passkey ?? string.Empty, Encryptor.Md5Option.EncodeToLower);
            // With clientencrypt off, the plain password has just been hashed to lower-case MD5
            // hex, the same form CheckScriptLogin passes straight through.
            return Login(context, account, hash, expires);
        }

        /// <summary>
        /// 脚本登录：提交的密码已经过一次MD5
        /// </summary>
        public static LoginState CheckScriptLogin(HttpContext context, string account, string passkey, DateTime expires)
        {
            return Login(context, account, passkey, expires);
        }

        private static LoginState Login(HttpContext context, string account, string hash, DateTime expires)
        {
            // An empty account or hash gives WrongId without a database call.
            if (string.IsNullOrEmpty(account) || string.IsNullOrEmpty(hash))
                return LoginState.WrongId;
            try
            {
                MemberInfo member = new Execution<MemberInfo>().Select()
                    .Where(SqlLogic.And, SqlComparison.Equal, "Account", account).Take(1).FirstOrDefault();
                if (member == null)
                    return LoginState.WrongId;
                // The stored PassKey is the MD5 hex of the lower-cased hash followed by the
                // member's Salt, and it is compared case-insensitively.
                string passkey = Encryptor.Md5Hash(hash.ToLowerInvariant() + member.Salt, Encryptor.Md5Option.EncodeToLower);
                if (!passkey.Equals(member.PassKey, StringComparison.OrdinalIgnoreCase))
                    return LoginState.WrongId;
                // An unknown account and a wrong password both give WrongId, and Locked is
                // reported only after the password has matched.
                if (member.Locked)
                    return LoginState.Locked;
                SetScriptCertify(context, member, expires);
                return LoginState.Success;
            }
            catch (SqlException)
            {
                // Only database errors become SystemError; any other exception reaches the caller.
                return LoginState.SystemError;
            }
        }

        /// <summary>
        /// 颁发登录凭证；expires晚于当前时间时Cookie保存到该时间，否则随浏览器关闭失效
        /// </summary>
        public static void SetScriptCertify(HttpContext context, MemberInfo member, DateTime expires)
        {
            // With the single setting, every sign-in gets a new certify, which ends earlier
            // sessions. Otherwise the existing certify is reused, and a new one is made only after
            // ResetCertify has cleared it.
            if (Setting.single || member.Certify == Guid.Empty)
                member.Certify = Guid.NewGuid();
            member.LoginTime = DateTime.Now;
            member.LoginIp = context.Request.UserHostAddress ?? member.LoginIp;
            member.LoginCount++;
            new Execution<MemberInfo>().Update("Certify,LoginTime,LoginIp,LoginCount",
                member.Certify, member.LoginTime, member.LoginIp, member.LoginCount)
                .Where(SqlLogic.And, SqlComparison.Equal, "Id", member.Id).Realize();

            // The cookie keeps the member's login page under the configured workpath; ResetCertify
            // carries that page into the signed-out cookie.
            HttpCookie cookie = NewCookie(Setting.workpath + member.LoginPage);
            cookie.Values["id"] = member.Id.ToString();
            cookie.Values["certify"] = member.Certify.ToString("N");
            // An expires of now or earlier leaves Expires unset, which makes a session cookie.
            if (expires > DateTime.Now)
                cookie.Expires = expires;
            context.Response.Cookies.Set(cookie);

            // Refreshes the per-request cache, so a GetIdentity call later in this request sees
            // the member before the new cookie comes back on the next request.
            member.Menu = GetMenu(member);
            context.Items[ItemKey] = member;
        }

        /// <summary>
        /// 注销：收回登录凭证，Cookie只保留登录页
        /// </summary>
        public static void ResetCertify(HttpContext context)
        {
            MemberInfo member = GetIdentity(context);
            // Clearing Certify in the database also ends every other session that shares it.
            if (member != null)
                new Execution<MemberInfo>().Update("Certify", Guid.Empty)
                    .Where(SqlLogic.And, SqlComparison.Equal, "Id", member.Id).Realize();
            HttpCookie old = context.Request.Cookies[Setting.cookiename];
            // The replacement cookie keeps only the login page read from the incoming cookie, so
            // id and certify are dropped on the client.
            string page = old == null ? null : old.Values.Get("page");
            context.Response.Cookies.Set(NewCookie(page ?? string.Empty));
            context.Items[ItemKey] = null;
        }

        private static HttpCookie NewCookie(string page)
        {
            HttpCookie cookie = new HttpCookie(Setting.cookiename);
            cookie.HttpOnly = true;
            // Domain and Path are set only when configured, the same way at sign-in and sign-out,
            // so the sign-out cookie replaces the sign-in cookie.
            if (!string.IsNullOrEmpty(Setting.cookiedomain))
                cookie.Domain = Setting.cookiedomain;
            if (!string.IsNullOrEmpty(Setting.cookiepath))
                cookie.Path = Setting.cookiepath;
            cookie.Values["page"] = page;
            return cookie;
        }

        /// <summary>
        /// 成员的菜单权限：角色菜单与个人管理菜单
        /// </summary>
        private static List<int> GetMenu(MemberInfo member)
        {
            string menu = member.MgmtMenu;
            RolesInfo role = new Execution<RolesInfo>().Select()
                .Where(SqlLogic.And, SqlComparison.Equal, "Id", member.Rolse).Take(1).FirstOrDefault();
            // Without a role matching member.Rolse, only the member's own MgmtMenu is used.
            if (role != null)
                menu += "," + role.Menu;
            List<int> list = new List<int>();
            // The member's own ids come first, then the role's; pieces that are not numbers are
            // skipped and repeats are dropped. For example, "3,5" plus ",5,7" gives [3, 5, 7].
            foreach (string s in menu.Split(','))
            {
                int id;
                if (int.TryParse(s, out id) && !list.Contains(id))
                    list.Add(id);
            }
            return list;
        }
    }
}
