// Stands in for Inter.Data.DbConfig of the Inter framework: the connection string of the
// application's database, read from the connection string "connstr" of the application's
// configuration (Web.config).
using System.Configuration;

namespace Inter.Data
{
    public sealed class DbConfig
    {
        static readonly object syncRoot = new object();
        static DbConfig instance;

        DbConfig(string connstr) { this.connstr = connstr; }

        public static DbConfig Instance
        {
            get
            {
                lock (syncRoot)
                {
                    if (instance == null)
                    {
                        ConnectionStringSettings cs = ConfigurationManager.ConnectionStrings["connstr"];
                        if (cs == null) throw new ConfigurationErrorsException("The connection string 'connstr' is missing from the configuration.");
                        instance = new DbConfig(cs.ConnectionString);
                    }
                    return instance;
                }
            }
        }

        public readonly string connstr;
    }
}
