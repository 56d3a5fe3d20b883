/*
 * Wraps two delegates that act on the current HTTP request: a sign-on check and an identity
 * getter. IsSignon runs the check at most once for each instance and caches the result. User calls
 * the getter on every read while signed on. Subclasses add the sign-on settings, display name and
 * site.
 */
using System;
using System.Web;

namespace AppBase.Agent.Signon
{
    public abstract class SignonWrapper<TUser>
        where TUser : IUserIdentity
    {
        CertifyCheck _checker;
        /// <summary>
        /// 登录检查器
        /// </summary>
        public CertifyCheck Checker
        {
            get { return _checker; }
            private set { _checker = value; }
        }

        IdentityGainer<TUser> _gainer;
        /// <summary>
        /// 登录身份获取者
        /// </summary>
        public IdentityGainer<TUser> Gainer
        {
            get { return _gainer; }
            private set { _gainer = value; }
        }

        bool SignonIsChecked = false;
        bool _issignon = false;
        /// <summary>
        /// 是否已经登录
        /// </summary>
        public bool IsSignon
        {
            get
            {
                // The flag is set after the first check, so a change in login state during the
                // rest of this instance's life is not seen.
                if (!SignonIsChecked)
                {
                    _issignon = Checker(HttpContext.Current);
                    SignonIsChecked = true;
                }
                return _issignon;
            }
        }

        TUser _user;
        /// <summary>
        /// 当前登录客户
        /// </summary>
        public TUser User
        {
            get
            {
                // The getter is not cached and runs on every access. When not signed on, _user is
                // never assigned, so default(TUser) is returned.
                if (IsSignon) _user = Gainer(HttpContext.Current);
                return _user;
            }
        }
        /// <summary>
        /// 登录参数
        /// </summary>
        public abstract SignonParams Setting { get; }

        public abstract string DisplayName { get; }

        public abstract string Site { get; }

        public SignonWrapper(CertifyCheck checker, IdentityGainer<TUser> gainer)
        {
            // Rejecting null here guarantees that IsSignon and User can invoke Checker and Gainer
            // without a null check.
            if (checker == null) throw new ArgumentNullException("checker");
            if (gainer == null) throw new ArgumentNullException("gainer");

            this.Checker = checker;
            this.Gainer = gainer;
        }
    }
}
