/*
 * Page data source that lists the department links of one group. The constructor stores the group
 * id and paging values, and the overrides hand them to the DataList base. Query builds the select
 * for rows whose Gid equals that group id, ordered by Id descending.
 */
using System.Linq;
using AppBase.Model;
using Inter.Data.SqlQuery;

namespace AppBase.DataPage
{
    /// <summary>
    /// 小团队PageData
    /// </summary>
    public class GroupDepartmentPageData : Inter.UI.DataList<DeparttmentGroupToDeptInfo>
    {
		int gid;
        int pi;
        int ps;
        int rc;
        DataQuery<DeparttmentGroupToDeptInfo> query;

        public GroupDepartmentPageData(int gid, int pi, int ps, int rc)
        {
            this.gid = gid;
            this.pi = pi;
            this.ps = ps;
            this.rc = rc;
        }
		public override int Mid
		{
			get { return gid; }
		}
        protected override int PageIndex
        {
            get { return pi; }
        }
        protected override int PageSize
        {
            get { return ps; }
        }
        /// <summary>
        /// Unlike the other overrides, RecordCount is writable, so a value set later replaces the
        /// one given to the constructor.
        /// </summary>
        protected override int RecordCount
        {
            get { return rc; }
            set { rc = value; }
        }
        protected override DataQuery<DeparttmentGroupToDeptInfo> Query
        {
            get
            {
                // The query is built once and cached, so later reads return the same object and
                // the filter and ordering are added only once.
                if (query == null)
                {
                    query = ExecData.Select();
                    query.Where(SqlLogic.And, SqlComparison.Equal, "Gid", this.Mid);
                    query.OrderBy(SortType.DESC, "Id");
                }
                return query;
            }
        }
    }

}
