/*
 * Returns one feedback record as JSON for the Guid in the "fid" query value, together with the
 * poster's user id and name and that user's department id and name. Each lookup falls back to a
 * new model object with placeholder text when no row matches, so a response is written even for an
 * unknown id. The Execution properties create their query objects on first use and keep them for
 * the rest of this handler instance. Because IsReusable is false, ASP.NET does not pool the
 * handler, so that instance serves a single request.
 */
using System;
using System.Data.Common;
using System.Text;
using System.Web;
using System.Web.Services;
using System.Web.Script.Serialization;

using Inter.Common.Extensions;
using Inter.Data.SqlQuery;
using System.Linq;
using AppBase.Model;

namespace AppBase.Ajax
{
    /// <summary>
    /// FeedBack 的摘要说明
    /// </summary>
    [WebService(Namespace = "http://tempuri.org/")]
    [WebServiceBinding(ConformsTo = WsiProfiles.BasicProfile1_1)]
    public class FeedBack : IHttpHandler
    {
        private Execution<MemberInfo> _ExecMember;
        private Execution<DepartmentInfo> _ExecDepartment;
        private Execution<FeedBackInfo> _ExecFeedBack;

        public void ProcessRequest(HttpContext context)
        {
            JavaScriptSerializer jsr = new JavaScriptSerializer();
            StringBuilder sb = new StringBuilder();

            Guid id = context.Request.GetGuid("fid");
            FeedBackInfo fbi = GetFeedBack(id);
            // The JSON fields, in order, are title, HTML-filtered content, member id, member name,
            // department id and department name. Each Get call runs its own lookup, so building
            // this object runs four member queries and two department queries for the same member.
            JsonData<string,string,int,string,int,string> json = new JsonData<string, string,int,string,int,string>
                (
                fbi.Title,
                fbi.Content.FilterHtml(),
                GetUser(fbi.Mid).Id,
                GetUserName(fbi.Mid),
                GetDept(fbi.Mid).Id,
                GetDept(fbi.Mid).Name
                );
            jsr.Serialize(json, sb);
            context.Response.Write(sb.ToString());
        }

        private Execution<MemberInfo> ExecMember
        {
            get
            {
                if (_ExecMember == null) _ExecMember = new Execution<MemberInfo>();
                return _ExecMember;
            }
        }

        private Execution<DepartmentInfo> ExecDepartment
        {
            get
            {
                if (_ExecDepartment == null) _ExecDepartment = new Execution<DepartmentInfo>();
                return _ExecDepartment;
            }
        }

        private Execution<FeedBackInfo> ExecFeedBack
        {
            get
            {
                if (_ExecFeedBack == null) _ExecFeedBack = new Execution<FeedBackInfo>();
                return _ExecFeedBack;
            }
        }

        private FeedBackInfo GetFeedBack(Guid id)
        {
            // Takes the first row whose Id matches. The fallback object gets only a placeholder
            // title and content, and its Mid keeps whatever default FeedBackInfo gives it; that
            // value then drives the member and department lookups.
            FeedBackInfo fbi = ExecFeedBack.Select().Where("Id", id).FirstOrDefault();
            if (fbi == null)
            {
                fbi = new FeedBackInfo();
                fbi.Title = "无效反馈标题";
                fbi.Content = "无效反馈内容";
            }
            return fbi;
        }

        private MemberInfo GetUser(int mid)
        {
            MemberInfo mi = ExecMember.Select().Where("Id", mid).FirstOrDefault();
            if (mi == null)
            {
                mi = new MemberInfo();
                mi.Name = "未知用户";
            }
            return mi;
        }

        protected string GetUserName(int mid)
        {
            MemberInfo mi = GetUser(mid);
            return mi.Name;
        }

        /// <summary>
        /// Finds the department through the member's Department value, so a missing member leads to
        /// the fallback member's Department. When no department matches, the new DepartmentInfo
        /// keeps its field default Id of 0, so the JSON reports department id 0 with a placeholder
        /// name.
        /// </summary>
        private DepartmentInfo GetDept(int mid)
        {
            MemberInfo mi = GetUser(mid);
            DepartmentInfo di = ExecDepartment.Select().Where("Id", mi.Department).FirstOrDefault();
            if (di == null)
            {
                di = new DepartmentInfo();
                di.Name = "无效部门";
            }
            return di;
        }

        protected string GetDeptName(int mid)
        {
            DepartmentInfo di = GetDept(mid);
            return di.Name;
        }

        public bool IsReusable
        {
            get
            {
                return false;
            }
        }
    }
}
