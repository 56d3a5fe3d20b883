/*
 * Builds a private, running copy of the web site for tests. The constructor copies the site tree
 * into a fresh temp directory and rewrites the port, sign-on URL and connection string in that
 * copy. It then drops and recreates the test database from the bundled SQL script, starts
 * WebHost.exe under mono, and polls until the login page answers. The order matters: the catalog
 * is set before the database is built, files are edited only after the copy exists, and the host
 * starts only after its configs and database are ready. Dispose stops the host and removes the
 * copy, and WebCollection lets xUnit share one instance across the "web" collection.
 */
using System;
using System.Data.SqlClient;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Net.Sockets;
using System.Text.RegularExpressions;
using System.Threading;
using Xunit;

namespace AppBase.Web.Tests
{
    /// <summary>
    /// A copy of the site (001_AppBase/src/Web) served by the host on a free port, on its own
    /// database PlatFormWebTests, made from App_Data/PlatFormV1.0.sql on the SQL Server stand-in
    /// (at the port SQLSERVER_PORT names).
    /// </summary>
    public class WebSite : IDisposable
    {
        public const string Catalog = "PlatFormWebTests";
        static readonly string DataSource = "127.0.0.1" + (string.IsNullOrEmpty(Environment.GetEnvironmentVariable("SQLSERVER_PORT")) ? "" : "," + Environment.GetEnvironmentVariable("SQLSERVER_PORT"));
        /// <summary>
        /// With pooling off, disposing a connection closes it on the server instead of parking it
        /// in a pool.
        /// </summary>
        static readonly string Server = "Data Source=" + DataSource + ";User ID=sa;Password=sa;Pooling=false";

        internal readonly string dir;
        readonly Process host;
        readonly string catalog;

        public WebSite() : this(Catalog)
        {
        }

        /// <summary>The site on the database of that name.</summary>
        protected WebSite(string catalog)
        {
            this.catalog = catalog;
            // Climbs four folders from the test assembly's directory; for an assembly in
            // tests/AppBase.Web.Tests/bin/Debug, root is the folder that holds tests.
            string root = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(typeof(WebSite).Assembly.Location), "..", "..", "..", ".."));
            string source = Path.Combine(root, "001_AppBase", "src", "Web");
            // A new GUID per instance keeps copies from different runs from sharing a directory.
            dir = Path.Combine(Path.GetTempPath(), "appbase-web-" + Guid.NewGuid().ToString("N"));
            Copy(source, dir);

            // The port is chosen first because both the host config and the sign-on config must
            // name the same URL.
            int port = FreePort();
            BaseUrl = "http://127.0.0.1:" + port + "/";
            // Edit fails the constructor if the expected text is not found, so the host cannot
            // silently start on the old port.
            Edit("bin/WebHost.exe.config", s => s.Replace("key=\"port\" value=\"8090\"", "key=\"port\" value=\"" + port + "\""));
            Edit("config/signon.config", s => s.Replace("http://127.0.0.1:8090/", BaseUrl));
            const string connection = "Data Source=127.0.0.1;User ID=sa;Password=sa;Initial Catalog=PlatFormV1.0";
            // Asserting the exact original connection string first means a changed Web.config
            // fails here instead of leaving the site on the wrong database.
            Assert.Contains(connection, File.ReadAllText(Path.Combine(dir, "Web.config")));
            File.WriteAllText(Path.Combine(dir, "Web.config"), File.ReadAllText(Path.Combine(dir, "Web.config")).Replace(connection, "Data Source=" + DataSource + ";User ID=sa;Password=sa;Initial Catalog=" + catalog));
            // The database is built before the host starts, so the first request already finds the
            // schema.
            CreateDatabase(File.ReadAllText(Path.Combine(dir, "App_Data", "PlatFormV1.0.sql")));

            host = Process.Start(new ProcessStartInfo("mono", "\"" + Path.Combine(dir, "bin", "WebHost.exe") + "\"")
            {
                UseShellExecute = false,
                RedirectStandardOutput = true,
                RedirectStandardError = true,
            });
            // Both redirected streams are read asynchronously and discarded, so the host never
            // stalls on a full output pipe.
            host.OutputDataReceived += (s, e) => { };
            host.ErrorDataReceived += (s, e) => { };
            host.BeginOutputReadLine();
            host.BeginErrorReadLine();
            // The constructor returns only once the site serves pages.
            WaitForHost();
        }

        public string BaseUrl { get; private set; }

        /// <summary>The application's database (for rows no page of the application writes).</summary>
        public SqlConnection Open()
        {
            // The caller owns the opened connection and must dispose it.
            var c = new SqlConnection(Server + ";Initial Catalog=" + catalog);
            c.Open();
            return c;
        }

        void CreateDatabase(string script)
        {
            using (var c = new SqlConnection(Server + ";Initial Catalog=master"))
            {
                c.Open();
                // DROP fails on a first run when the database does not exist yet; that error is
                // ignored so CREATE still runs.
                try { new SqlCommand("DROP DATABASE [" + catalog + "]", c).ExecuteNonQuery(); }
                catch (SqlException) { }
                new SqlCommand("CREATE DATABASE [" + catalog + "]", c).ExecuteNonQuery();
            }
            using (var c = new SqlConnection(Server + ";Initial Catalog=" + catalog))
            {
                c.Open();
                // GO is a batch separator of client tools, not T-SQL, so the script is split on
                // lines holding only GO and each non-blank batch is sent separately.
                foreach (string batch in Regex.Split(script, @"^\s*GO\s*$", RegexOptions.Multiline))
                    if (batch.Trim().Length > 0) new SqlCommand(batch, c).ExecuteNonQuery();
            }
        }

        void WaitForHost()
        {
            using (var http = new HttpClient())
            {
                // 240 tries with 250 ms pauses gives the host about a minute, plus request time.
                for (int i = 0; i < 240; i++)
                {
                    // A host that has exited is reported with its exit code at once instead of
                    // waiting out the full loop.
                    if (host.HasExited) throw new InvalidOperationException("The host stopped with code " + host.ExitCode + ".");
                    try
                    {
                        if (http.GetAsync(BaseUrl + "login.htm").Result.StatusCode == HttpStatusCode.OK) return;
                    }
                    catch (AggregateException) { }
                    Thread.Sleep(250);
                }
            }
            throw new TimeoutException("The host did not answer on " + BaseUrl + ".");
        }

        void Edit(string file, Func<string, string> change)
        {
            string path = Path.Combine(dir, file);
            string before = File.ReadAllText(path), after = change(before);
            // An edit that changes nothing means the file no longer holds the expected text.
            Assert.NotEqual(before, after);
            File.WriteAllText(path, after);
        }

        static void Copy(string from, string to)
        {
            Directory.CreateDirectory(to);
            foreach (string f in Directory.GetFiles(from)) File.Copy(f, Path.Combine(to, Path.GetFileName(f)));
            // Recurses into subfolders; File.Copy never overwrites here because the target tree is
            // new.
            foreach (string d in Directory.GetDirectories(from)) Copy(d, Path.Combine(to, Path.GetFileName(d)));
        }

        static int FreePort()
        {
            var l = new TcpListener(IPAddress.Loopback, 0);
            l.Start();
            // Port 0 lets the OS pick a free port; the listener is stopped so the host can bind
            // that port.
            int port = ((IPEndPoint)l.LocalEndpoint).Port;
            l.Stop();
            return port;
        }

        public void Dispose()
        {
            // Kill on an already exited process throws InvalidOperationException, which is
            // ignored.
            try { if (!host.HasExited) { host.Kill(); host.WaitForExit(10000); } }
            catch (InvalidOperationException) { }
            // A copy that cannot be deleted, for example because a file is still open, is left in
            // place rather than failing the test run.
            try { Directory.Delete(dir, true); }
            catch (IOException) { }
        }
    }

    /// <summary>
    /// xUnit creates one WebSite for every test class in the "web" collection and disposes it after
    /// the last of them.
    /// </summary>
    [CollectionDefinition("web")]
    public sealed class WebCollection : ICollectionFixture<WebSite> { }
}
