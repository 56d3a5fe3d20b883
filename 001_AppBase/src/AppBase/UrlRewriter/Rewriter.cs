/*
 * Rewrites a request path using the rules in UrlRewriterConfig.Instance, taken in order. Each
 * enabled rule's LookFor pattern has a leading "~" resolved to the application path and is
 * anchored at both ends. The first rule that matches case-insensitively yields the new path from
 * SendTo, with the query string kept if the rule asks for it.
 */
using System.Text.RegularExpressions;
using System.Web;
using AppBase.Config;

namespace AppBase.UrlRewriter
{
    /// <summary>
    /// 按 urlrewriter.config 的规则重写请求地址
    /// </summary>
    internal static class Rewriter
    {
        /// <summary>
        /// 第一条匹配path的启用规则把请求重写到其目标地址
        /// </summary>
        internal static void PrepareRewrite(HttpContext context, string path)
        {
            foreach (UrwRule rule in UrlRewriterConfig.Instance)
            {
                if (!rule.Enable || string.IsNullOrEmpty(rule.LookFor))
                    continue;
                // With ApplicationPath "/app/", LookFor "~/news/(\d+)" becomes
                // "^/app/news/(\d+)$".
                string lookfor = "^" + ResolveUrl(context, rule.LookFor) + "$";
                if (!Regex.IsMatch(path, lookfor, RegexOptions.IgnoreCase))
                    continue;
                // SendTo may use the match's groups: path "/app/news/7" with "~/show.aspx?id=$1"
                // gives "~/show.aspx?id=7", which resolves to "/app/show.aspx?id=7".
                string sendto = ResolveUrl(context, Regex.Replace(path, lookfor, rule.SendTo, RegexOptions.IgnoreCase));
                string query = context.Request.Url.Query.TrimStart('?');
                if (rule.HoldQuery && query.Length > 0)
                    sendto += (sendto.Contains("?") ? "&" : "?") + query;
                context.RewritePath(sendto);
                // Only the first matching rule applies; later rules are not tried.
                return;
            }
        }

        private static string ResolveUrl(HttpContext context, string url)
        {
            if (!url.StartsWith("~"))
                return url;
            // Trimming the trailing slash avoids a double slash: with ApplicationPath "/", "~/x"
            // gives "/x".
            return context.Request.ApplicationPath.TrimEnd('/') + url.Substring(1);
        }
    }
}
