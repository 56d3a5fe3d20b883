// Stands in for Inter.Common.Configuration of the Inter framework: where the framework's paths
// lie. "@Folder/file" and "~/Folder/file" name a file under the application's folder.
using System.IO;
using System.Web;

namespace Inter.Common.Configuration
{
    public static class WebPath
    {
        public static string Map(string path)
        {
            if (path.StartsWith("@")) path = path.Substring(1);
            else if (path.StartsWith("~/")) path = path.Substring(2);
            else if (Path.IsPathRooted(path)) return path;
            string root = HttpRuntime.AppDomainAppPath ?? System.AppDomain.CurrentDomain.BaseDirectory;
            return Path.Combine(root, path.Replace('\\', '/').TrimStart('/').Replace('/', Path.DirectorySeparatorChar));
        }
    }
}
