/*
 * Reads configuration records from the Cfg_infos set of DBMAINContext and copies them into two
 * view-model shapes: a list item and a single-record detail with the same fields. Each method
 * creates and disposes its own context, so calls share no state and may run in any order.
 * getDatalist returns every row, while getData picks one row by RUID.
 */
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
                // The projection copies each column of the record into the list item.
                var q = from tb in db.Cfg_infos
                        select new Cfg_ListVM
                        {
                            RSEQNO = tb.RSEQNO,
                            RUID = tb.RUID,
                            DTA_STS = tb.DTA_STS,
                            ID_WP = tb.ID_WP,
                            ID_SSP = tb.ID_SSP
                        };
                // ToList runs the query while the context is still open, because a deferred query
                // returned here would run only after Dispose.
                return q.ToList();
            }
        }

        public Cfg_DetailVM getData(string id=null)
        {
            using (var db = new DBMAINContext())
            {
                var s = from tb in db.Cfg_infos
                        where tb.RUID == id
                        select new Cfg_DetailVM
                        {
                            RSEQNO = tb.RSEQNO,
                            RUID = tb.RUID,
                            DTA_STS = tb.DTA_STS,
                            ID_WP = tb.ID_WP,
                            ID_SSP = tb.ID_SSP
                        };
                // Returns null when no row has this RUID, and throws when more than one row shares
                // it.
                return s.SingleOrDefault();
            }
        }
    }
}
