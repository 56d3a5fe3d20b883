/*
 * Reads rows from the Wp_infos set of DBMAINContext and maps them into view models: a short list
 * shape carrying SEARCH_VALUE and a few contact columns, and a detail shape carrying every mapped
 * column. Each method opens its own context, builds a LINQ query and materializes it before the
 * using block disposes the context. So no state is shared between calls, and they can run in any
 * order. The list methods filter by substring when given a term and sort by descending RSEQNO. The
 * detail methods pick one row by RUID, by RSEQNO, or by the lowest or highest RSEQNO.
 */
using System.Collections.Generic;
using System.Linq;

namespace APPBASE.Models {

    public class WpDS {
        /// <summary>
        /// Returns the list view of all rows, or only the matching rows when id is non-null; id is
        /// a search term here, not a key.
        /// </summary>
        public List<Wp_ListVM> getDatalist(string id = null) {
            using (DBMAINContext db = new DBMAINContext()) {
                // The query stays an IQueryable, so the optional filter and sort below are
                // composed into the same database query rather than applied in memory.
                IQueryable<Wp_ListVM> query = db.Wp_infos.Select((Wp_info tb) => new Wp_ListVM {
                    RSEQNO = tb.RSEQNO,
                    RUID = tb.RUID,
                    DTA_STS = tb.DTA_STS,
                    SEARCH_VALUE = tb.SEARCH_VALUE,
                    NAMA_WP = tb.NAMA_WP,
                    NPWP = tb.NPWP,
                    KODETELEPON_WP = tb.KODETELEPON_WP,
                    TELP_WP = tb.TELP_WP
                });
                // A null id skips filtering and returns every row. Otherwise this is a substring
                // match on SEARCH_VALUE, so id "12" also keeps a row whose SEARCH_VALUE is "A123".
                if (id != null)
                    query = query.Where(fld => fld.SEARCH_VALUE.Contains(id));
                // ToList runs the query while db is still open; returning the IQueryable instead
                // would leave it to run after disposal.
                return query.OrderByDescending(fld => fld.RSEQNO)
                .ToList()
                ; 
            }
            
        }
        /// <summary>
        /// Looks up one row by its RUID string; the int? overload below looks up by RSEQNO, and
        /// callers choose between them by argument type.
        /// </summary>
        public Wp_DetailVM getData(string id = null) {
            using (DBMAINContext db = new DBMAINContext()) {
                // SingleOrDefault returns the default value when no row has this RUID and throws
                // when more than one does, so RUID is treated as unique.
                return (from tb in db.Wp_infos
                              where tb.RUID == id
                              select new Wp_DetailVM {
                                  RSEQNO = tb.RSEQNO,
                                  RUID = tb.RUID,
                                  DTA_STS = tb.DTA_STS,
                                  ID_WP = tb.ID_WP,
                                  NAMA_WP = tb.NAMA_WP,
                                  NPWP = tb.NPWP,
                                  ALAMAT_WP = tb.ALAMAT_WP,
                                  KOTA_WP = tb.KOTA_WP,
                                  KODEPOS_WP = tb.KODEPOS_WP,
                                  TELP_WP = tb.TELP_WP,
                                  TTD_WP = tb.TTD_WP,
                                  JABATAN_WP = tb.JABATAN_WP,
                                  KODETELEPON_WP = tb.KODETELEPON_WP,
                                  KODEFAX_WP = tb.KODEFAX_WP,
                                  FAX_WP = tb.FAX_WP,
                                  NAMA_OP = tb.NAMA_OP,
                                  ALAMAT_OP = tb.ALAMAT_OP
                              }).SingleOrDefault();
                ; 
            }
            
        }
        /// <summary>
        /// Builds the same query as getDatalist, with the same filter and ordering, but projects
        /// into Wp_ListgridVM instead of Wp_ListVM.
        /// </summary>
        public List<Wp_ListgridVM> getDatalistgrid(string id = null) {
            using (DBMAINContext db = new DBMAINContext()) {
                IQueryable<Wp_ListgridVM> query = db.Wp_infos.Select((Wp_info tb) => new Wp_ListgridVM {
                    RSEQNO = tb.RSEQNO,
                    RUID = tb.RUID,
                    DTA_STS = tb.DTA_STS,
                    SEARCH_VALUE = tb.SEARCH_VALUE,
                    NAMA_WP = tb.NAMA_WP,
                    NPWP = tb.NPWP,
                    KODETELEPON_WP = tb.KODETELEPON_WP,
                    TELP_WP = tb.TELP_WP
                });
                // Substring filter on SEARCH_VALUE, applied only when id is non-null, as in
                // getDatalist.
                if (id != null)
                    query = query.Where(fld => fld.SEARCH_VALUE.Contains(id));
                return query.OrderByDescending(fld => fld.RSEQNO)
                .ToList()
                ; 
            }
            
        }
        /// <summary>
        /// Same detail projection as the RUID overload, but the match is on the numeric RSEQNO.
        /// </summary>
        public Wp_DetailVM getData(int? id = null) {
            using (DBMAINContext db = new DBMAINContext()) {
                // Throws if two rows share the RSEQNO and yields the default value if none match.
                return (from tb in db.Wp_infos
                              where tb.RSEQNO == id
                              select new Wp_DetailVM {
                                  RSEQNO = tb.RSEQNO,
                                  RUID = tb.RUID,
                                  DTA_STS = tb.DTA_STS,
                                  ID_WP = tb.ID_WP,
                                  NAMA_WP = tb.NAMA_WP,
                                  NPWP = tb.NPWP,
                                  ALAMAT_WP = tb.ALAMAT_WP,
                                  KOTA_WP = tb.KOTA_WP,
                                  KODEPOS_WP = tb.KODEPOS_WP,
                                  TELP_WP = tb.TELP_WP,
                                  TTD_WP = tb.TTD_WP,
                                  JABATAN_WP = tb.JABATAN_WP,
                                  KODETELEPON_WP = tb.KODETELEPON_WP,
                                  KODEFAX_WP = tb.KODEFAX_WP,
                                  FAX_WP = tb.FAX_WP,
                                  NAMA_OP = tb.NAMA_OP,
                                  ALAMAT_OP = tb.ALAMAT_OP
                              }).SingleOrDefault();
                ; 
            }
            
        }
        /// <summary>
        /// Returns the row with the lowest RSEQNO, or the default value when the table is empty.
        /// </summary>
        public Wp_DetailVM getData_first() {
            using (DBMAINContext db = new DBMAINContext()) {
                return (from tb in db.Wp_infos
                              select new Wp_DetailVM {
                                  RSEQNO = tb.RSEQNO,
                                  RUID = tb.RUID,
                                  DTA_STS = tb.DTA_STS,
                                  ID_WP = tb.ID_WP,
                                  NAMA_WP = tb.NAMA_WP,
                                  NPWP = tb.NPWP,
                                  ALAMAT_WP = tb.ALAMAT_WP,
                                  KOTA_WP = tb.KOTA_WP,
                                  KODEPOS_WP = tb.KODEPOS_WP,
                                  TELP_WP = tb.TELP_WP,
                                  TTD_WP = tb.TTD_WP,
                                  JABATAN_WP = tb.JABATAN_WP,
                                  KODETELEPON_WP = tb.KODETELEPON_WP,
                                  KODEFAX_WP = tb.KODEFAX_WP,
                                  FAX_WP = tb.FAX_WP,
                                  NAMA_OP = tb.NAMA_OP,
                                  ALAMAT_OP = tb.ALAMAT_OP
                              }).OrderBy(fld => fld.RSEQNO).FirstOrDefault();
                // The sort is applied after the projection, which works because RSEQNO is
                // projected. With RSEQNO values 3, 7 and 12, this returns the row with 3.
                ; 
            }
            
        }
        /// <summary>
        /// Mirror of getData_first, using a descending sort, so it returns the row with the highest
        /// RSEQNO.
        /// </summary>
        public Wp_DetailVM getData_last() {
            using (DBMAINContext db = new DBMAINContext()) {
                return (from tb in db.Wp_infos
                              select new Wp_DetailVM {
                                  RSEQNO = tb.RSEQNO,
                                  RUID = tb.RUID,
                                  DTA_STS = tb.DTA_STS,
                                  ID_WP = tb.ID_WP,
                                  NAMA_WP = tb.NAMA_WP,
                                  NPWP = tb.NPWP,
                                  ALAMAT_WP = tb.ALAMAT_WP,
                                  KOTA_WP = tb.KOTA_WP,
                                  KODEPOS_WP = tb.KODEPOS_WP,
                                  TELP_WP = tb.TELP_WP,
                                  TTD_WP = tb.TTD_WP,
                                  JABATAN_WP = tb.JABATAN_WP,
                                  KODETELEPON_WP = tb.KODETELEPON_WP,
                                  KODEFAX_WP = tb.KODEFAX_WP,
                                  FAX_WP = tb.FAX_WP,
                                  NAMA_OP = tb.NAMA_OP,
                                  ALAMAT_OP = tb.ALAMAT_OP
                              }).OrderByDescending(fld => fld.RSEQNO).FirstOrDefault();
                // With RSEQNO values 3, 7 and 12, the descending sort makes 12 the first element,
                // and FirstOrDefault returns it.
                ; 
            }
            
        }
    }
}
