/*
 * Reads Akun_infos rows into view models for list and single-record screens. Each method opens its
 * own DBMAINContext and disposes it before returning, so callers get detached objects. The
 * projection to the view model happens inside the query, so only the listed columns are selected.
 * getDatalist filters by text in SEARCH_VALUE and sorts newest first. getData finds one row by
 * RUID or by RSEQNO, and getData_first and getData_last pick the lowest and highest RSEQNO.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Data.Entity;
using AutoMapper;

namespace APPBASE.Models
{
    public class AkunDS
    {
        public AkunDS() {

        }
        /// <summary>
        /// Passing null returns every row; any other value keeps only rows whose SEARCH_VALUE
        /// contains it.
        /// </summary>
        public List<Akun_ListVM> getDatalist(string id = null)
        {
            List<Akun_ListVM> state;
            // The result is materialised into state inside the using block, because ToList has to
            // run the query while the context is still open.
            using (DBMAINContext db = new DBMAINContext())
            {
            IQueryable<Akun_ListVM> query = db.Akun_infos.Select(tb => new Akun_ListVM
            {
                RSEQNO = tb.RSEQNO,
                RUID = tb.RUID,
                DTA_STS = tb.DTA_STS,
                SEARCH_VALUE = tb.SEARCH_VALUE,
                KODE_AKUN = tb.KODE_AKUN,
                AKUN_PAJAK = tb.AKUN_PAJAK,
                KODE_SETORAN = tb.KODE_SETORAN,
                JENIS_SETORAN = tb.JENIS_SETORAN,
                KETERANGAN = tb.KETERANGAN
            });
            if (id != null)
            {
                // Entity Framework turns Contains into a SQL LIKE with wildcards on both sides, so
                // "AB" matches "XABY".
                query = query.Where(fld => fld.SEARCH_VALUE.Contains(id));
            }
            // Sorting by RSEQNO descending puts the highest sequence number first, for example 12,
            // 11, 10.
            state = query.OrderByDescending(fld => fld.RSEQNO).ToList();
            }
            return (state);
        }


public Akun_DetailVM getData(string id = null)
{
using (DBMAINContext db = new DBMAINContext())
{
            IQueryable<Akun_DetailVM> poVModel = from tb in db.Akun_infos where tb.RUID == id select new Akun_DetailVM { RUID = tb.RUID, DTA_STS = tb.DTA_STS, KODE_AKUN = tb.KODE_AKUN, AKUN_PAJAK = tb.AKUN_PAJAK, KODE_SETORAN = tb.KODE_SETORAN, JENIS_SETORAN = tb.JENIS_SETORAN, KETERANGAN = tb.KETERANGAN };

// SingleOrDefault returns null when no RUID matches and throws if more than one row matches, so
// RUID is expected to be unique.
return (poVModel.SingleOrDefault());
}
}


        public Akun_DetailVM getData(int? id = null)
        {
            using (DBMAINContext db = new DBMAINContext())
            {
                IQueryable<Akun_DetailVM> poVModel = from tb in db.Akun_infos.Where(tb => tb.RSEQNO == id) select new Akun_DetailVM { RSEQNO = tb.RSEQNO, RUID = tb.RUID, DTA_STS = tb.DTA_STS, KODE_AKUN = tb.KODE_AKUN, AKUN_PAJAK = tb.AKUN_PAJAK, KODE_SETORAN = tb.KODE_SETORAN, JENIS_SETORAN = tb.JENIS_SETORAN, KETERANGAN = tb.KETERANGAN };

                return (poVModel.SingleOrDefault());
            }
        }
        //---------------------------
        ///
        ///  GET FIRST OR LAST
        ///
        //---------------------------
        public Akun_DetailVM getData_first()
        {
            using (DBMAINContext db = new DBMAINContext())
            {
                IQueryable<Akun_DetailVM> poVModel = from tb in db.Akun_infos select new Akun_DetailVM { RSEQNO = tb.RSEQNO, RUID = tb.RUID, DTA_STS = tb.DTA_STS, KODE_AKUN = tb.KODE_AKUN, AKUN_PAJAK = tb.AKUN_PAJAK, KODE_SETORAN = tb.KODE_SETORAN, JENIS_SETORAN = tb.JENIS_SETORAN, KETERANGAN = tb.KETERANGAN };

                // Ordering before FirstOrDefault makes "first" mean the lowest RSEQNO, and an
                // empty table gives null.
                return (poVModel.OrderBy(fld => fld.RSEQNO).FirstOrDefault());
            }
        }
        public Akun_DetailVM getData_last()
        {
            using (DBMAINContext db = new DBMAINContext())
            {
                IQueryable<Akun_DetailVM> poVModel = from tb in db.Akun_infos select new Akun_DetailVM { RSEQNO = tb.RSEQNO, RUID = tb.RUID, DTA_STS = tb.DTA_STS, KODE_AKUN = tb.KODE_AKUN, AKUN_PAJAK = tb.AKUN_PAJAK, KODE_SETORAN = tb.KODE_SETORAN, JENIS_SETORAN = tb.JENIS_SETORAN, KETERANGAN = tb.KETERANGAN };

                // This is the same projection ordered descending, so it returns the row with the
                // highest RSEQNO, or null when there are no rows.
                return (poVModel.OrderByDescending(fld => fld.RSEQNO).FirstOrDefault());
            }
        }
    }
}
