/*
 * Lists the outcomes a sign-in attempt can report, and lazily loads the resource table that holds
 * a description for them.
 */
using System.Resources;

namespace AppBase.Agent.Signon
{
    /// <summary>
    /// 登录结果
    /// </summary>
    public enum LoginState
    {
        Success,
        Locked,
        NotAudit,
        SystemError,
        WrongCheckCode,
        WrongId
    }

    /// <summary>
    /// 登录结果说明（资源 LoginStateDescription.resx）
    /// </summary>
    internal class LoginStateDescription
    {
        private static ResourceManager _resourceManager;

        internal static ResourceManager ResourceManager
        {
            get
            {
                // Created on first access and then reused; the base name must match the full name
                // of the resource embedded in this assembly, or lookups through it fail.
                if (_resourceManager == null)
                    _resourceManager = new ResourceManager("AppBase.Agent.Signon.LoginStateDescription", typeof(LoginStateDescription).Assembly);
                return _resourceManager;
            }
        }
    }
}
