/*
 * Keeps one shared list of named integer values, read from config/validate.config under the
 * application base directory, with "configuration" as the XML root element. Instance loads the
 * file on first use and falls back to an empty list when loading gives null. Reset clears the
 * shared copy so the next Instance read loads the file again. Save writes the list back, and
 * GetVal reads values by name, giving 0 for unknown names.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Serialization;
using System.Web.Caching;

using Inter.Common;

namespace AppBase.Config
{
    [Serializable]
    [XmlRoot("configuration")]
    public sealed class ValidateConfig : List<ValidateItem>
    {
        private static readonly string resfile = System.IO.Path.Combine(AppDomain.CurrentDomain.SetupInformation.ApplicationBase,
            "config", "validate.config");

        private static Object _syncRoot;
        private static ValidateConfig _instance;

        private ValidateConfig() { }

        private static object SyncRoot
        {
            get
            {
                if (_syncRoot == null) _syncRoot = new object();
                return _syncRoot;
            }
        }

        /// <summary>
        /// Has the CacheItemRemovedCallback signature and is handed to the loader, so removal of
        /// the cached entry drops the shared instance. The key, value and reason arguments are not
        /// used.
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

        public static ValidateConfig Instance
        {
            get
            {
                if (_instance == null)
                {
                    lock (SyncRoot)
                    {
                        _instance = ObjXmlConverter.Load<ValidateConfig>(resfile
                            , new CacheItemRemovedCallback(ValidateConfig.Reset)
                            );
                        if (_instance == null) _instance = new ValidateConfig();
                    }
                }
                return _instance;
            }
        }

        /// <summary>
        /// Writes this list, which need not be Instance, under the same lock used for loading.
        /// </summary>
        public bool Save()
        {
            lock (SyncRoot)
                return ObjXmlConverter.Save<ValidateConfig>(this, resfile);
        }
        
        public void Reset()
        {
            _instance = null;
        }

        /// <summary>
        /// Always searches the shared Instance. List.Find returns the first item with the name, so
        /// any later duplicates are never read.
        /// </summary>
        public int GetVal(string name)
        {
            ValidateItem item = Instance.Find(gg => gg.Name == name);
            return item == null ? 0 : item.Value;
        }

        /// <summary>
        /// Kept apart from the list contents; adding items to the list does not touch this
        /// property.
        /// </summary>
        private ValidateItem _Items = new ValidateItem();
        public ValidateItem Item
        {
            get
            {
                return _Items;
            }
            set
            {
                _Items = value;
            }
        }
    }

    public class ValidateItem
    {
        public ValidateItem() { }

        public ValidateItem(string name, int val)
        {
            _Name = name;
            _Value = val;
        }

        private string _Name = "itemname";
        public string Name
        {
            get {
                return _Name;
            }
            set {
                _Name = value;
            }
        }

        private int _Value = 0;
        public int Value
        {
            get {
                return _Value;
            }
            set {
                _Value = value;
            }
        }
    }
}
