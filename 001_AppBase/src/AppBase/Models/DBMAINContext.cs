using System;
using System.Data.Entity;
using System.Data.SqlClient;
using System.IO;
using System.Text.RegularExpressions;
using APPBASE.Properties;

namespace APPBASE.Models
{
    /// <summary>
    /// The program's SQL Server database, named by the settings DB01SERVER, DB01NAME, DB01USERID and
    /// DB01PASSWORD. Its tables and views are those of Database\DBSSP.sql, which creates them the
    /// first time the program finds the database absent; Entity Framework checks nothing against
    /// them.
    /// </summary>
    public class DBMAINContext : DbContext
    {
        private static bool isDatabaseChecked;

        static DBMAINContext()
        {
            Database.SetInitializer<DBMAINContext>(null);
        }

        public DBMAINContext() : base(getConnectionString())
        {
            if (!isDatabaseChecked)
            {
                createDatabase();
                isDatabaseChecked = true;
            }
        }

        public DbSet<Akun> Akuns { get; set; }
        public DbSet<Akun_info> Akun_infos { get; set; }
        public DbSet<Wp> Wps { get; set; }
        public DbSet<Wp_info> Wp_infos { get; set; }
        public DbSet<Ssp> Ssps { get; set; }
        public DbSet<Ssp_info> Ssp_infos { get; set; }
        public DbSet<Cfg> Cfgs { get; set; }
        public DbSet<Cfg_info> Cfg_infos { get; set; }
        public DbSet<Department> Departments { get; set; }
        public DbSet<Role_info> Role_infos { get; set; }

        public static string getConnectionString()
        {
            SqlConnectionStringBuilder loCS = new SqlConnectionStringBuilder();
            loCS.DataSource = Settings.Default.DB01SERVER;
            loCS.InitialCatalog = Settings.Default.DB01NAME;
            loCS.UserID = Settings.Default.DB01USERID;
            loCS.Password = Settings.Default.DB01PASSWORD;
            return loCS.ConnectionString;
        }

        /// <summary>
        /// When the database cannot be opened, creates it and runs Database\DBSSP.sql (batches
        /// split on GO lines) in it.
        /// </summary>
        private static void createDatabase()
        {
            SqlConnectionStringBuilder loCS = new SqlConnectionStringBuilder(getConnectionString());
            // No retry and no pool: a database found absent is created and opened at once.
            loCS.ConnectRetryCount = 0;
            loCS.Pooling = false;
            try
            {
                using (SqlConnection loCN = new SqlConnection(loCS.ConnectionString))
                    loCN.Open();
                return;
            }
            catch (SqlException)
            {
            }
            string lsName = loCS.InitialCatalog;
            loCS.Remove("Initial Catalog");
            using (SqlConnection loCN = new SqlConnection(loCS.ConnectionString))
            {
                loCN.Open();
                new SqlCommand("CREATE DATABASE [" + lsName + "]", loCN).ExecuteNonQuery();
            }
            loCS.InitialCatalog = lsName;
            string lsScript = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Database", "DBSSP.sql"));
            using (SqlConnection loCN = new SqlConnection(loCS.ConnectionString))
            {
                loCN.Open();
                foreach (string lsBatch in Regex.Split(lsScript, @"^\s*GO\s*$", RegexOptions.Multiline | RegexOptions.IgnoreCase))
                {
                    if (lsBatch.Trim() != "")
                        new SqlCommand(lsBatch, loCN).ExecuteNonQuery();
                }
            }
        }
    }
}
