/*
 * Serves a member's feedback page on top of MgmtBase. After base initialization, a posted form
 * either adds a new feedback entry or edits an existing one. The feedback property loads the entry
 * named by fid for display, and pagedata lists the member's entries in pages. All reads and writes
 * share one lazily created Execution of FeedBackInfo.
 */
using System;
using System.Linq;
using System.Web;
using Inter.Common.Extensions;
using Inter.Data.SqlQuery;
using Inter.UI;
using AppBase.Model;
using AppBase.Config;
using AppBase.DataPage;

namespace AppBase.Galvanix
{
    public class FeedBack
        : MgmtBase
    {
        private Execution<FeedBackInfo> _ExecFeed;
        private Execution<FeedBackInfo> ExecFeedBack
        {
            get
            {
                if (_ExecFeed == null)
                    _ExecFeed = new Execution<FeedBackInfo>();
                return _ExecFeed;
            }
        }

        protected override bool EnableValidateOption
        {
            get
            {
                // Access is granted to a master, or to anyone for whom CheckMenu accepts the
                // configured value.
                return IsMaster || CheckMenu(ValidateConfig.Instance.GetVal("KHFW"));
            }
        }

        protected override void OnInit(System.EventArgs e)
        {
            // base.OnInit runs before Option, which reads member from the base class.
            base.OnInit(e);
            Option();
        }

        #region 工作选项

        private void Option()
        {
            if (!Request.PostBoolean("act"))
                return;
            // A missing or unreadable id becomes Guid.Empty, which normally matches no row and so
            // leads to a new entry.
            Guid id = Request.PostGuid("id", Guid.Empty);
            string title = Request.PostString("title").HoldReadability();
            string content = Request.PostString("content");
            if (string.IsNullOrEmpty(title))
                return;
            if (string.IsNullOrEmpty(content))
                return;
            FeedBackInfo dic = ExecFeedBack.Select().Where(SqlLogic.AndAlso, SqlComparison.Equal, "Id", id).FirstOrDefault();
            if (dic == null)
            {
                dic = new FeedBackInfo();
                dic.Id = Guid.NewGuid();
                dic.Title = title;
                dic.Content = content;
                dic.Mid = member.Id;
                ExecFeedBack.Append(dic).Realize();
            }
            else
            {
                // An existing entry is edited only while BackCount is zero and it belongs to the
                // current member; otherwise nothing is written, but Sucess is still set.
                if (dic.BackCount == 0 && dic.Mid == member.Id)
                    ExecFeedBack.Update("Title,Content", title, content).Where(SqlLogic.AndAlso, SqlComparison.Equal, "Id", id).Realize();
            }
            Sucess = true;
        }

        #endregion 工作选项

        #region 页面属性

        private Guid feedbackid { get { return Request.GetGuid("fid"); } }

        protected FeedBackInfo feedback
        {
            get
            {
                if (_feedback == null)
                    _feedback = ExecFeedBack.Select().Where(SqlLogic.AndAlso, SqlComparison.Equal, "Id", feedbackid).FirstOrDefault();
                // A missing entry is replaced by an empty FeedBackInfo, so the page never sees
                // null and the lookup is not repeated.
                if (_feedback == null)
                    _feedback = new FeedBackInfo();
                return _feedback;
            }
        }
        private FeedBackInfo _feedback;
        protected FeedBackPageData pagedata
        {
            get
            {
                if (_pagedata == null)
                {
                    // Paging comes from the query string, with page 1 and 20 rows when pi and ps
                    // are absent.
                    _pagedata = new FeedBackPageData(member.Id, Request.GetInt("pi", 1), Request.GetInt("ps", 20), Request.GetInt("rc"));
                }
                return _pagedata;
            }
        }
        private FeedBackPageData _pagedata;

        #endregion 页面属性
    }
}
