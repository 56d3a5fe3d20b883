/*
 * A sign-on module that checks only the requests whose path matches the sysmgmt rule in
 * SignonConfig. It passes those requests to SignonUtils.VerifyIdentity with SystemSignon.Check;
 * every other path goes through unchecked.
 */
using System.Web;

namespace AppBase.Agent.Signon
{
    public class SysmgmtWatcher : SignonModuleBase
    {
        public SysmgmtWatcher()
        { }

        protected override void VerifySignOnRequest(HttpContext context)
        {
            string path = context.Request.Path;
            if (AppBase.Agent.Signon.SignonUtils.MatchPath(SignonConfig.Instance.sysmgmt.rule, path))
                AppBase.Agent.Signon.SignonUtils.VerifyIdentity(context, SystemSignon.Check, SignonConfig.Instance.sysmgmt);
        }
    }
}
