/*
 * Maps an Akun_DetailVM onto an Akun entity with AutoMapper, then inserts, updates or deletes that
 * entity through Entity Framework. Create and Update call setFIELD_HEADER and setDTA_STS with the
 * matching hlpFlags_CRUDOption before saving. Delete looks up the row by its string key. None of
 * the three methods lets an exception reach its caller.
 */
using System;
using System.Data.Entity;
using AutoMapper;
using APPBASE.Helpers;

namespace APPBASE.Models
{
    /// <summary>
    /// Writes Akun records (SSP01AKUN). Each call opens and disposes its own DBMAINContext. After
    /// Create, RSEQNO and RUID hold the keys of the row just stored.
    /// </summary>
    public class AkunCRUD
    {
        public Nullable<int> RSEQNO { get; set; }
        public string RUID { get; set; }

        public void Create(Akun_DetailVM poViewModel)
        {
            try
            {
                using (DBMAINContext db = new DBMAINContext())
                {
                    // The map is declared on every call just before Map uses it, so Map never runs
                    // without it.
                    Mapper.CreateMap<Akun_DetailVM, Akun>();
                    Akun poData = Mapper.Map<Akun_DetailVM, Akun>(poViewModel);
                    poData.setFIELD_HEADER(hlpFlags_CRUDOption.CREATE);
                    poData.DTA_STS = poData.setDTA_STS(hlpFlags_CRUDOption.CREATE);
                    db.Akuns.Add(poData);
                    db.SaveChanges();
                    // The keys are read only after SaveChanges, so the caller gets the values the
                    // save wrote.
                    RSEQNO = poData.RSEQNO;
                    RUID = poData.RUID;
                }
            }
            catch (Exception ex)
            {
                // Only the message is kept, in a local variable; after a failed Create, RSEQNO and
                // RUID keep their earlier values.
                string lcXCPT = ex.Message;
            }
        }

        public void Update(Akun_DetailVM poViewModel)
        {
            try
            {
                using (DBMAINContext db = new DBMAINContext())
                {
                    Mapper.CreateMap<Akun_DetailVM, Akun>();
                    Akun poData = Mapper.Map<Akun_DetailVM, Akun>(poViewModel);
                    poData.setFIELD_HEADER(hlpFlags_CRUDOption.UPDATE);
                    poData.DTA_STS = poData.setDTA_STS(hlpFlags_CRUDOption.UPDATE);
                    // The mapped object is attached as Modified, so every mapped property is
                    // written to the row with the same key, not only the changed properties.
                    db.Entry(poData).State = EntityState.Modified;
                    db.SaveChanges();
                }
            }
            catch (Exception ex)
            {
                string lcXCPT = ex.Message;
            }
        }

        public void Delete(string id)
        {
            try
            {
                using (DBMAINContext db = new DBMAINContext())
                {
                    // When no row has this key, Find returns null and Remove throws, and the catch
                    // below absorbs that exception.
                    var poData = db.Akuns.Find(id);
                    db.Akuns.Remove(poData);
                    db.SaveChanges();
                }
            }
            catch (Exception ex)
            {
                string lcXCPT = ex.Message;
            }
        }
    }
}
