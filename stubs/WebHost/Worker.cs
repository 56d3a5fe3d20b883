// One request of the web server stand-in as ASP.NET takes it (HttpWorkerRequest): the request's
// line, headers and body in, the status, headers and body of the answer out.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;
using System.Web;

namespace WebHost
{
    sealed class Worker : HttpWorkerRequest
    {
        readonly RequestData req;
        readonly string appPath = HttpRuntime.AppDomainAppVirtualPath;
        readonly string appDir = HttpRuntime.AppDomainAppPath;
        readonly string filePath, pathInfo;
        internal readonly ResponseData Response = new ResponseData();
        internal readonly ManualResetEvent Done = new ManualResetEvent(false);

        internal Worker(RequestData req)
        {
            this.req = req;
            // The path of the file asked for, then any path info after it (/x.asmx/Method).
            filePath = req.Path;
            pathInfo = string.Empty;
            string[] parts = req.Path.Split('/');
            for (int i = 1; i < parts.Length - 1; i++)
            {
                if (parts[i].Contains('.'))
                {
                    filePath = string.Join("/", parts.Take(i + 1));
                    pathInfo = req.Path.Substring(filePath.Length);
                    break;
                }
            }
        }

        public override string GetUriPath() { return req.Path; }
        public override string GetQueryString() { return req.Query; }
        public override string GetRawUrl() { return req.RawUrl; }
        public override string GetHttpVerbName() { return req.Method; }
        public override string GetHttpVersion() { return req.Version; }
        public override string GetRemoteAddress() { return req.RemoteAddress; }
        public override int GetRemotePort() { return req.RemotePort; }
        public override string GetLocalAddress() { return req.LocalAddress; }
        public override int GetLocalPort() { return req.LocalPort; }
        public override string GetServerName() { return req.Host; }
        public override string GetFilePath() { return filePath; }
        public override string GetPathInfo() { return pathInfo; }
        public override string GetFilePathTranslated() { return MapPath(filePath); }
        public override string GetAppPath() { return appPath; }
        public override string GetAppPathTranslated() { return appDir; }

        public override string MapPath(string virtualPath)
        {
            string rel = virtualPath ?? string.Empty;
            if (rel.StartsWith("~")) rel = rel.Substring(1);
            if (rel.StartsWith(appPath, StringComparison.OrdinalIgnoreCase)) rel = rel.Substring(appPath.Length);
            return Path.Combine(appDir, rel.TrimStart('/').Replace('/', Path.DirectorySeparatorChar));
        }

        public override string GetKnownRequestHeader(int index)
        {
            return GetUnknownRequestHeader(GetKnownRequestHeaderName(index));
        }

        public override string GetUnknownRequestHeader(string name)
        {
            var values = req.Headers.Where(h => h.Key.Equals(name, StringComparison.OrdinalIgnoreCase)).Select(h => h.Value).ToArray();
            return values.Length == 0 ? null : string.Join(name.Equals("Cookie", StringComparison.OrdinalIgnoreCase) ? "; " : ", ", values);
        }

        public override string[][] GetUnknownRequestHeaders()
        {
            return req.Headers.Where(h => GetKnownRequestHeaderIndex(h.Key) < 0)
                .Select(h => new[] { h.Key, h.Value }).ToArray();
        }

        public override byte[] GetPreloadedEntityBody() { return req.Body; }
        public override bool IsEntireEntityBodyIsPreloaded() { return true; }
        public override int GetTotalEntityBodyLength() { return req.Body.Length; }
        public override int ReadEntityBody(byte[] buffer, int size) { return 0; }

        public override void SendStatus(int statusCode, string statusDescription)
        {
            Response.Status = statusCode;
            Response.StatusDescription = statusDescription;
        }

        public override void SendKnownResponseHeader(int index, string value)
        {
            SendUnknownResponseHeader(GetKnownResponseHeaderName(index), value);
        }

        public override void SendUnknownResponseHeader(string name, string value)
        {
            Response.Headers.Add(new KeyValuePair<string, string>(name, value));
        }

        public override void SendResponseFromMemory(byte[] data, int length)
        {
            Response.Body.Write(data, 0, length);
        }

        public override void SendResponseFromFile(string filename, long offset, long length)
        {
            using (var fs = File.OpenRead(filename))
            {
                fs.Seek(offset, SeekOrigin.Begin);
                var buffer = new byte[length < 0 ? fs.Length - offset : length];
                int read = 0, n;
                while (read < buffer.Length && (n = fs.Read(buffer, read, buffer.Length - read)) > 0) read += n;
                Response.Body.Write(buffer, 0, read);
            }
        }

        /// <summary>
        /// Unlike a web server's worker request, this one cannot send a file by handle and throws
        /// NotSupportedException instead.
        /// </summary>
        public override void SendResponseFromFile(IntPtr handle, long offset, long length)
        {
            throw new NotSupportedException("Files are sent by name.");
        }

        /// <summary>
        /// Flushing sends nothing here: every byte stays in Response.Body until EndOfRequest. A
        /// real web server's worker request sends the buffered output to the client on each flush.
        /// </summary>
        public override void FlushResponse(bool finalFlush) { }

        public override void EndOfRequest() { Done.Set(); }
    }
}
