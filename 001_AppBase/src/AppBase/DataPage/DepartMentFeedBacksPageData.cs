/*
 * Pages the feedback records written by the members of one department. The Query getter builds the
 * query once and caches it. It collects member ids through DepartMentMembersPageData and restricts
 * Mid to them. It can also test whether the current Mid appears in the comma-delimited WbMid list,
 * and it adds a full-text condition on Key. Results sort newest first. The constructor arguments
 * reach the DataList base through the overridden paging properties.
 */
using System;
using System.Linq;
using Inter.UI;
using Inter.Data.SqlQuery;
using AppBase.Model;
using AppBase.DataPage;

namespace AppBase.DataPage
{
    /// <summary>
    /// 下级部门创建的情况反馈
    /// </summary>
    public class DepartMentFeedBacksPageData : DataList<FeedBackInfo>
    {
        public DepartMentFeedBacksPageData(int deptid, int pi, int ps, int rc)
        {
            this.deptid = deptid;
            this.pi = pi;
            this.ps = ps;
            this.rc = rc;
        }

        public DepartMentFeedBacksPageData(int deptid, int pi, int ps, int rc, string key)
        {
            this.deptid = deptid;
            this.pi = pi;
            this.ps = ps;
            this.rc = rc;
            this.key = key;
        }

        public DepartMentFeedBacksPageData(int deptid, int pi, int ps, int rc, string key, int mid, bool back)
        {
            this.deptid = deptid;
            this.pi = pi;
            this.ps = ps;
            this.rc = rc;
            this.key = key;
            this.mid = mid; this.back = back;
        }

        private int deptid;
        public int DeptId
        {
            get { return deptid; }
        }

        private string key;
        public string Key
        {
            get { return key; }
        }

        /// <summary>
        /// Stored as object so that null, set by the shorter constructors, means no WbMid
        /// condition, while the seven-argument constructor boxes true or false.
        /// </summary>
        private object back;
        public object Back
        {
            get { return back; }
        }

        /// <summary>
        /// The member id searched for inside WbMid; it stays 0 unless the seven-argument
        /// constructor sets it.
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

        private DataQuery<FeedBackInfo> query;
        protected override DataQuery<FeedBackInfo> Query
        {
            get
            {
                if (query == null)
                {
                    DepartMentMembersPageData dept = new DepartMentMembersPageData(DeptId, 1, 0, 0);
                    // The department's members are loaded on every first Query build, using the
                    // same constructor arguments as DeptMember.
                    int[] midarr = dept.list.Select(m => m.Id).ToArray();
                    query = ExecData.Select();
                    // -1 is used so the IN list is never empty when the department has no members.
                    if (midarr.Length > 0)
                        query.In(SqlLogic.And, "Mid", midarr);
                    else
                        query.In(SqlLogic.And, "Mid", -1);

                    if (Back != null)
                    {
                        // The id is wrapped in commas to match whole entries. For example, Mid 12
                        // searches ",12,", which is found in ",5,12," but not in ",112,". Both
                        // branches join with SqlLogic.Or.
                        if ((bool)Back)
                            query.Like(SqlLogic.Or, "WbMid", "," + Mid + ",");
                        else
                            query.NotLike(SqlLogic.Or, "WbMid", "," + Mid + ",");
                    }

                    // Skipped for a null or empty Key; otherwise
                    // QueryHelper.BuildFullTextCondition(Key, false) supplies the condition, which
                    // is also joined with Or.
                    if (!string.IsNullOrEmpty(Key))
                        query.Contains(SqlLogic.Or, null, QueryHelper.BuildFullTextCondition(Key, false));

                    query.OrderBy(SortType.Desc, "CreateTime");
                }
                return query;
            }
        }
    }
}
