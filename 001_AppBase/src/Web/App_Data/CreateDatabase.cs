// Creates the application's database when it is absent: the catalog of the connection string
// "connstr" in ../Web.config, with the tables of PlatFormV1.0.sql (batches end at GO lines).
// Run by ../start through Mono's C# shell: csharp -r:System.Data -r:System.Xml.Linq App_Data/CreateDatabase.cs
// (the folder of the site in the environment variable SITE).
using System.Data.SqlClient;
using System.IO;
using System.Text.RegularExpressions;
using System.Xml.Linq;

static class CreateDatabase
{
    public static void Run()
    {
        string site = Environment.GetEnvironmentVariable("SITE");
        string connstr = XDocument.Load(Path.Combine(site, "Web.config")).Descendants("add")
            .First(e => (string)e.Attribute("name") == "connstr").Attribute("connectionString").Value;
        var csb = new SqlConnectionStringBuilder(connstr) { Pooling = false };
        connstr = csb.ConnectionString;
        string catalog = csb.InitialCatalog;
        bool exists = true;
        try { using (var c = new SqlConnection(connstr)) c.Open(); }
        catch (SqlException) { exists = false; }
        if (!exists)
        {
            csb.InitialCatalog = "master";
            using (var c = new SqlConnection(csb.ConnectionString))
            {
                c.Open();
                new SqlCommand("CREATE DATABASE [" + catalog.Replace("]", "]]") + "]", c).ExecuteNonQuery();
            }
            using (var c = new SqlConnection(connstr))
            {
                c.Open();
                string script = File.ReadAllText(Path.Combine(site, "App_Data", "PlatFormV1.0.sql"));
                foreach (string batch in Regex.Split(script, @"^\s*GO\s*$", RegexOptions.Multiline | RegexOptions.IgnoreCase))
                    if (batch.Trim().Length > 0) new SqlCommand(batch, c).ExecuteNonQuery();
            }
            Console.WriteLine("Database " + catalog + " created.");
        }
    }
}
CreateDatabase.Run();
