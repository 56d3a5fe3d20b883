/*
 * Supplies the DataList base with one page of DepartmentGroupInfo rows whose Mid equals the
 * constructor's value. The page index, page size and record count come from the constructor
 * arguments through the overrides. The query is built once, filtered on Mid and sorted by Id
 * ascending.
 */
using System;
using System.Linq;
using Inter.Data.Mapping;

using AppBase.Model;
using Inter.UI;
using System.Data;
using Inter.Data.SqlQuery;
using Inter.Common;
using AppBase.Accessor;

namespace AppBase.DataPage
{
    public class DeptGroupPageData : DataList<DepartmentGroupInfo>
    {
        private int mid;
        private int pi;
        private int ps;
        private int rc;
        public DeptGroupPageData(int mid,int pi,int ps,int rc)
        {

            this.mid = mid;
            this.pi = pi;
            this.ps = ps;
            this.rc = rc;
        }


        public override int Mid
        {
            get { return mid; }
        }

        protected override int PageIndex
        {
            get { return pi; }
        }

        protected override int PageSize
        {
            get { return ps; }
        }

        protected override int RecordCount
        {
            get { return rc; }
            // The setter replaces the count given to the constructor.
            set
            {
                rc = value;
            }
        }

        /// <summary>
        /// Cached so that repeated Query reads return one DataQuery with its filter and sort added
        /// a single time. Without the cache, each read would start a new query.
        /// </summary>
        DataQuery<DepartmentGroupInfo> query;

        protected override DataQuery<DepartmentGroupInfo> Query
        {
            get
            {
                if (query == null)
                {
                    // ExecData comes from the DataList base class.
                    query = ExecData.Select();
                    query.Where(SqlLogic.And, SqlComparison.Equals, "Mid", this.Mid);
                    query.OrderBy(SortType.ASC, "Id");
                }
                return query;
            }
        }
    }
}
