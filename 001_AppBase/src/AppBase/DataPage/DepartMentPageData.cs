/*
 * Pages the visible departments, those with IsShow true, related to one department. Without isall
 * it lists direct children by ParentId. With isall it matches DeptId inside AllParentId and also
 * includes the department itself. Results sort by Odr, then Id. The query is built on first access
 * and reused, and the constructor arguments feed the DataList paging overrides.
 */
using System.Linq;
using Inter.UI;
using Inter.Data.SqlQuery;
using AppBase.Model;

namespace AppBase.DataPage
{
    /// <summary>
    /// 下级部门
    /// </summary>
    public class DepartMentPageData : DataList<DepartmentInfo>
    {
        public DepartMentPageData(int deptid, int pi, int ps, int rc)
        {
            this.deptid = deptid;
            this.pi = pi;
            this.ps = ps;
            this.rc = rc;
        }

        public DepartMentPageData(int deptid, int pi, int ps, int rc,bool isall)
        {
            this.deptid = deptid;
            this.pi = pi;
            this.ps = ps;
            this.rc = rc;
            this.isall = isall;
        }

        private int deptid;
        public int DeptId
        {
            get { return deptid; }
        }

        private bool isall;
        public bool IsAll
        {
            get { return isall; }
        }

        /// <summary>
        /// No constructor sets this, so Mid is always 0.
        /// </summary>
        private int mid = 0;
        public override int Mid
        {
            get { return mid; }
        }

        private int pi;
        protected override int PageIndex
        {
            get { return pi; }
        }

        private int ps;
        protected override int PageSize
        {
            get { return ps; }
        }

        private int rc;
        protected override int RecordCount
        {
            get { return rc; }
            set { rc = value; }
        }

        private DataQuery<DepartmentInfo> query;
        protected override DataQuery<DepartmentInfo> Query
        {
            get 
            {
                if (query == null)
                {
                    query = ExecData.Select();
                    query.Where(SqlLogic.And, SqlComparison.Equal, "IsShow", true);
                    if (!IsAll)
                    {
                        // Direct children only; for example, DeptId 5 returns departments whose
                        // ParentId is 5.
                        query.And(SqlComparison.Equal, "ParentId", DeptId);
                    }
                    if (IsAll)
                    {
                        // AllParentId holds the comma-joined ancestor ids that
                        // LoadOaData.WriteDepartment builds, so Like on DeptId reaches
                        // descendants; the Or then adds the department itself.
                        query.Like(SqlLogic.And, "AllParentId", DeptId);
                        query.Or(SqlComparison.Equal, "Id", DeptId);
                    }
                    query.OrderBy(SortType.Asc, "Odr","Id");
                }
                return query; 
            }
        }
    }
}
