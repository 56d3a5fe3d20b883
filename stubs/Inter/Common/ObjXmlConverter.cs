// Stands in for Inter.Common.ObjXmlConverter (and its file cache in Inter.Common.Cache) of the
// Inter framework: loads an object from an XML file and saves it back (XmlSerializer); a loaded
// file is watched through the ASP.NET cache, so that the caller's callback runs when it changes.
using System;
using System.IO;
using System.Text;
using System.Web;
using System.Web.Caching;
using System.Xml.Serialization;

namespace Inter.Common
{
    public static class ObjXmlConverter
    {
        /// <summary>The object in the file, or null when there is no such file.</summary>
        public static T Load<T>(string path, CacheItemRemovedCallback onChanged) where T : class
        {
            if (!File.Exists(path)) return null;
            T obj;
            using (var stream = File.OpenRead(path))
                obj = (T)new XmlSerializer(typeof(T)).Deserialize(stream);
            Cache.XmlFileCache.Watch(typeof(T), path, onChanged);
            return obj;
        }

        /// <summary>Writes the object to the file; false when it can't be written.</summary>
        public static bool Save<T>(T obj, string path) where T : class
        {
            try
            {
                string dir = Path.GetDirectoryName(path);
                if (!string.IsNullOrEmpty(dir)) Directory.CreateDirectory(dir);
                using (var writer = new StreamWriter(path, false, new UTF8Encoding(false)))
                    new XmlSerializer(typeof(T)).Serialize(writer, obj);
                return true;
            }
            catch (IOException) { return false; }
            catch (UnauthorizedAccessException) { return false; }
        }
    }
}

namespace Inter.Common.Cache
{
    /// <summary>Cache entries that end, calling back, when their XML file changes.</summary>
    public static class XmlFileCache
    {
        public static void Watch(Type type, string path, CacheItemRemovedCallback onChanged)
        {
            if (onChanged == null || HttpRuntime.AppDomainAppId == null) return;
            string key = "Inter.Common.ObjXmlConverter:" + type.FullName + ":" + path;
            HttpRuntime.Cache.Add(key, path, new CacheDependency(path), System.Web.Caching.Cache.NoAbsoluteExpiration,
                System.Web.Caching.Cache.NoSlidingExpiration, CacheItemPriority.NotRemovable, onChanged);
        }
    }
}
