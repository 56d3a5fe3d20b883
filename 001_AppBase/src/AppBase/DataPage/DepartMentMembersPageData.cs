/*
 * Supplies the DataList base with a paged member query for a department, using page index, size
 * and record count from the constructor. The query is built lazily on first access and reused. It
 * filters by the department, or by ids from DepartMentPageData's list when showall is on. With a
 * menu id, it adds role and MgmtMenu conditions. Results are ordered by Department, Odr and Id.
 */
using System.Collections.Generic;
using System.Linq;
using Inter.Data.SqlQuery;
using Inter.UI;
using AppBase.Model;

namespace AppBase.DataPage
{
    /// <summary>
    /// 后台权限：角色用户列表
    /// </summary>
    public class DepartMentMembersPageData : DataList<MemberInfo>
    {
        int menuid;
        int deptid;

        int pi; int ps; int rc;

        int depth = 0;
        private int Depth
        {
            get { return depth; }
            set { depth = value; }
        }

        bool _showall = false;
        private bool showall
        {
            get { return _showall; }
        }

        public int MenuId { get { return menuid; } }
        public int DeptId { get { return deptid; } }

        /// <summary>
        /// Nothing assigns mid, so Mid is always 0 here.
        /// </summary>
        int mid = 0;
        public override int Mid { get { return mid; } }

        public DepartMentMembersPageData(int deptid, int pi, int ps, int rc)
        {
            this.deptid = deptid;
            this.pi = pi; this.ps = ps; this.rc = rc;
        }
        public DepartMentMembersPageData(int deptid, int menu, int pi, int ps, int rc, bool showall)
        {
            this.deptid = deptid; this.menuid = menu;
            this.pi = pi; this.ps = ps; this.rc = rc;
            this._showall = showall;
        }
        public DepartMentMembersPageData(int deptid, int menu, int pi, int ps, int rc, int depth)
        {
            this.deptid = deptid; this.menuid = menu; this.depth = depth;
            this.pi = pi; this.ps = ps; this.rc = rc;
            // The depth overload always turns showall on; otherwise the Depth filter in Query
            // could never apply.
            this._showall = true;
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
            set { rc = value; }
        }

        DataQuery<MemberInfo> query;
        protected override DataQuery<MemberInfo> Query
        {
            get
            {
                // Built once per instance; later reads return the same DataQuery object.
                if (query == null)
                {
                    DepartMentPageData dept = new DepartMentPageData(DeptId, 1, 0, 0, true);
                    query = ExecData.Select();

                    if (showall)
                    {
                        // Candidate ids come from dept.list. With Depth > 0, only entries at that
                        // depth are kept. If none remain, the query falls back to Department equal
                        // to DeptId; for example, Depth 2 with no level-2 entries lists only
                        // DeptId's own members.
                        var deptChild = dept.list.Select(dept1 => dept1.Id).ToArray();

                        //所有子部门条件筛选
                        if (Depth > 0) deptChild = dept.list.Where(dept1 => dept1.Depth == Depth).Select(dept1 => dept1.Id).ToArray();

                        if (deptChild.Length > 0) query.In(SqlLogic.And, "Department", deptChild);
                        else query.Where(SqlLogic.And, SqlComparison.Equal, "Department", DeptId);
                    }
                    else query.Where(SqlLogic.And, SqlComparison.Equal, "Department", DeptId);

                    if (this.MenuId > 0)
                    {
                        // Role ids are joined with SqlLogic.Or and the MgmtMenu match with
                        // SqlLogic.And. Wrapping the id in commas makes 5 match ",5," but not
                        // ",15,".
                        var roleids = GetRolse().Select(r => r.Id).ToArray();
                        if (roleids.Length > 0) query.In(SqlLogic.Or, "Rolse", roleids);

                        query.Like(SqlLogic.And, "MgmtMenu", "," + MenuId + ",");
                    }

                    query.OrderBy(SortType.Ascending, "Department", "Odr", "Id");
                }
                return query;
            }
        }

        /// <summary>
        /// 有权角色
        /// </summary>
        /// <returns></returns>
        IEnumerable<RolesInfo> GetRolse()
        {
            // Selects roles whose Menu string contains ",MenuId,". The query is returned
            // unrealized and enumerated by the caller.
            Execution<RolesInfo> exec = new Execution<RolesInfo>();
            DataQuery<RolesInfo> query = exec.Select().Like(SqlLogic.And, "Menu", "," + MenuId + ",");
            return query;
        }
    }
}
