/*
 * Lets the signed-in member edit one of their own profile fields through a posted step number and
 * value. UpdateMemberInfo maps the step to a column and cleans the value for that column. It then
 * updates only the row whose Id equals the current member's Id, and the boolean result is
 * serialized back as JSON.
 */
using System.Linq;
using System.Web;
using System.Web.SessionState;
using AppBase.Model;
using AppBase.Agent.Signon;
using Inter.Common.Extensions;
using Inter.Data.SqlQuery;
using System.Text;
using System.Web.Script.Serialization;
using System.Web.Services;

namespace AppBase.Ajax
{
    [WebService(Namespace = "http://tempuri.org/")]
    [WebServiceBinding(ConformsTo = WsiProfiles.BasicProfile1_1)]
    public class MemberChange : IHttpHandler
    {

        private MemberInfo member
        {
            get
            {
                return SystemSignon.GetIdentity(HttpContext.Current);
            }
        }
        /// <summary>
        /// Each read builds a fresh Execution, so no query state is carried between calls.
        /// </summary>
        private Execution<MemberInfo> ExecMember
        {
            get
            {
                return new Execution<MemberInfo>();
            }
        }
        public void ProcessRequest(HttpContext context)
        {
            // A missing step defaults to -1, which hits the default case and returns false without
            // touching the database.
            int step = context.Request.PostInt("step", -1);
            string value = context.Request.PostString("val", string.Empty);
            bool ret = UpdateMemberInfo(step, value);
            JavaScriptSerializer serializer = new JavaScriptSerializer();
            StringBuilder sb = new StringBuilder();
            i<bool> outdata = new i<bool>(ret);
            serializer.Serialize(outdata, sb);
            context.Response.Write(sb.ToString());
        }
        private bool UpdateMemberInfo(int setp, string value)
        {
            string field = "";
            switch (setp)
            {
                case 0://姓名

                    field = "Name";
                    value = value.Holdcn(8);
                    break;
                case 1://手机
                    field = "Mobile";
                    // The pattern matches every character that is not a digit, so with an empty
                    // replacement an input like "12-34 56" would become "123456".
                    value = value.Filter("[^\\d]", string.Empty, 11); break;
                case 2://邮箱
                    field = "Email"; value = value.Filter("[^\\w_\\.\\-@]", string.Empty, 100); break;
                case 3://备注
                    field = "Remark"; value = value.HoldReadability(50); break;
                case 4://是否可以接收验证码
                    field = "Receiving"; value = value.HoldReadability(50); break;

                default: field = ""; break;
            }
            // An unknown step leaves field empty, and returning here keeps an update with no
            // column name from being built.
            if (string.IsNullOrEmpty(field)) return false;
            var mc = ExecMember
                .Update(field, value)
                .Where(SqlLogic.And, SqlComparison.Equal, "Id", member.Id);
            mc.Realize();
            return mc != null;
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
