using System.Text.RegularExpressions;
using Xunit;

namespace AppBase.Web.Tests
{
    /// <summary>
    /// The site on the database its pages name, PlatFormV1.0: ClassCreate lists the tables of that catalog.
    /// </summary>
    public sealed class PlatFormSite : WebSite
    {
        public PlatFormSite() : base("PlatFormV1.0")
        {
        }
    }

    [CollectionDefinition("web PlatFormV1.0")]
    public sealed class PlatFormCollection : ICollectionFixture<PlatFormSite> { }

    [Collection("web PlatFormV1.0")]
    public class ClassCreateTests
    {
        readonly WebSite site;

        public ClassCreateTests(PlatFormSite site)
        {
            this.site = site;
        }

        /// <summary>
        /// The page that turns a table into a model class offers the tables of the site's database,
        /// each once.
        /// </summary>
        [Fact]
        public void ClassCreateListsTheTablesOfTheSiteDatabase()
        {
            using (var admin = Browser.SignedIn(site, "admin", "admin"))
            {
                string page = admin.Get("galvanix/ClassCreate.aspx").Text;
                Assert.Single(Regex.Matches(page, "<option value=\"Member\">Member</option>", RegexOptions.IgnoreCase));
                Assert.Single(Regex.Matches(page, "<option value=\"Department\">Department</option>", RegexOptions.IgnoreCase));
            }
        }
    }
}
