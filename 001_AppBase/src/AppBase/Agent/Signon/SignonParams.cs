/*
 * Holds one set of sign-on settings as a plain serializable object: an authorization rule, cookie
 * name, domain and path, the site domain and directories, the login, logout and start pages, two
 * boolean switches, a platform list, a directory rule list, a single flag and the mode used to
 * store login data locally. Each property is a direct get and set over a private field, so the
 * class has no logic beyond the defaults set on its fields.
 */
using System;
using System.Collections.Generic;
using System.Web;
using AppBase.Util;
using Inter.Common;

namespace AppBase.Agent.Signon
{
    /// <summary>
    /// With [Serializable] the private fields themselves are what gets serialized, so every field
    /// type here, including PlatFormItem and StorageWays, has to support serialization for that to
    /// succeed.
    /// </summary>
    [Serializable]
    public class SignonParams
    {
        string _rule = string.Empty;
        string _cookiename = string.Empty;
        string _cookiedomain = string.Empty;
        string _cookiepath = string.Empty;
        /// <summary>
        /// These three start as null, unlike the other strings. Only workpath hides this by
        /// returning an empty string for a null field, so domain and workdir can still read back
        /// null.
        /// </summary>
        string _domain; string _workdir; string _workpath;
        string _login = string.Empty;
        string _logout = string.Empty;
        /// <summary>
        /// targetsign defaults to "url" rather than to an empty string.
        /// </summary>
        string _startpage = string.Empty; string _targetsign = "url";
        bool _checkcode; bool _clientencrypt;
        /// <summary>
        /// Both lists start empty rather than null, but their setters accept any value, including
        /// null.
        /// </summary>
        List<PlatFormItem> item = new List<PlatFormItem>();
        List<string> _logindirrule = new List<string>();
        bool _Single = false;
        /// <summary>
        /// Login data is kept in the session unless storage is set to another mode.
        /// </summary>
        StorageWays _storage = StorageWays.Session;

        public SignonParams() { }
        #region 数据结果

        /// <summary>
        /// 权限认证规则
        /// </summary>
        public string rule { get { return _rule; } set { _rule = value; } }
        #region Cookie
        /// <summary>
        /// cookiename
        /// </summary>
        public string cookiename { get { return _cookiename; } set { _cookiename = value; } }
        /// <summary>
        /// cookiedomain
        /// </summary>
        public string cookiedomain { get { return _cookiedomain; } set { _cookiedomain = value; } }
        /// <summary>
        /// cookiepath
        /// </summary>
        public string cookiepath { get { return _cookiepath; } set { _cookiepath = value; } }
        #endregion

        #region 文本内容 - 有文件路径决定

        /// <summary>
        /// 系统域名
        /// </summary>
        public string domain { get { return _domain; } set { _domain = value; } }
        /// <summary>
        /// 系统目录
        /// </summary>
        public string workdir { get { return _workdir; } set { _workdir = value; } }
        /// <summary>
        /// 业务文件目录
        /// </summary>
        public string workpath { get { return _workpath ?? string.Empty; } set { _workpath = value; } }
        /// <summary>
        /// 登陆页
        /// </summary>
        public string login { get { return _login; } set { _login = value; } }
        /// <summary>
        /// 注销页
        /// </summary>
        public string logout { get { return _logout; } set { _logout = value; } }
        /// <summary>
        /// 成功页
        /// </summary>
        public string startpage { get { return _startpage; } set { _startpage = value; } }

        /// <summary>
        /// targetsign
        /// </summary>
        public string targetsign { get { return _targetsign; } set { _targetsign = value; } }
        /// <summary>
        /// checkcode
        /// </summary>
        public bool checkcode { get { return _checkcode; } set { _checkcode = value; } }
        /// <summary>
        /// clientencrypt
        /// </summary>
        public bool clientencrypt { get { return _clientencrypt; } set { _clientencrypt = value; } }
        #endregion

        #region 禁止访客列表级
        public List<PlatFormItem> Item { get { return item; } set { item = value; } }
        public List<string> logindirrule { get { return _logindirrule; } set { _logindirrule = value; } }
        #endregion
        public bool single { get { return _Single; } set { _Single = value; } }
        #endregion

        /// <summary>
        /// 登录信息本地存储模式
        /// </summary>
        public StorageWays storage { get { return _storage; } set { _storage = value; } }
    }
}
