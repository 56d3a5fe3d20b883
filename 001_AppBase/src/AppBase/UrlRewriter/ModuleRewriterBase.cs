/*
 * Base HTTP module that runs a subclass's ExecuteRewrite at the start of every request by
 * attaching to the application's BeginRequest event. A null application in Init attaches nothing,
 * and Dispose has no resources to free.
 */
using System;
using System.Security.Permissions;
using System.Web;
using System.Web.Security;
using System.Web.SessionState;
using System.Web.Configuration;
using System.Web.Compilation;

namespace AppBase.UrlRewriter
{
    internal abstract class ModuleRewriterBase : IHttpModule
    {
        internal ModuleRewriterBase() { }

        public virtual void Init(HttpApplication context)
        {
            if (context == null)
                return;

            context.BeginRequest += new EventHandler(RewriteOnBeginRequest);
        }

        protected virtual void RewriteOnBeginRequest(object sender, EventArgs e)
        {
            // The sender of BeginRequest is the HttpApplication, so this cast holds for the
            // handler attached in Init.
            HttpApplication app = (HttpApplication)sender;
            HttpContext context = app.Context;
            ExecuteRewrite(context);
        }

        protected abstract void ExecuteRewrite(HttpContext context);

        public virtual void Dispose()
        { }
    }
}
