/*
 * Holds the URL rewrite rules as a list deserialized from config/urlrewriter.config under the
 * application base directory, exposed as a lazily loaded singleton. Instance loads the file
 * through ObjXmlConverter.Load and hands it the static Reset as a CacheItemRemovedCallback. When
 * that cache item is removed, the singleton is cleared and the next access reloads the file. A
 * null load result falls back to an empty list. Save writes the current list back to the same file
 * under the shared lock.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Serialization;
using System.Web.Caching;
using Inter.Common;

namespace AppBase.Config
{
    [XmlRoot("configuration")]
    [Serializable]
    public sealed class UrlRewriterConfig : List<UrwRule>
    {
        private UrlRewriterConfig()
        { }

        private static readonly string resfile = System.IO.Path.Combine(AppDomain.CurrentDomain.SetupInformation.ApplicationBase, "config", "urlrewriter.config");
        private static object _syncRoot;
        /// <summary>
        /// 管理线程同步锁的实例
        /// </summary>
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
        /// 重置该类
        /// </summary>
        /// <param name="key"></param>
        /// <param name="o"></param>
        /// <param name="reason"></param>
        public static void Reset(string key, object o, CacheItemRemovedReason reason)
        {
            // The callback's arguments are ignored; clearing _instance makes the next Instance
            // read reload the file.
            if (_instance != null)
            {
                lock (SyncRoot)
                {
                    _instance = null;
                }
            }
        }

        private static UrlRewriterConfig _instance;

        public static UrlRewriterConfig Instance
        {
            get
            {
                if (_instance == null)
                {
                    lock (SyncRoot)
                    {
                        // Reset is registered here, so removing the corresponding cache item
                        // clears this singleton.
                        _instance = ObjXmlConverter.Load<UrlRewriterConfig>(resfile, new CacheItemRemovedCallback(Reset));
                        // The fallback keeps Instance non-null, so callers can enumerate the rules
                        // without a null check.
                        if (_instance == null) _instance = new UrlRewriterConfig();
                    }
                }
                return _instance;
            }
        }

        /// <summary>
        /// Returns ObjXmlConverter.Save's result. It takes the same SyncRoot lock used for loading,
        /// so a save and a load never run at the same time.
        /// </summary>
        public bool Save()
        {
            lock (SyncRoot)
            {
                return ObjXmlConverter.Save<UrlRewriterConfig>(this, resfile);
            }
        }

        /// <summary>
        /// Clears the shared static singleton, not just this object, so the next Instance read
        /// reloads from disk; this path takes no lock.
        /// </summary>
        public void Reset()
        {
            _instance = null;
        }
    }

    /// <summary>
    /// 地址处理方式
    /// </summary>
    public enum RewriteType
    {
        /// <summary>
        /// 重写：服务器端转到目标地址
        /// </summary>
        Rewrite
    }

    /// <summary>
    /// A new rule is enabled, has HoldQuery true and type Rewrite, and has empty LookFor and SendTo
    /// until they are set.
    /// </summary>
    public class UrwRule
    {
        private string _rulename="规则名称";
        private bool _enable = true;
        private bool _holdquery = true;
        private RewriteType _urwtype = RewriteType.Rewrite;
        private string _lookfor = string.Empty;
        private string _sendto = string.Empty;

        public UrwRule()
        { }

        public UrwRule(string rulename, bool enable, bool holdquery, RewriteType rewritetype, string lookfor, string sendto)
        {
            _rulename = rulename;
            _enable = enable;
            _holdquery = holdquery;
            _urwtype = rewritetype;
            _lookfor = lookfor;
            _sendto = sendto;
        }

        public string RuleName
        {
            get { return _rulename; }
            set { _rulename = value; }
        }

        public bool Enable
        {
            get { return _enable; }
            set { _enable = value; }
        }

        public bool HoldQuery
        {
            get { return _holdquery; }
            set { _holdquery = value; }
        }

        public RewriteType UrwType
        {
            get { return _urwtype; }
            set { _urwtype = value; }
        }

        public string LookFor
        {
            get { return _lookfor; }
            set { _lookfor = value; }
        }

        public string SendTo
        {
            get { return _sendto; }
            set { _sendto = value; }
        }
    }
}
