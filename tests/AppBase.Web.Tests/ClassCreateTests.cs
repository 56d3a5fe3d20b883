using System;
using System.IO;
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

        /// <summary>
        /// The class made from a table is saved as TableInfo.cs in the folder typed on the page, inside the site's folder.
        /// </summary>
        [Fact]
        public void ClassCreateSavesTheClassInTheFolderTyped()
        {
            string folder = "classcreate-" + Guid.NewGuid().ToString("N");
            using (var admin = Browser.SignedIn(site, "admin", "admin"))
            {
                string page = admin.Post("galvanix/ClassCreate.aspx", "act", "true", "nms", "AppBase.Model", "tabnm", "Member", "path", folder + "/Model").Text;
                string file = Regex.Match(page, "路径：(.*?)　").Groups[1].Value;
                Assert.EndsWith(Path.Combine(folder, "Model", "MemberInfo.cs"), file);
                Assert.Contains("public class MemberInfo", File.ReadAllText(file));
            }
        }

        /// <summary>A folder typed outside the site's folder is not written.</summary>
        [Fact]
        public void ClassCreateWritesNothingOutsideTheSiteFolder()
        {
            string folder = Path.Combine(Path.GetTempPath(), "classcreate-" + Guid.NewGuid().ToString("N"));
            using (var admin = Browser.SignedIn(site, "admin", "admin"))
                Assert.Contains("文件没有保存", admin.Post("galvanix/ClassCreate.aspx", "act", "true", "nms", "AppBase.Model", "tabnm", "Member", "path", folder).Text);
            Assert.False(Directory.Exists(folder));
        }
    }
}
