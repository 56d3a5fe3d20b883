/*
 * An Ajax handler that writes a department's members as a JSON array of id, name, mobile and
 * rolse. The department defaults to the caller's own, found from the signed-on identity through
 * memberdept. Members come from DepartMentMembersPageData and are filtered by role according to
 * the step and rolse query values. Each member's mobile becomes a true/false pattern-match flag,
 * and its role id becomes a role name looked up once per row.
 */
using System.Linq;
using System.Text;
using System.Web;
using System.Web.Services;
using System.Web.SessionState;
using AppBase.DataPage;
using Inter.Common.Extensions;
using System.Web.Script.Serialization;
using AppBase.Model;
using Inter.Data.SqlQuery;
using Inter.Common;
using System.Text.RegularExpressions;

namespace AppBase.Ajax
{
    /// <summary>
    /// DeptMember 的摘要说明
    /// </summary>
    [WebService(Namespace = "http://tempuri.org/")]
    [WebServiceBinding(ConformsTo = WsiProfiles.BasicProfile1_1)]
    public class DeptMember : IHttpHandler
    {
        private MemberInfo member
        {
            get { return AppBase.Agent.Signon.SystemSignon.GetIdentity(HttpContext.Current); }
        }

        private Execution<DepartmentInfo> ExecDepartment
        {
            get
            {
                return new Execution<DepartmentInfo>();
            }
        }

        DepartmentInfo _memberdept = null;
        /// <summary>
        /// The result is cached in _memberdept for this handler instance. When no department row
        /// matches, a new DepartmentInfo named 无效部门 is returned instead, so deptid then defaults to
        /// that object's Id.
        /// </summary>
        private DepartmentInfo memberdept
        {
            get
            {
                if (_memberdept == null)
                    _memberdept = ExecDepartment.Select().Where(SqlLogic.And, SqlComparison.Equal, "Id", member.Department).FirstOrDefault();

                if (_memberdept == null)
                {
                    _memberdept = new DepartmentInfo(); _memberdept.Name = "无效部门";
                }

                return _memberdept;
            }
        }

        public void ProcessRequest(HttpContext context)
        {
            // memberdept is evaluated as the default argument even when deptid is supplied, so the
            // identity and department lookups always run.
            int deptid = context.Request.GetInt("deptid", memberdept.Id);
            int step = context.Request.GetInt("step", 0);//0：只可以被退回（有回复），1：未被退回过
            // The query key read here is "rolse", and -1 means no role filter.
            int roles = context.Request.GetInt("rolse", -1);//不限，科长查副局长来退回使用，处长查副处长来退回使用
            DepartMentMembersPageData dmpd = new DepartMentMembersPageData(deptid, 1, 0, 0);
            JavaScriptSerializer Serializer = new JavaScriptSerializer();
            StringBuilder sb = new StringBuilder();
            //科长领导查看所有副局长（权限）
            //处长领导查看所有副处长（权限）
            if (roles != -1 && step == 0)
            {
                // With rolse given and step 0, only members holding exactly that role are kept;
                // for example, rolse=2 returns only role-2 members.
                var items = from m in dmpd.list
                            where m.Rolse == roles
                            select new { id = m.Id, name = m.Name, mobile = IsMobile(m.Mobile), rolse = GetRolse(m.Rolse) };
                Serializer.Serialize(items, sb);
            }
            else if (roles != -1 && step == 1)
            {
                // Step 1 inverts the filter and returns everyone except holders of that role.
                var items = from m in dmpd.list
                            where m.Rolse != roles
                            select new { id = m.Id, name = m.Name, mobile = IsMobile(m.Mobile), rolse = GetRolse(m.Rolse) };
                Serializer.Serialize(items, sb);
            }
            else
            {
                // When rolse is missing, or step is neither 0 nor 1, every member is returned.
                var items = from m in dmpd.list
                            select new { id = m.Id, name = m.Name, mobile = IsMobile(m.Mobile), rolse = GetRolse(m.Rolse) };
                Serializer.Serialize(items, sb);
            }
            context.Response.Write(sb.ToString());
        }

        /// <summary>
        /// Returns whether the number matches BaseSetConfig's mobilepattern; the JSON carries only
        /// this flag, never the number. Regex.IsMatch throws on a null input.
        /// </summary>
        private bool IsMobile(string mobile)
        {
            return Regex.IsMatch(mobile, AppBase.Config.BaseSetConfig.Instance.mobilepattern);
        }

        Execution<RolesInfo> _ExecRolse = null;
        private Execution<RolesInfo> ExecRolse
        {
            get
            {
                if (_ExecRolse == null)
                    _ExecRolse = new Execution<RolesInfo>();
                return _ExecRolse;
            }
        }

        /// <summary>
        /// Issues one roles query per serialized member, reusing the cached ExecRolse; an unknown
        /// id yields 未知权限.
        /// </summary>
        private string GetRolse(int rid)
        {
            var r = ExecRolse.Select().Where(SqlLogic.And, SqlComparison.Equal, "Id", rid).FirstOrDefault();
            return r == null ? "未知权限" : r.Name;
        }

        /// <summary>
        /// False, so ASP.NET builds a fresh handler per request, and _memberdept and _ExecRolse
        /// never carry over between callers.
        /// </summary>
        public bool IsReusable
        {
            get
            {
                return false;
            }
        }
    }
}
