/*
 * Reads records from the Ssp_infos set of DBMAINContext and returns them as view models: a full
 * list, a filtered grid list, or one detail record found by RUID, by RSEQNO, or as the lowest or
 * highest RSEQNO. Each method opens its own context, builds one LINQ query that projects the
 * entity columns straight into the view model, runs it before the context is disposed, and returns
 * plain objects. No state is kept between calls, so the methods can be called in any order and on
 * any instance.
 */
namespace APPBASE.Models {
    using System;
    using System.Linq.Expressions;
    using System.Collections.Generic;
    using System.Linq;
    using System.Data.Entity;
    using System.ComponentModel.DataAnnotations;
    using AutoMapper;
    using System.Data;
    
    /// <summary>
    /// Holds no fields; every query method creates and disposes its own DBMAINContext, so one
    /// instance can serve any number of calls.
    /// </summary>
    public class SspDS  {  
    	
    	
    	/// <summary>
    	/// Empty constructor; there is nothing to initialise because each method gets its data
    	/// connection itself.
    	/// </summary>
    	public SspDS() {
    	}   
    	
        /// <summary>
        /// Returns every row with the full column set plus SEARCH_VALUE, unfiltered and unordered,
        /// so row order is whatever the database returns; an empty table gives an empty list, not
        /// null.
        /// </summary>
        public List<Ssp_ListVM> getDatalist() {    
            // The context lives only for this call; the query must be materialised inside the
            // using block, because a deferred query run after disposal would fail.
            using (DBMAINContext db = new DBMAINContext()) {
                // The projection into Ssp_ListVM is part of the query, so only the listed columns
                // are selected and the results are not entity objects the context tracks.
                var _tbs = db.Ssp_infos.Select(tb => new Ssp_ListVM {
                 RSEQNO = tb.RSEQNO, 					
                 RUID = tb.RUID, 					
                 DTA_STS = tb.DTA_STS, 					
                 WP_RUID = tb.WP_RUID, 					
                 AKUN_RUID = tb.AKUN_RUID, 					
                 ID_SSP = tb.ID_SSP, 					
                 CURRENCY_RUID = tb.CURRENCY_RUID, 					
                 CURRENCY_ID = tb.CURRENCY_ID, 					
                 CURRENCY_NM = tb.CURRENCY_NM, 					
                 CURRENCY_SYM = tb.CURRENCY_SYM, 					
                 JMLPEMBAYARAN = tb.JMLPEMBAYARAN, 					
                 TERBILANG = tb.TERBILANG, 					
                 MASAPAJAK = tb.MASAPAJAK, 					
                 TAHUNPAJAK = tb.TAHUNPAJAK, 					
                 TANGGAL = tb.TANGGAL, 					
                 TANDATANGAN = tb.TANDATANGAN, 					
                 TEMPAT = tb.TEMPAT, 					
                 KETETAPAN = tb.KETETAPAN, 					
                 NAMAPEMBAYAR = tb.NAMAPEMBAYAR, 					
                 NPWPPEMBAYAR = tb.NPWPPEMBAYAR, 					
                 AKUNPAJAK = tb.AKUNPAJAK, 					
                 PEMBAYARANLAIN = tb.PEMBAYARANLAIN, 					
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
                 ALAMAT_OP = tb.ALAMAT_OP, 					
                 KODE_AKUN = tb.KODE_AKUN, 					
                 AKUN_PAJAK = tb.AKUN_PAJAK, 					
                 KODE_SETORAN = tb.KODE_SETORAN, 					
                 JENIS_SETORAN = tb.JENIS_SETORAN, 					
                 KETERANGAN = tb.KETERANGAN, 					
                 SEARCH_VALUE = tb.SEARCH_VALUE, 					
                 });
                // ToList runs the query here while the context is still open; returning the
                // IQueryable itself would defer execution past the dispose.
                return _tbs.ToList();
            }
        }
        
        /// <summary>
        /// Finds one record by RUID and maps it with the detail column set, which omits
        /// SEARCH_VALUE. Because the int? overload also has a null default, a call with no argument
        /// or with a bare null literal is ambiguous and does not compile; pass a string-typed
        /// value.
        /// </summary>
        public Ssp_DetailVM getData(string id = null) {    
            // Short-lived context; it is disposed right after SingleOrDefault has run the query.
            using (DBMAINContext db = new DBMAINContext()) {
                // The filter comes before the projection, so the RUID comparison runs on the
                // entity column in the database query.
                var _tbs = db.Ssp_infos.Where(tb => tb.RUID == id).Select(tb => new Ssp_DetailVM {
                 RSEQNO = tb.RSEQNO, 					
                 RUID = tb.RUID, 					
                 DTA_STS = tb.DTA_STS, 					
                 WP_RUID = tb.WP_RUID, 					
                 AKUN_RUID = tb.AKUN_RUID, 					
                 ID_SSP = tb.ID_SSP, 					
                 CURRENCY_RUID = tb.CURRENCY_RUID, 					
                 CURRENCY_ID = tb.CURRENCY_ID, 					
                 CURRENCY_NM = tb.CURRENCY_NM, 					
                 CURRENCY_SYM = tb.CURRENCY_SYM, 					
                 JMLPEMBAYARAN = tb.JMLPEMBAYARAN, 					
                 TERBILANG = tb.TERBILANG, 					
                 MASAPAJAK = tb.MASAPAJAK, 					
                 TAHUNPAJAK = tb.TAHUNPAJAK, 					
                 TANGGAL = tb.TANGGAL, 					
                 TANDATANGAN = tb.TANDATANGAN, 					
                 TEMPAT = tb.TEMPAT, 					
                 KETETAPAN = tb.KETETAPAN, 					
                 NAMAPEMBAYAR = tb.NAMAPEMBAYAR, 					
                 NPWPPEMBAYAR = tb.NPWPPEMBAYAR, 					
                 AKUNPAJAK = tb.AKUNPAJAK, 					
                 PEMBAYARANLAIN = tb.PEMBAYARANLAIN, 					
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
                 ALAMAT_OP = tb.ALAMAT_OP, 					
                 KODE_AKUN = tb.KODE_AKUN, 					
                 AKUN_PAJAK = tb.AKUN_PAJAK, 					
                 KODE_SETORAN = tb.KODE_SETORAN, 					
                 JENIS_SETORAN = tb.JENIS_SETORAN, 					
                 KETERANGAN = tb.KETERANGAN, 					
                 });
                // SingleOrDefault gives null when no row has this RUID and throws
                // InvalidOperationException when more than one does, so RUID is expected to be
                // unique.
                return _tbs.SingleOrDefault();
            }
        }

        /// <summary>
        /// Returns the narrower grid column set; when id is given, it keeps only the rows whose
        /// SEARCH_VALUE contains id as a substring.
        /// </summary>
        public List<Ssp_ListgridVM> getDatalistgrid(string id = null) {    
            // The context stays open across the optional filter step, so the extra Where is still
            // composed into the same query before it runs.
            using (DBMAINContext db = new DBMAINContext()) {
                // Builds the query without running it; _tbs is an IQueryable, which lets the Where
                // below be added to it.
                var _tbs = db.Ssp_infos.Select(tb => new Ssp_ListgridVM {
                 RSEQNO = tb.RSEQNO, 					
                 RUID = tb.RUID, 					
                 DTA_STS = tb.DTA_STS, 					
                 SEARCH_VALUE = tb.SEARCH_VALUE, 					
                 TANGGAL = tb.TANGGAL, 					
                 MASAPAJAK = tb.MASAPAJAK, 					
                 TAHUNPAJAK = tb.TAHUNPAJAK, 					
                 NAMA_WP = tb.NAMA_WP, 					
                 NPWP = tb.NPWP, 					
                 CURRENCY_RUID = tb.CURRENCY_RUID, 					
                 CURRENCY_ID = tb.CURRENCY_ID, 					
                 CURRENCY_NM = tb.CURRENCY_NM, 					
                 CURRENCY_SYM = tb.CURRENCY_SYM, 					
                 JMLPEMBAYARAN = tb.JMLPEMBAYARAN, 					
                 KODE_AKUN = tb.KODE_AKUN, 					
                 AKUN_PAJAK = tb.AKUN_PAJAK, 					
                 KODE_SETORAN = tb.KODE_SETORAN, 					
                 JENIS_SETORAN = tb.JENIS_SETORAN, 					
                 });
            // A null id skips the filter and returns every row, just as getDatalist does, but with
            // the smaller grid columns.
            if (id != null)     {       
                 // Filters on the projected SEARCH_VALUE, which the query provider maps back to
                 // the source column, so the match runs in the database; for example, id "123"
                 // keeps a row whose SEARCH_VALUE is "A1234".
                 _tbs = _tbs.Where(fld => fld.SEARCH_VALUE.Contains(id));   
            }
                // The query runs here once, with the search filter if one was added.
                return _tbs.ToList();
            }
        }
        
        /// <summary>
        /// Finds one record by its RSEQNO and returns the same detail shape as the RUID overload.
        /// </summary>
        public Ssp_DetailVM getData(int? id = null) {    
            // Same per-call context pattern; the result is read before the context is disposed.
            using (DBMAINContext db = new DBMAINContext()) {
                // Compares RSEQNO with the nullable id, so a null id finds no row unless RSEQNO
                // can be null.
                var _tbs = db.Ssp_infos.Where(tb => tb.RSEQNO == id).Select(tb => new Ssp_DetailVM {
                 RSEQNO = tb.RSEQNO, 					
                 RUID = tb.RUID, 					
                 DTA_STS = tb.DTA_STS, 					
                 WP_RUID = tb.WP_RUID, 					
                 AKUN_RUID = tb.AKUN_RUID, 					
                 ID_SSP = tb.ID_SSP, 					
                 CURRENCY_RUID = tb.CURRENCY_RUID, 					
                 CURRENCY_ID = tb.CURRENCY_ID, 					
                 CURRENCY_NM = tb.CURRENCY_NM, 					
                 CURRENCY_SYM = tb.CURRENCY_SYM, 					
                 JMLPEMBAYARAN = tb.JMLPEMBAYARAN, 					
                 TERBILANG = tb.TERBILANG, 					
                 MASAPAJAK = tb.MASAPAJAK, 					
                 TAHUNPAJAK = tb.TAHUNPAJAK, 					
                 TANGGAL = tb.TANGGAL, 					
                 TANDATANGAN = tb.TANDATANGAN, 					
                 TEMPAT = tb.TEMPAT, 					
                 KETETAPAN = tb.KETETAPAN, 					
                 NAMAPEMBAYAR = tb.NAMAPEMBAYAR, 					
                 NPWPPEMBAYAR = tb.NPWPPEMBAYAR, 					
                 AKUNPAJAK = tb.AKUNPAJAK, 					
                 PEMBAYARANLAIN = tb.PEMBAYARANLAIN, 					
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
                 ALAMAT_OP = tb.ALAMAT_OP, 					
                 KODE_AKUN = tb.KODE_AKUN, 					
                 AKUN_PAJAK = tb.AKUN_PAJAK, 					
                 KODE_SETORAN = tb.KODE_SETORAN, 					
                 JENIS_SETORAN = tb.JENIS_SETORAN, 					
                 KETERANGAN = tb.KETERANGAN, 					
                 });
                // Returns null when no row matches; it throws if more than one row has the same
                // RSEQNO.
                return _tbs.SingleOrDefault();
            }
        }
        
        /// <summary>
        /// Returns the record with the smallest RSEQNO, or null when the table is empty.
        /// </summary>
        public Ssp_DetailVM getData_first() {    
            // The context is opened for this one lookup and disposed after FirstOrDefault.
            using (DBMAINContext db = new DBMAINContext()) {
                var _tbs = db.Ssp_infos.Select(tb => new Ssp_DetailVM {
                 RSEQNO = tb.RSEQNO, 					
                 RUID = tb.RUID, 					
                 DTA_STS = tb.DTA_STS, 					
                 WP_RUID = tb.WP_RUID, 					
                 AKUN_RUID = tb.AKUN_RUID, 					
                 ID_SSP = tb.ID_SSP, 					
                 CURRENCY_RUID = tb.CURRENCY_RUID, 					
                 CURRENCY_ID = tb.CURRENCY_ID, 					
                 CURRENCY_NM = tb.CURRENCY_NM, 					
                 CURRENCY_SYM = tb.CURRENCY_SYM, 					
                 JMLPEMBAYARAN = tb.JMLPEMBAYARAN, 					
                 TERBILANG = tb.TERBILANG, 					
                 MASAPAJAK = tb.MASAPAJAK, 					
                 TAHUNPAJAK = tb.TAHUNPAJAK, 					
                 TANGGAL = tb.TANGGAL, 					
                 TANDATANGAN = tb.TANDATANGAN, 					
                 TEMPAT = tb.TEMPAT, 					
                 KETETAPAN = tb.KETETAPAN, 					
                 NAMAPEMBAYAR = tb.NAMAPEMBAYAR, 					
                 NPWPPEMBAYAR = tb.NPWPPEMBAYAR, 					
                 AKUNPAJAK = tb.AKUNPAJAK, 					
                 PEMBAYARANLAIN = tb.PEMBAYARANLAIN, 					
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
                 ALAMAT_OP = tb.ALAMAT_OP, 					
                 KODE_AKUN = tb.KODE_AKUN, 					
                 AKUN_PAJAK = tb.AKUN_PAJAK, 					
                 KODE_SETORAN = tb.KODE_SETORAN, 					
                 JENIS_SETORAN = tb.JENIS_SETORAN, 					
                 KETERANGAN = tb.KETERANGAN, 					
                 });
                // Ascending order on RSEQNO plus FirstOrDefault selects only the top row; for
                // example, with rows numbered 5, 2 and 9, it returns the record with RSEQNO 2.
                return _tbs.OrderBy(fld => fld.RSEQNO).FirstOrDefault();
            }
        }
        
        /// <summary>
        /// Mirror of getData_first: returns the record with the largest RSEQNO, or null when there
        /// are no rows.
        /// </summary>
        public Ssp_DetailVM getData_last() {    
            // A separate context per call, disposed once the single row has been read.
            using (DBMAINContext db = new DBMAINContext()) {
                // The same detail projection as the other lookups, so the first, last and keyed
                // reads all return identically filled Ssp_DetailVM objects.
                var _tbs = db.Ssp_infos.Select(tb => new Ssp_DetailVM {
                 RSEQNO = tb.RSEQNO, 					
                 RUID = tb.RUID, 					
                 DTA_STS = tb.DTA_STS, 					
                 WP_RUID = tb.WP_RUID, 					
                 AKUN_RUID = tb.AKUN_RUID, 					
                 ID_SSP = tb.ID_SSP, 					
                 CURRENCY_RUID = tb.CURRENCY_RUID, 					
                 CURRENCY_ID = tb.CURRENCY_ID, 					
                 CURRENCY_NM = tb.CURRENCY_NM, 					
                 CURRENCY_SYM = tb.CURRENCY_SYM, 					
                 JMLPEMBAYARAN = tb.JMLPEMBAYARAN, 					
                 TERBILANG = tb.TERBILANG, 					
                 MASAPAJAK = tb.MASAPAJAK, 					
                 TAHUNPAJAK = tb.TAHUNPAJAK, 					
                 TANGGAL = tb.TANGGAL, 					
                 TANDATANGAN = tb.TANDATANGAN, 					
                 TEMPAT = tb.TEMPAT, 					
                 KETETAPAN = tb.KETETAPAN, 					
                 NAMAPEMBAYAR = tb.NAMAPEMBAYAR, 					
                 NPWPPEMBAYAR = tb.NPWPPEMBAYAR, 					
                 AKUNPAJAK = tb.AKUNPAJAK, 					
                 PEMBAYARANLAIN = tb.PEMBAYARANLAIN, 					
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
                 ALAMAT_OP = tb.ALAMAT_OP, 					
                 KODE_AKUN = tb.KODE_AKUN, 					
                 AKUN_PAJAK = tb.AKUN_PAJAK, 					
                 KODE_SETORAN = tb.KODE_SETORAN, 					
                 JENIS_SETORAN = tb.JENIS_SETORAN, 					
                 KETERANGAN = tb.KETERANGAN, 					
                 });
                // Descending order on RSEQNO makes FirstOrDefault pick the highest number; with
                // rows 5, 2 and 9, it returns the record with RSEQNO 9.
                return _tbs.OrderByDescending(fld => fld.RSEQNO).FirstOrDefault();
            }
        }

    }  
}
