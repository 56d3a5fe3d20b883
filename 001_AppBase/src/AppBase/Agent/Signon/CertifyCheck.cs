using System.Web;

namespace AppBase.Agent.Signon
{
    /// <summary>
    /// 检查请求是否已登录
    /// </summary>
    public delegate bool CertifyCheck(HttpContext context);

    /// <summary>
    /// 获取请求的登录身份
    /// </summary>
    public delegate T IdentityGainer<T>(HttpContext context);

    /// <summary>
    /// 登录身份
    /// </summary>
    public interface IUserIdentity
    {
    }
}
