/*
 * Adds, overwrites and removes Wp rows, opening a new DBMAINContext for each call. Create and
 * Update map the Wp_DetailVM onto a Wp entity with AutoMapper and have the entity stamp itself for
 * the CRUD option before saving. Create then copies the saved row's RSEQNO and RUID into this
 * object's properties. Every method catches any exception and keeps only its message, so the
 * caller never sees a failure.
 */
using System;
using System.Data.Entity;
using AutoMapper;
using APPBASE.Helpers;

namespace APPBASE.Models
{
    /// <summary>
    /// Writes Wp records (SSP01WP). Each call opens and disposes its own DBMAINContext. After
    /// Create, RSEQNO and RUID hold the keys of the row just stored.
    /// </summary>
    public class WpCRUD
    {
        public Nullable<int> RSEQNO { get; set; }
        public string RUID { get; set; }

        public void Create(Wp_DetailVM poViewModel)
        {
            try
            {
                using (DBMAINContext db = new DBMAINContext())
                {
                    // The map is declared again on every call, right before Map uses it.
                    Mapper.CreateMap<Wp_DetailVM, Wp>();
                    Wp poData = Mapper.Map<Wp_DetailVM, Wp>(poViewModel);
                    // The entity stamps its header fields for a create; setDTA_STS returns the
                    // status, which is then stored in DTA_STS.
                    poData.setFIELD_HEADER(hlpFlags_CRUDOption.CREATE);
                    poData.DTA_STS = poData.setDTA_STS(hlpFlags_CRUDOption.CREATE);
                    db.Wps.Add(poData);
                    db.SaveChanges();
                    // The keys are read only after SaveChanges, so any values set during the save
                    // are included.
                    RSEQNO = poData.RSEQNO;
                    RUID = poData.RUID;
                }
            }
            catch (Exception ex)
            {
                // The failure is reduced to a local message and goes no further; after a failed
                // Create, RSEQNO and RUID keep their earlier values.
                string lcXCPT = ex.Message;
            }
        }

        public void Update(Wp_DetailVM poViewModel)
        {
            try
            {
                using (DBMAINContext db = new DBMAINContext())
                {
                    Mapper.CreateMap<Wp_DetailVM, Wp>();
                    Wp poData = Mapper.Map<Wp_DetailVM, Wp>(poViewModel);
                    poData.setFIELD_HEADER(hlpFlags_CRUDOption.UPDATE);
                    poData.DTA_STS = poData.setDTA_STS(hlpFlags_CRUDOption.UPDATE);
                    // The mapped entity is attached as Modified without reading the row first, so
                    // SaveChanges writes every mapped column over the row with the same key.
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
                    // If no row has key id, Find returns null and the Remove fails; the catch
                    // below absorbs that.
                    var poData = db.Wps.Find(id);
                    db.Wps.Remove(poData);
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
