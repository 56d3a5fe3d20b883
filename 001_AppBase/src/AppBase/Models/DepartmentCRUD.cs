/*
 * Writes Department rows through DBMAINContext from a Department_DetailVM. Create and Update copy
 * the view model onto a Department with AutoMapper, stamp the audit header and set DTA_STS to the
 * operation name before saving. Delete removes a row by key. Each method opens and disposes its
 * own context, so calls share no state.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;


namespace APPBASE.Models
{
    public class DepartmentCRUD
    {

        /***********************************************************************************
       * Function  Name : Create Department ()
       * Input          : Department_DetailVM: poViewModel
       * Output         : n/a 
       ***********************************************************************************/
        public void Create(Department_DetailVM poViewModel)
        {
            try
            {
                using (var db = new DBMAINContext())
                {
                    var newData = new Department();

                    // Map needs this type pair registered, so CreateMap runs before it on each
                    // call.
                    AutoMapper.Mapper.CreateMap<Department_DetailVM, Department>();
                    newData = AutoMapper.Mapper.Map<Department_DetailVM, Department>(poViewModel);
                    // This must follow Map, which returns a new object. CREATE then gives that
                    // object a fresh GUID key and RSEQNO 0, whatever the view model held.
                    newData.setFIELD_HEADER("CREATE");
                    newData.DTA_STS = "CREATE";

                    db.Departments.Add(newData);
                    db.SaveChanges();

                }
            }
            catch (Exception exc)
            {
                var lcXCPT = exc.Message;
            }
        }
        /***********************************************************************************
        * Function  Name : Update Department ()
        * Input          : Department_DetailVM: poViewModel
        * Output         : n/a 
        ***********************************************************************************/
        public void Update(Department_DetailVM poViewModel)
        {
            try
            {
                using (var db = new DBMAINContext())
                {
                    var newData = db.Departments.AsNoTracking().SingleOrDefault(fld => fld.RUID == poViewModel.RUID);

                    AutoMapper.Mapper.CreateMap<Department_DetailVM, Department>();
                    newData = AutoMapper.Mapper.Map<Department_DetailVM, Department>(poViewModel);
                    // UPDATE keeps the mapped RUID, which picks the row to overwrite, and restamps
                    // the audit columns.
                    newData.setFIELD_HEADER("UPDATE");
                    newData.DTA_STS = "UPDATE";
                    
                    // Marking the detached object Modified attaches it, so SaveChanges writes
                    // every column to the row with that RUID.
                    db.Entry(newData).State = System.Data.Entity.EntityState.Modified;
                    db.SaveChanges();
                }
            }
            catch (Exception exc)
            {
                var lcXCPT = exc.Message;
            }
        }

        public void Delete(string id)
        {
            try
            {
                using (var db = new DBMAINContext())
                {
                    // Find looks up by the [Key] column RUID, using an entity this context already
                    // tracks before it queries the database.
                    var oData = db.Departments.Find(id);
                    db.Departments.Remove(oData);
                    db.SaveChanges();

                }
            }
            catch (Exception exc)
            {
                var lcXCPT = exc.Message;
            }
        }
    }
}
