/*
 * Decides where an ASP.NET request goes based on sign-on state, and holds the sign-on settings
 * loaded from an XML file. VerifyIdentity runs a check delegate supplied by the caller, then asks
 * the shared SignonConfig.Instance whether the request URL is a login page. Signed-in users are
 * sent away from login pages and users who are not signed in are sent to a login page.
 * SignonConfig is a lazily loaded singleton whose sysmgmt parameters supply the work path, page
 * names and platform list that both the redirects and the login-page checks build URLs from. Save
 * writes the object back to the same file.
 */
namespace AppBase.Agent.Signon
{
    #region 参照
    using System;
    using System.Data;
    using System.Web;
    using System.Text;
    using System.Text.RegularExpressions;
    using System.Web.Security;
    using System.Xml.Serialization;
    using Inter.Common;
    
    #endregion

    #region 工具类

    internal static class SignonUtils
    {
        /// <summary>
        /// Turns a path-like pattern into an anchored, case-insensitive regex: a leading ~ is
        /// dropped and a leading / is ensured, so "~admin/.*" becomes "^/admin/.*$" and matches
        /// "/Admin/list.aspx". An empty pattern or path gives false, and any other regex characters
        /// in the pattern keep their regex meaning.
        /// </summary>
        internal static bool MatchPath(string pattern, string srcpath)
        {
            if (string.IsNullOrEmpty(pattern) || string.IsNullOrEmpty(srcpath))
                return false;
            if (pattern.StartsWith("~"))
                pattern = pattern.Remove(0, 1);
            if (!pattern.StartsWith("/"))
                pattern = "/" + pattern;
            pattern = "^" + pattern + "$";
            return Regex.IsMatch(srcpath, pattern, RegexOptions.IgnoreCase);
        }

        /// <summary>
        /// 处理SESSION
        /// </summary>
        /// <param name="context"></param>
        /// <param name="check"></param>
        /// <param name="setting"></param>
        internal static void VerifyIdentity(HttpContext context, CertifyCheck check, SignonParams setting)
        {
            bool cert = check(context);
            // The full absolute URI is compared, so CheckLoginPage only matches when workpath plus
            // the page name spells out the whole URL, scheme and host included.
            string url = context.Request.Url.AbsoluteUri;
            bool is_login = SignonConfig.Instance.CheckLoginPage(url);
            //如果已经验证身份
            if (cert)
            {
                //如果尝试登陆，直接跳转到工作地址
                if (is_login)
                    context.Response.Redirect(setting.workpath + setting.startpage, true);
            }
            //如果未经验证身份
            else
            {
                if (!is_login) //如果待访问页不是登录页，检查设置或Cookie，直接跳转到登录页面
                {
                    // The target starts as the default login page and may be replaced by the
                    // cookie's "page" value, with an empty value falling back to the default.
                    HttpCookie cookie = context.Request.Cookies[SignonConfig.Instance.sysmgmt.cookiename];
                    string jumppage = setting.workpath + setting.login;
                    if (cookie != null)
                        jumppage = cookie.Values.Get("page");
                    if (string.IsNullOrEmpty(jumppage))
                        jumppage = setting.workpath + setting.login;
                    // The cookie's page is kept only when the requested URL begins with the logout
                    // page; for any other URL the default login page replaces it.
                    if (!url.StartsWith(setting.workpath + setting.logout, StringComparison.OrdinalIgnoreCase))
                        jumppage = setting.workpath + setting.login;
                    context.Response.Redirect(jumppage, true);
                }
            }
        }

    }

    #endregion

    #region 登录系统管理配置

    [Serializable]
    [XmlRoot("configuration")]
    public class SignonConfig
    {

        /// <summary>
        /// Resolved once when the type loads, as config\signon.config under the application base
        /// directory.
        /// </summary>
        public static readonly string srcfile = System.IO.Path.Combine(AppDomain.CurrentDomain.SetupInformation.ApplicationBase, "config", "signon.config");

        private static object _syncRoot = null;

        private static SignonConfig _ins = null;

        private SignonParams _sysmgmt = null;

        private SignonConfig() { }

        private static object SyncRoot
        {
            get
            {
                if (_syncRoot == null)
                    _syncRoot = new object();
                return _syncRoot;
            }
        }

        /// <summary>
        /// Cache-removal callback passed to ObjXmlConverter.Load; clearing _ins makes the next
        /// Instance access read the file again.
        /// </summary>
        private static void Reset(string key, object o, System.Web.Caching.CacheItemRemovedReason reason)
        {
            if (_ins != null)
            {
                lock (SyncRoot)
                {
                    _ins = null;
                }
            }
        }

        public static SignonConfig Instance
        {
            get
            {
                if (_ins == null)
                {
                    lock (SyncRoot)
                    {
                        // If loading yields null, a default config with a new SignonParams is
                        // used, so sysmgmt is set on this path too.
                        _ins = ObjXmlConverter.Load<SignonConfig>(srcfile, new System.Web.Caching.CacheItemRemovedCallback(Reset));
                        if (_ins == null)
                        {
                            _ins = new SignonConfig();
                            _ins.sysmgmt = new SignonParams();
                        }
                    }
                }
                return _ins;
            }
        }

        public SignonParams sysmgmt
        {
            get { return _sysmgmt; }
            set { _sysmgmt = value; }
        }

        public bool Save()
        {
            lock (SyncRoot)
            {
                return ObjXmlConverter.Save<SignonConfig>(this, srcfile);
            }
        }

        public void Reset()
        {
            _ins = null;
        }

        /// <summary>
        /// 检查是否登录页
        /// </summary>
        /// <param name="url"></param>
        /// <returns></returns>
        public bool CheckLoginPage(string url)
        {
            // Exact, case-insensitive match of workpath + page against the URL, first for the main
            // login page and then for each platform's LoginPage.
            string page = sysmgmt.workpath + sysmgmt.login;
            if (page.Equals(url, StringComparison.OrdinalIgnoreCase))
                return true;
            foreach (PlatFormItem item in this.sysmgmt.Item)
            {
                page = sysmgmt.workpath + item.LoginPage;
                if (page.Equals(url, StringComparison.OrdinalIgnoreCase))
                    return true;
            }
            return false; ;
        }

        /// <summary>
        /// Unlike CheckLoginPage, this compares the bare LoginPage without workpath and returns the
        /// first matching platform, or null.
        /// </summary>
        public PlatFormItem GetPlatForm(string url)
        {
            foreach (PlatFormItem item in this.sysmgmt.Item)
            {
                if (item.LoginPage.Equals(url, StringComparison.OrdinalIgnoreCase))
                    return item;
            }
            return null;
        }

        public static string GetLoginStateDescription(LoginState state)
        {
            // The enum member name (format "G") is used as the resource key, so each LoginState
            // value needs a resource entry of the same name.
            return LoginStateDescription.ResourceManager.GetString(state.ToString("G"));
        }
    }

    #endregion
}
