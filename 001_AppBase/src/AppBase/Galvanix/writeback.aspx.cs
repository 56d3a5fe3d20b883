/*
 * Page code for viewing department feedback and its write-backs, paged through
 * DepartMentFeedBacksPageData. The department comes from the "deptid" query value or the current
 * member's department. Helpers let the markup show a poster's department name and whether the
 * current member has already written back on a given feedback item.
 */
namespace AppBase.Galvanix
{
    using System;
    using System.Linq;
    using System.Web;
    using Inter.Common.Extensions;
    using Inter.Data.SqlQuery;
    using AppBase.Model;
    using AppBase.Config;
    using AppBase.DataPage;
    using Inter.UI;
    using System.Security.Cryptography;

    public class WriteBack : MgmtBase
    {
        protected override bool EnableValidateOption
        {
            // Access is granted to master users or to holders of the menu keyed by the KHFW config
            // value.
            get { return IsMaster || CheckMenu(ValidateConfig.Instance.GetVal("KHFW")); }
        }

        protected override void OnInit(EventArgs e)
        {
            base.OnInit(e);
        }

        protected bool back { get { return Request.GetBoolean("back", false); } }
        protected int deptid
        {
            get
            {
                // -1 means no deptid was given, so the current member's department is used.
                int did = Request.GetInt("deptid", -1);
                if (did == -1) did = memberdept.Id;
                return did;
            }
        }
        protected string key { get { return Request.GetString("key"); } }

        private DepartMentFeedBacksPageData _pagedata;

        protected DepartMentFeedBacksPageData pagedata
        {
            get
            {
                // Built once per request from the query values pi (page, default 1), ps (page
                // size, default 5), rc and key, plus the current member id and the back flag.
                if (_pagedata == null)
                    _pagedata = new DepartMentFeedBacksPageData(deptid,
                        Request.GetInt("pi", 1),
                        Request.GetInt("ps", 5),
                        Request.GetInt("rc"), key, member.Id, back);
                return _pagedata;
            }
        }

        private DepartmentInfo _dept = null;
        protected DepartmentInfo dept
        {
            get
            {
                if (_dept == null)
                    _dept = ExecDepartment.Select().Where(SqlLogic.And, SqlComparison.Equal, "Id", deptid).FirstOrDefault();
                // This check sits outside the first one, so a missing department is replaced by a
                // placeholder named "无效部门" that is also cached.
                if (_dept == null)
                {
                    _dept = new DepartmentInfo();
                    _dept.Name = "无效部门";
                }
                return _dept;
            }
        }

        protected string deptname(int mid)
        {
            // Two lookups, member and then department; either one missing yields an empty string.
            MemberInfo minfo = ExecMember.Select().Where(SqlLogic.And, SqlComparison.Equal, "Id", mid).FirstOrDefault();
            if (minfo == null) return "";
            DepartmentInfo dinfo = ExecDepartment.Select().Where(SqlLogic.And, SqlComparison.Equal, "Id", minfo.Department).FirstOrDefault();
            return dinfo == null ? "" : dinfo.Name;
        }

        protected bool IsBack(Guid fid)
        {
            Execution<FeedBackWriteInfo> exfwi = new Execution<FeedBackWriteInfo>();
            // True when the current member has at least one write-back row for this feedback id.
            ExecuteResult exer = exfwi.Count().Where(SqlLogic.And, SqlComparison.Equal, "Fid", fid).And(SqlComparison.Equal, "Mid", member.Id);
            exer.Realize();
            return (int)exer.Result > 0;
        }
    }
}
