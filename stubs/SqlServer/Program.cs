// Stands in for SQL Server: the server program. It listens on 127.0.0.1 on the port of its
// setting (SqlServer.exe.config "Port", or SQLSERVER_PORT) and serves each SqlClient connection
// with a session that hands the work on to MariaDB.
using System;
using System.Configuration;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using MySqlConnector;

namespace SqlServerStandIn
{
    /// <summary>
    /// Reads each setting from an environment variable, then appSettings, then a fixed default;
    /// Main returns 1 unless MariaDB answers (a refused login counts as an answer), then serves
    /// each connection on the loopback address on its own background thread.
    /// </summary>
    sealed class Settings
    {
        public int Port;
        public string MariaDbHost;
        public int MariaDbPort;
        public string DumpProgram;
        public bool Trace;
        public string ServerName = Environment.MachineName;

        static string Get(string env, string key, string fallback)
        {
            string v = Environment.GetEnvironmentVariable(env);
            if (string.IsNullOrEmpty(v)) v = ConfigurationManager.AppSettings[key];
            return string.IsNullOrEmpty(v) ? fallback : v;
        }

        public static Settings Load()
        {
            return new Settings
            {
                Port = int.Parse(Get("SQLSERVER_PORT", "Port", "1433")),
                MariaDbHost = Get("MARIADB_HOST", "MariaDbHost", "127.0.0.1"),
                MariaDbPort = int.Parse(Get("MARIADB_PORT", "MariaDbPort", "3307")),
                DumpProgram = Get("MARIADB_DUMP", "MariaDbDump", "mariadb-dump"),
                Trace = Get("SQLSERVER_TRACE", "Trace", "0") == "1",
            };
        }
    }

    static class Program
    {
        static int Main()
        {
            var settings = Settings.Load();
            try
            {
                // MariaDB must be there before SqlClient connects; any login answer will do
                using (var c = new MySqlConnection("Server=" + settings.MariaDbHost + ";Port=" + settings.MariaDbPort + ";User ID=nobody;SslMode=None;Pooling=false"))
                {
                    try { c.Open(); }
                    catch (MySqlException e) when (e.ErrorCode == MySqlErrorCode.AccessDenied) { }
                }
            }
            catch (Exception e)
            {
                Console.Error.WriteLine("MariaDB is not reachable on " + settings.MariaDbHost + ":" + settings.MariaDbPort + ": " + e.Message);
                return 1;
            }
            var listener = new TcpListener(IPAddress.Loopback, settings.Port);
            listener.Start();
            Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:" + settings.Port + ", MariaDB on " + settings.MariaDbHost + ":" + settings.MariaDbPort);
            while (true)
            {
                var client = listener.AcceptTcpClient();
                var session = new Session(client, settings);
                new Thread(session.Run) { IsBackground = true }.Start();
            }
        }
    }
}
