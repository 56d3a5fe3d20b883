// The request and the answer of the web server stand-in, carried between its listener and the
// application's domain.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;

namespace WebHost
{
    [Serializable]
    public sealed class RequestData
    {
        public string Method, RawUrl, Path, Query, Version, RemoteAddress, LocalAddress, Host;
        public int RemotePort, LocalPort;
        public List<KeyValuePair<string, string>> Headers = new List<KeyValuePair<string, string>>();
        public byte[] Body;

        public static RequestData From(HttpListenerRequest r)
        {
            var d = new RequestData
            {
                Method = r.HttpMethod,
                RawUrl = r.RawUrl,
                Version = "HTTP/" + r.ProtocolVersion,
                RemoteAddress = r.RemoteEndPoint.Address.ToString(),
                RemotePort = r.RemoteEndPoint.Port,
                LocalAddress = r.LocalEndPoint.Address.ToString(),
                LocalPort = r.LocalEndPoint.Port,
                Host = r.Url.Host,
            };
            int q = r.RawUrl.IndexOf('?');
            d.Path = Uri.UnescapeDataString(q < 0 ? r.RawUrl : r.RawUrl.Substring(0, q));
            d.Query = q < 0 ? string.Empty : r.RawUrl.Substring(q + 1);
            foreach (string name in r.Headers.AllKeys)
                foreach (string value in r.Headers.GetValues(name))
                    d.Headers.Add(new KeyValuePair<string, string>(name, value));
            using (var ms = new MemoryStream())
            {
                // The whole request body is read into memory before ASP.NET sees it, and the
                // worker request then reports it as fully preloaded.
                if (r.HasEntityBody) r.InputStream.CopyTo(ms);
                d.Body = ms.ToArray();
            }
            return d;
        }
    }

    [Serializable]
    public sealed class ResponseData
    {
        public int Status = 200;
        public string StatusDescription = "OK";
        public List<KeyValuePair<string, string>> Headers = new List<KeyValuePair<string, string>>();
        public MemoryStream Body = new MemoryStream();

        public void WriteTo(HttpListenerResponse r)
        {
            r.StatusCode = Status;
            r.StatusDescription = StatusDescription;
            foreach (var h in Headers)
            {
                switch (h.Key.ToLowerInvariant())
                {
                    case "content-length": case "transfer-encoding": case "connection": case "keep-alive": case "server": case "date":
                        break;
                    case "content-type":
                        r.ContentType = h.Value;
                        break;
                    case "location":
                        r.RedirectLocation = h.Value;
                        break;
                    default:
                        r.Headers.Add(h.Key, h.Value);
                        break;
                }
            }
            // The answer is written in one piece with its length set first, so the client never
            // gets a chunked answer, whatever Transfer-Encoding the application asked for.
            byte[] body = Body.ToArray();
            r.ContentLength64 = body.Length;
            r.OutputStream.Write(body, 0, body.Length);
        }
    }
}
