/*
 * Handles a posted reply to a feedback item. It inserts a FeedBackWriteInfo row that links the
 * reply text to the feedback id and the current member. If the insert returns a result, it
 * re-reads the parent FeedBackInfo, increments its BackCount and appends the member id to WbMid.
 * The success flag is passed to i<bool>, serialized to JSON and written to the response.
 */
using System;
using System.Linq;
using System.Text;
using System.Web;
using System.Web.Services;
using AppBase.Model;
using AppBase.Agent.Signon;
using System.Web.Script.Serialization;
using Inter.Data.SqlQuery;
using Inter.Common.Extensions;

namespace AppBase.Ajax
{
    [WebService(Namespace = "http://tempuri.org/")]
    [WebServiceBinding(ConformsTo = WsiProfiles.BasicProfile1_1)]
    public class WriteBack : IHttpHandler
    {
        /// <summary>
        /// Not stored: each read calls SystemSignon.GetIdentity again for the current request.
        /// </summary>
        MemberInfo member { get { return SystemSignon.GetIdentity(HttpContext.Current); } }

        public void ProcessRequest(HttpContext context)
        {
            JavaScriptSerializer Js = new JavaScriptSerializer();
            StringBuilder json = new StringBuilder();
            bool b = false;

            Guid fid = context.Request.PostGuid("fid");
            string cot = context.Request.PostString("cot");

            // An empty Guid or empty content skips all database work, so the response carries
            // false.
            if (!fid.Equals(Guid.Empty) && !string.IsNullOrEmpty(cot))
            {
                FeedBackWriteInfo info = new FeedBackWriteInfo();
                info.Id = Guid.NewGuid(); info.Fid = fid;
                info.Content = cot; info.Mid = member.Id;

                Execution<FeedBackWriteInfo> exec = new Execution<FeedBackWriteInfo>();
                var e1 = exec.Append(info);
                e1.Realize();
                // Success means only that the insert returned a non-null result; the counter
                // update below does not affect the flag.
                b = e1.Result == null ? false : true;
                if (b)
                {
                    Execution<FeedBackInfo> exec1 = new Execution<FeedBackInfo>();
                    var query = exec1.Select().Where(SqlLogic.And, SqlComparison.Equal, "Id", fid).FirstOrDefault();
                    if (query != null)
                    {
                        // This is a read-then-write based on the values just loaded. WbMid grows
                        // as a comma-terminated list: for example "" becomes "<id>," and a later
                        // reply adds "<id2>,".
                        exec1.Update("BackCount,WbMid", query.BackCount + 1, query.WbMid + member.Id.tostr() + ",")
                             .Where(SqlLogic.And, SqlComparison.Equal, "Id", fid).Realize();
                    }
                }
            }

            i<bool> i = new i<bool>(b);
            Js.Serialize(i, json);
            context.Response.Write(json.ToString());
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
