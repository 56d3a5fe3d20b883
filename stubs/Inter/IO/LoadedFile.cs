// Stands in for Inter.IO.LoadedFile of the Inter framework: a file uploaded with a form, checked
// for its size and for its kind (by the first bytes of its content), saved under a random name.
using System;
using System.IO;
using System.Linq;
using System.Web;
using Inter.Common.Configuration;

namespace Inter.IO
{
    public enum FileMime { Bmp, Gif, Jpeg, Mpeg, Png }

    public sealed class LoadedFile : IDisposable
    {
        static readonly Tuple<FileMime, byte[], string>[] signatures =
        {
            Tuple.Create(FileMime.Bmp, new byte[] { 0x42, 0x4D }, ".bmp"),
            Tuple.Create(FileMime.Gif, new byte[] { 0x47, 0x49, 0x46, 0x38 }, ".gif"),
            Tuple.Create(FileMime.Jpeg, new byte[] { 0xFF, 0xD8, 0xFF }, ".jpg"),
            Tuple.Create(FileMime.Mpeg, new byte[] { 0x00, 0x00, 0x01, 0xBA }, ".mpg"),
            Tuple.Create(FileMime.Mpeg, new byte[] { 0x00, 0x00, 0x01, 0xB3 }, ".mpg"),
            Tuple.Create(FileMime.Png, new byte[] { 0x89, 0x50, 0x4E, 0x47, 0x0D, 0x0A, 0x1A, 0x0A }, ".png"),
        };

        byte[] content;

        LoadedFile() { RandomName = Guid.NewGuid().ToString("N"); Extension = string.Empty; }

        /// <summary>
        /// The file posted in the form field name: IsError when there is none, when it is longer
        /// than maxLength bytes (0: any length) or when its content is none of the kinds allowed.
        /// </summary>
        public static LoadedFile FromUpload(string name, int maxLength, params FileMime[] allowed)
        {
            var file = new LoadedFile();
            HttpPostedFile posted = HttpContext.Current.Request.Files[name];
            if (posted == null || posted.ContentLength == 0 || (maxLength > 0 && posted.ContentLength > maxLength))
            {
                file.IsError = true;
                return file;
            }
            var data = new byte[posted.ContentLength];
            int read = 0, n;
            while (read < data.Length && (n = posted.InputStream.Read(data, read, data.Length - read)) > 0) read += n;
            var kind = signatures.FirstOrDefault(s => allowed.Contains(s.Item1) && data.Length >= s.Item2.Length
                && s.Item2.Select((b, i) => data[i] == b).All(x => x));
            if (kind == null)
            {
                file.IsError = true;
                return file;
            }
            file.content = data;
            file.Extension = kind.Item3;
            return file;
        }

        public bool IsError { get; private set; }

        public string RandomName { get; private set; }

        /// <summary>Extension of the kind found, with its dot.</summary>
        public string Extension { get; private set; }

        /// <summary>Writes the file to path ("@Folder/name" under the application's folder).</summary>
        public void Save(string path, bool overwrite)
        {
            if (IsError) throw new InvalidOperationException("No valid file was uploaded.");
            string full = WebPath.Map(path);
            Directory.CreateDirectory(Path.GetDirectoryName(full));
            using (var fs = new FileStream(full, overwrite ? FileMode.Create : FileMode.CreateNew))
                fs.Write(content, 0, content.Length);
        }

        public void Dispose()
        {
            content = null;
        }
    }
}
