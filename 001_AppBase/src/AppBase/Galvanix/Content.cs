/*
 * Page that lets every request pass the validation hook. It can turn a department id into a name
 * for display and carries an adjustable page size that starts at 5.
 */
using System;
using System.Linq;
using System.Web.UI;
using AppBase.Model;
using Inter.Data.SqlQuery;

namespace AppBase.Galvanix
{
    public class Content : MgmtBase
    {
        private int _pagesize = 5;
        protected override bool EnableValidateOption
        {
            get { return true; }
        }

        protected override void OnInit(EventArgs e)
        {
            base.OnInit(e);
        }

        protected string GetDeptName(int id)
        {
            // Runs a query on each call with no caching, and shows "-" when no department has that
            // id.
            var model = ExecDepartment.Select().Where(SqlLogic.And, SqlComparison.Equals, "Id", id).FirstOrDefault();
            return model == null ? "-" : model.Name;
        }

        protected int pagesize
        {
            get { return _pagesize; }
            set { _pagesize = value; }
        }
    }
}
