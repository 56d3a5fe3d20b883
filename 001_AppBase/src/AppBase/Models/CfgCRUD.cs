/*
 * Writes Cfg rows, with each method opening its own DBMAINContext and calling SaveChanges once.
 * Create and Update map a Cfg_DetailVM onto a Cfg with AutoMapper and stamp it with
 * setFIELD_HEADER("CREATE" or "UPDATE"). Create then adds the entity, and Update attaches it as
 * modified. Create and Update rethrow failures, while Delete catches them.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Data.Entity;
using AutoMapper;

namespace APPBASE.Models
{
    public class CfgCRUD
    {
        ////
        /// insert new record
        ///
        public CfgCRUD() {

        }
        public void Create(Cfg_DetailVM poViewModel)
        {

            try
            {
                using (DBMAINContext db = new DBMAINContext())
                {
                    Cfg poData = new Cfg();

                    // The map is registered just before use so that Map can convert the view
                    // model; Map's result replaces the Cfg created above.
                    Mapper.CreateMap<Cfg_DetailVM, Cfg>();
                    poData = Mapper.Map<Cfg_DetailVM, Cfg>(poViewModel);
                    poData.setFIELD_HEADER("CREATE");
                    db.Cfgs.Add(poData);
                    db.SaveChanges();
                }

            }
            catch (Exception ex)
            {
                // The exception is passed on so the caller knows the insert did not happen.
                string lcXCPT = ex.Message;
                throw;
            }
        }
        ////
        /// update
        ///
        public void Update(Cfg_DetailVM poViewModel)
        {

            try
            {
                using (DBMAINContext db = new DBMAINContext())
                {
                    Cfg poData;

                    //--------- get old data
                        poData = (from fld in db.Cfgs.AsNoTracking()
                                  where fld.RUID == poViewModel.RUID
                                  select fld).SingleOrDefault();

                    //------ get from request -------
                    Mapper.CreateMap<Cfg_DetailVM, Cfg>();
                    poData = Mapper.Map<Cfg_DetailVM, Cfg>(poViewModel);
                    poData.setFIELD_HEADER("UPDATE");
                    // Setting the state to Modified attaches the entity, so SaveChanges updates
                    // every mapped column of the row that matches its key.
                    db.Entry(poData).State = EntityState.Modified;
                    db.SaveChanges();
                }
            }
            catch (Exception ex)
            {
                string lcXCPT = ex.Message;
                throw;
            }
        }
        //
        // Delete
        //
        public void Delete(string id)
        {
            try
            {
                using (DBMAINContext db = new DBMAINContext())
                {
                    // Find looks up by primary key and returns null when nothing matches; Remove
                    // then throws, and the catch below does not rethrow.
                    var poData = db.Cfgs.Find(id);
                    db.Cfgs.Remove(poData);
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
