/*
 * Supplies one member's feedback list to the paging base class DataList. The constructor keeps the
 * member id, page index, page size and record count, the overrides hand them back, and the query
 * is built once on first access.
 */
using Inter.Data.SqlQuery;
using Inter.UI;
using AppBase.Model;

namespace AppBase.DataPage
{
    public class FeedBackPageData
        : DataList<FeedBackInfo>
    {
        private int pi;
        private int ps;
        private int rc;
        private DataQuery<FeedBackInfo> query;
        private int mid = 0;

        public FeedBackPageData(int mid, int pi, int ps, int rc)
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
            // The setter replaces the record count that was passed to the constructor.
            set { rc = value; }
        }

        protected override DataQuery<FeedBackInfo> Query
        {
            get
            {
                if (query == null)
                {
                    // The query selects this member's feedback that is not in the recycle bin,
                    // newest CreateTime first.
                    query = ExecData.Select();
                    query.Where(SqlLogic.AndAlso, SqlComparison.Equal, "Mid", Mid);
                    query.And(SqlComparison.Equal, "Recycle", false);
                    query.OrderBy(SortType.Desc, "CreateTime");
                }
                return query;
            }
        }
    }
}
