using System;
using System.Collections.Generic;
using System.Linq;

namespace APPBASE.Models
{
    public class Cfg_ListVM
    {
        public Nullable<int> RSEQNO { get; set; }

        public string RUID { get; set; }
        public string DTA_STS { get; set; }


        public Nullable<int> ID_WP { get; set; }

        public Nullable<int> ID_SSP { get; set; }
    }

    public class Cfg_DetailVM
    {
        public Nullable<int> RSEQNO { get; set; }

        public string RUID { get; set; }
        public string DTA_STS { get; set; }


        public Nullable<int> ID_WP { get; set; }

        public Nullable<int> ID_SSP { get; set; }
    }
    public class CfgDS
    {
        public List<Cfg_ListVM> getDatalist()
        {
            using (var db = new DBMAINContext())
            {
                // The projection sets no members, so every returned item keeps all properties
                // null.
                var q = from tb in db.Cfg_infos
                        select new Cfg_ListVM
                        {
                        };
                // The list is materialized before the context is disposed; an empty table gives an
                // empty list.
                return q.ToList();
            }
        }

        /// <summary>
        /// With the default null id, the filter compares RUID against null.
        /// </summary>
        public Cfg_DetailVM getData(string id=null)
        {
            using (var db = new DBMAINContext())
            {
                var s = from tb in db.Cfg_infos
                        where tb.RUID == id
                        select new Cfg_DetailVM
                        {

                        };
                // Returns null when no record matches and throws when more than one matches.
                return s.SingleOrDefault();
            }
        }
    }
}
