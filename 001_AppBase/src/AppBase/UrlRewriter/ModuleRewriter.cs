/*
 * Rewrites each request by handing its request path, which excludes the query string, to
 * Rewriter.PrepareRewrite.
 */
using System.Web;

namespace AppBase.UrlRewriter
{
    internal class ModuleRewriter : ModuleRewriterBase
    {
        private ModuleRewriter() { }

        protected override void ExecuteRewrite(HttpContext context)
        {
            string path = context.Request.Path;
            Rewriter.PrepareRewrite(context, path);
        }
    }
}
