// Stands in for the web server of the ASP.NET application (IIS, or xsp, which does not start on
// this Mono): serves one site folder on an address and port from the settings (WebHost.exe.config)
// through ASP.NET's own hosting: ApplicationHost makes the application's domain, an HttpListener
// takes the requests and HttpRuntime.ProcessRequest runs each of them through a worker request.
using System;
using System.Configuration;
using System.IO;
using System.Linq;
using System.Net;
using System.Threading;
using System.Web.Hosting;

namespace WebHost
{
    static class Program
    {
        static readonly object hostLock = new object();
        static string site;
        static AppHost host;

        static int Main()
        {
            string address = ConfigurationManager.AppSettings["address"] ?? "127.0.0.1";
            string port = ConfigurationManager.AppSettings["port"] ?? "8090";
            site = ConfigurationManager.AppSettings["site"];
            string exeDir = Path.GetDirectoryName(typeof(Program).Assembly.Location);
            site = Path.GetFullPath(string.IsNullOrEmpty(site) ? Path.Combine(exeDir, "..") : site);

            var listener = new HttpListener();
            listener.Prefixes.Add("http://" + address + ":" + port + "/");
            listener.Start();
            Host();
            Console.WriteLine("Serving " + site + " on http://" + address + ":" + port + "/");
            while (true)
            {
                HttpListenerContext ctx = listener.GetContext();
                ThreadPool.QueueUserWorkItem(_ => Serve(ctx));
            }
        }

        /// <summary>The application's host, made again when ASP.NET has unloaded its domain.</summary>
        static AppHost Host(bool renew = false)
        {
            lock (hostLock)
            {
                if (host == null || renew)
                    host = (AppHost)ApplicationHost.CreateApplicationHost(typeof(AppHost), "/", site);
                return host;
            }
        }

        // Folders of an ASP.NET application that a web server does not serve.
        static readonly string[] hidden = { "bin", "app_code", "app_data", "app_browsers", "app_globalresources", "app_localresources", "app_webreferences" };

        static bool Hidden(string path)
        {
            return path.Split(new[] { '/' }, StringSplitOptions.RemoveEmptyEntries)
                .Any(segment => Array.IndexOf(hidden, segment.ToLowerInvariant()) >= 0);
        }

        static void Serve(HttpListenerContext ctx)
        {
            try
            {
                RequestData request = RequestData.From(ctx.Request);
                if (Hidden(request.Path))
                {
                    ctx.Response.StatusCode = 404;
                    return;
                }
                ResponseData response;
                try { response = Host().Process(request); }
                catch (AppDomainUnloadedException) { response = Host(true).Process(request); }
                response.WriteTo(ctx.Response);
            }
            catch (Exception ex)
            {
                Console.Error.WriteLine(ex);
                try { ctx.Response.StatusCode = 500; } catch (InvalidOperationException) { }
            }
            finally
            {
                try { ctx.Response.Close(); } catch (Exception) { }
            }
        }
    }

    /// <summary>Lives in the application's domain and runs requests there.</summary>
    public sealed class AppHost : MarshalByRefObject
    {
        public ResponseData Process(RequestData request)
        {
            var worker = new Worker(request);
            System.Web.HttpRuntime.ProcessRequest(worker);
            worker.Done.WaitOne();
            return worker.Response;
        }

        public override object InitializeLifetimeService()
        {
            return null;
        }
    }
}
