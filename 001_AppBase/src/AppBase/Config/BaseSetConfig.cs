using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using Inter.Common;
using System.Xml.Schema;
using System.Web.Caching;

namespace AppBase.Config
{
    /// <summary>
    /// 基本设置
    /// </summary>
    [XmlRoot("configuration")]
    [Serializable()]
    public class BaseSetConfig
    {
        /// <summary>
        /// Created on the first SyncRoot read; it guards loading, saving and clearing of the shared
        /// instance.
        /// </summary>
        private static object _syncRoot;

        private static BaseSetConfig _instance;

        private string _sitename;

        private string _copyright;

        private string _recordcode;

        private string _Corpaccount;
        private string _spnumber;

        private string _domain = "http://www.site.example/";

        private List<string> _master = new List<string>();
        private bool _issend = true;

        /// <summary>
        /// Anchored at both ends: the input must be one of the listed three-digit prefixes followed
        /// by exactly eight digits. An 11-character number can match, but a 12-digit input never
        /// does.
        /// </summary>
        private string _mobilepattern = "^(134|135|136|137|138|139|150|151|152|157|158|159|187|188)\\d{8}$";

        private string _doctemplate = "@Office/Template/default.doc";

        private string _workroot = string.Empty;
        private List<string> _account = new List<string>();

        /// <summary>
        /// Computed once when the type initializes, from the application base directory.
        /// </summary>
        public static readonly string srcfile = System.IO.Path.Combine(AppDomain.CurrentDomain.SetupInformation.ApplicationBase, "config", "siteinfo.config");

        private BaseSetConfig()
        {
        }

        private static object SyncRoot
        {
            get
            {
                if (_syncRoot == null)
                {
                    _syncRoot = new object();
                }
                return _syncRoot;
            }
        }

        /// <summary>
        /// Matches the CacheItemRemovedCallback signature so it can be handed to
        /// ObjXmlConverter.Load. Clearing _instance makes the next Instance read load the file
        /// again.
        /// </summary>
        private static void Reset(string key, object o, CacheItemRemovedReason reason)
        {
            if (_instance != null)
            {
                lock (SyncRoot)
                {
                    _instance = null;
                }
            }
        }

        /// <summary>
        /// Takes the same lock as loading, so a save and a reload of the shared instance do not
        /// overlap through this class.
        /// </summary>
        public bool Save()
        {
            lock (SyncRoot)
            {
                return ObjXmlConverter.Save<BaseSetConfig>(this, srcfile);
            }
        }

        public static BaseSetConfig Instance
        {
            get
            {
                if (_instance == null)
                {
                    lock (SyncRoot)
                    {
                        // A null result from Load is replaced by a new object below, so Instance
                        // does not return null.
                        _instance = ObjXmlConverter.Load<BaseSetConfig>(srcfile, new CacheItemRemovedCallback(Reset));
                        if (_instance == null)
                        {
                            _instance = new BaseSetConfig();
                        }
                    }
                }
                return _instance;
            }
        }

        public bool IsMaster(string master)
        {
            // Reads the shared Instance's list, not this object's, so the answer is the same
            // whichever object it is called on. string.Equals is ordinal and case-sensitive, so
            // "admin" does not match "Admin".
            foreach (var s in Instance.master)
            {
                if (s.Equals(master))
                    return true;
            }
            return false;
        }

        public bool AccountExist(string account)
        {
            // Same exact, case-sensitive comparison as IsMaster, against the shared Instance's
            // account list.
            foreach (var s in Instance.account)
            {
                if (s.Equals(account))
                    return true;
            }
            return false;
        }

        /// <summary>
        /// 网站名称
        /// </summary>
        public string sitename
        {
            // Both directions fall back to the fixed default name, so clearing the setting
            // restores the default instead of storing null.
            get { return _sitename ?? "智能办公综合管理平台"; }
            set { _sitename = value ?? "智能办公综合管理平台"; }
        }

        /// <summary>
        /// 域名
        /// </summary>
        public string domain
        {
            get { return _domain; }
            set { _domain = value; }
        }

        /// <summary>
        /// 版权所有
        /// </summary>
        public string copyright
        {
            get { return _copyright ?? string.Empty; }
            set { _copyright = value ?? string.Empty; }
        }

        /// <summary>
        /// 备案号
        /// </summary>
        public string recordcode
        {
            get { return _recordcode ?? string.Empty; }
            set { _recordcode = value ?? string.Empty; }
        }

        /// <summary>
        /// 管理者帐号
        /// </summary>
        public List<string> master
        {
            get { return _master; }

            set { _master = value; }
        }

        /// <summary>
        /// 邮件发送
        /// </summary>
        public bool issend
        {
            get { return _issend; }
            set { _issend = value; }
        }

        /// <summary>
        /// 默认颁发手机匹配
        /// </summary>
        public string mobilepattern
        {
            get { return _mobilepattern; }
            set { _mobilepattern = value; }
        }


        /// <summary>
        /// 默认公文模板
        /// </summary>
        public string doctemplate
        {
            get { return _doctemplate; }
            set { _doctemplate = value; }
        }

        /// <summary>
        /// 企业帐号
        /// </summary>
        public string corpaccount
        {
            get { return _Corpaccount; }
            set { _Corpaccount = value; }
        }

        /// <summary>
        /// 发送端口
        /// </summary>
        public string spnumber
        {
            get { return _spnumber; }
            set { _spnumber = value; }
        }

        /// <summary>
        /// 工作目录
        /// </summary>
        public string workroot
        {
            get { return _workroot; }
            set { _workroot = value; }
        }

        public List<string> account
        {
            get { return _account; }
            set { _account = value; }
        }
    }
}
