namespace AppBase.Util
{
    /// <summary>
    /// 登录信息本地存储模式
    /// </summary>
    public enum StorageWays
    {
        /// <summary>
        /// 会话：登录凭证保存在会话Cookie中
        /// </summary>
        Session
    }
}
