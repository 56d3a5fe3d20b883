/*
 * Holds the settings of one application platform: its texts, login and start pages, open and
 * shared flags, and creation time. The class is marked Serializable, so its fields travel with the
 * object when it is serialized.
 */
using System;

namespace AppBase.Agent.Signon
{
    /// <summary>
    /// 应用平台
    /// </summary>
    [Serializable]
    public class PlatFormItem
    {
        /// <summary>
        /// Each text field starts as an empty string, so a reader gets "" rather than null unless a
        /// setter stores null.
        /// </summary>
        string _name = string.Empty;
        string _description = string.Empty;
        string _logo = string.Empty;
        string _loginpage = string.Empty;
        string _startpage = string.Empty;
        /// <summary>
        /// Both flags start false until they are set.
        /// </summary>
        bool _open; bool _shared;
        /// <summary>
        /// Takes the local time at construction; a value that is assigned or deserialized later
        /// replaces it.
        /// </summary>
        DateTime _createtime = DateTime.Now;

        public PlatFormItem() { }

        /// <summary>
        /// 平台名称
        /// </summary>
        public string Name { get { return _name; } set { _name = value; } }
        /// <summary>
        /// 平台简介
        /// </summary>
        public string Description { get { return _description; } set { _description = value; } }
        /// <summary>
        /// 平台标志
        /// </summary>
        public string Logo { get { return _logo; } set { _logo = value; } }
        /// <summary>
        /// 登陆页
        /// </summary>
        public string LoginPage { get { return _loginpage; } set { _loginpage = value; } }
        /// <summary>
        /// 成功页
        /// </summary>
        public string StartPage { get { return _startpage; } set { _startpage = value; } }
        /// <summary>
        /// 是否开放
        /// </summary>
        public bool Open { get { return _open; } set { _open = value; } }
        /// <summary>
        /// 是否共享
        /// </summary>
        public bool Shared { get { return _shared; } set { _shared = value; } }
        /// <summary>
        /// 创建时间
        /// </summary>
        public DateTime CreateTime { get { return _createtime; } set { _createtime = value; } }
    }
}
