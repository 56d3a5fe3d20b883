/*
 * Keeps every MenuInfo row in a static dictionary keyed by Id. The rows are read from the database
 * on the first MenuList access and reused after that. Lookups by parent id and by id read from
 * this cache. Reset empties the cache so that the next MenuList read queries again.
 */
using System.Collections.Generic;
using System.Linq;
using Inter.Data.SqlQuery;
using AppBase.Model;

namespace AppBase.Accessor
{
    public static class MenuAccessor
    {
        private static Dictionary<int, MenuInfo> _menulist;

        private static readonly object SyncRoot = new object();

        public static Dictionary<int, MenuInfo> MenuList
        {
            get
            {
                if (_menulist == null)
                {
                    lock (SyncRoot)
                    {
                        Execution<MenuInfo> ex = new Execution<MenuInfo>();
                        // ToDictionary throws if two rows share an Id, so the load fails as a
                        // whole instead of keeping only one of them.
                        _menulist = ex.Select().Desc("Odr").Asc("Id").ToDictionary(ug => ug.Id);
                    }
                }
                return _menulist;
            }
        }

        public static void Reset()
        {
            if (_menulist != null)
            {
                lock (SyncRoot)
                {
                    // Clear empties the dictionary instance itself, so a caller still holding the
                    // dictionary returned by an earlier MenuList read sees it empty.
                    _menulist.Clear();
                    _menulist = null;
                }
            }
        }

        public static Dictionary<int, MenuInfo> GetAllMenuList(int pid)
        {
            // Builds a new dictionary of direct children of pid, hidden ones included, so changes
            // to the result never touch the cache.
            return MenuList.Values.Where(_sub => _sub.ParentId == pid).ToDictionary(_sub => _sub.Id);
        }

        public static Dictionary<int, MenuInfo> GetMenuList(int pid)
        {
            return MenuList.Values.Where(_sub => _sub.ParentId == pid && _sub.Show).ToDictionary(_sub => _sub.Id);
        }


        public static MenuInfo GetChannel(int id)
        {
            // Returns null for an unknown id instead of throwing.
            return MenuList.ContainsKey(id) ? MenuList[id] : null;
        }

    }
}
