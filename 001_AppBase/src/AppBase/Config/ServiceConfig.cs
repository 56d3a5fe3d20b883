/*
 * Holds local service settings: an IP whitelist and a default role id. They are loaded from
 * config/service.config under the application base directory into one shared instance. Instance
 * loads lazily through ObjXmlConverter, registers the static Reset as a cache removal callback,
 * and creates a new object when the load returns null. Save writes the object back to the same
 * file.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using Inter.Common;
using System.Xml.Schema;
using System.Web.Caching;

namespace AppBase.Config
{
    /// <summary>
    /// 本地服务配置
    /// </summary>
    [XmlRoot("configuration")]
    [Serializable()]
    public sealed class ServiceConfig
    {
        private static readonly string resfile = System.IO.Path.Combine(AppDomain.CurrentDomain.SetupInformation.ApplicationBase, "config", "service.config");

        private static object _syncRoot;

        private static ServiceConfig _instance;

        private List<string> _iplist = new List<string>(); //ip 过滤

        /// <summary>
        /// Stays 0 when the loaded file does not supply a value.
        /// </summary>
        private int _rolse = 0; // 默认角色ID

        private ServiceConfig()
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
        /// Static callback handed to ObjXmlConverter.Load. Clearing _instance makes the next
        /// Instance read reload the file.
        /// </summary>
        public static void Reset(string key, object o, CacheItemRemovedReason reason)
        {
            if (_instance != null)
            {
                lock (SyncRoot)
                {
                    _instance = null;
                }
            }
        }

        public static ServiceConfig Instance
        {
            get
            {
                if (_instance == null)
                {
                    lock (SyncRoot)
                    {
                        _instance = ObjXmlConverter.Load<ServiceConfig>(resfile, new CacheItemRemovedCallback(Reset));
                        if (_instance == null)
                        {
                            _instance = new ServiceConfig();
                        }
                    }
                }
                return _instance;
            }
        }

        public bool Save()
        {
            lock (SyncRoot)
            {
                return ObjXmlConverter.Save<ServiceConfig>(this, resfile);
            }
        }

        /// <summary>
        /// Clears the shared instance whichever object it is called on; the next Instance read
        /// loads the file again.
        /// </summary>
        public void Reset()
        {
            _instance = null;
        }

        /// <summary>
        /// 配置ip 白名单
        /// </summary>
        /// <param name="ip"></param>
        /// <returns></returns>
        public bool isip(string ip)
        {
            // Reads the shared Instance's whitelist and matches whole strings exactly. There is no
            // wildcard or range matching, and an entry with extra spaces does not match.
            foreach (var s in Instance.iplist)
            {
                if (s.Equals(ip))
                    return true;
            }
            return false;
        }

        /// <summary>
        /// 配置ip 白名单
        /// </summary>
        public List<string> iplist
        {
            get { return _iplist; }
            set { _iplist = value; }
        }

        /// <summary>
        /// 默认角色ID
        /// </summary>
        public int rolse
        {
            get { return _rolse; }
            set { _rolse = value; }
        }
    }
}
