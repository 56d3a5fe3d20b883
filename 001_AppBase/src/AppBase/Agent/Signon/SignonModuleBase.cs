/*
 * Hooks sign-on checking into the ASP.NET request pipeline. The explicit IHttpModule.Init forwards
 * to the virtual Init, which subscribes to BeginRequest. On each request, the handler takes the
 * HttpContext from the sending HttpApplication and passes it to the abstract VerifySignOnRequest
 * that each subclass supplies. An override of Init must call the base version, or that
 * subscription is lost.
 */
using System;
using System.Web;
using System.Security.Permissions;

namespace AppBase.Agent.Signon
{
    /// <summary>
    /// 所有IHttpModule登录监视器的基类，派生于IHttpModule
    /// </summary>
    [AspNetHostingPermission(SecurityAction.InheritanceDemand, Level = AspNetHostingPermissionLevel.Minimal)]
    [AspNetHostingPermission(SecurityAction.LinkDemand, Level = AspNetHostingPermissionLevel.Minimal)]
    public abstract class SignonModuleBase : System.Web.IHttpModule
    {
        /// <summary>
        /// 验证一个给定的请求是否已登录,如果用户尚未登录则执行登录操作.
        /// </summary>
        /// <param name="context"></param>
        protected abstract void VerifySignOnRequest(HttpContext context);

#region IHttpModule 方法实现

        /// <summary>
        /// ASP.NET may create several HttpApplication instances, and each one gets its own
        /// subscription here.
        /// </summary>
        protected virtual void Init(HttpApplication context)
        {
            context.BeginRequest += new EventHandler(OnApplicationBeginRequest);
        }

        protected virtual void Dispose()
        { }

#endregion

#region 内部事件处理方法

        void OnApplicationBeginRequest(object sender, EventArgs e)
        {
            HttpApplication ha = (HttpApplication)sender;
            HttpContext context = ha.Context;
            VerifySignOnRequest(context);
        }

#endregion
        #region IHttpModule 成员

        /// <summary>
        /// The explicit interface members route to the protected virtuals, so subclasses can
        /// override Init and Dispose without making them public.
        /// </summary>
        void IHttpModule.Init(HttpApplication context)
        {
            this.Init(context);
        }

        void IHttpModule.Dispose()
        {
            this.Dispose();
        }

        #endregion
    }
}
