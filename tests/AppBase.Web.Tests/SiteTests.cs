/*
 * Exercises the web site end to end through Browser. It covers signing on and off, departments,
 * members, roles, feedback, the SOAP import service, and a handler written into the site's folder.
 * Most tests sign in as admin, create records under names made unique by Unique, and then find
 * their ids again by matching the list pages' HTML with regular expressions. A few checks go to
 * the database directly through site.Open, either to add group rows or to count rows that a
 * refused post must not have written. The tests share one WebSite, so department names, accounts,
 * roles and titles get fresh suffixes.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Security.Cryptography;
using System.Text;
using System.Text.RegularExpressions;
using Xunit;

namespace AppBase.Web.Tests
{
    [Collection("web")]
    public class SiteTests
    {
        readonly WebSite site;

        public SiteTests(WebSite site)
        {
            this.site = site;
        }

        static string Unique(string prefix)
        {
            // Six hex digits of a GUID follow the prefix; for example, "dm" gives something like
            // dm1a2b3c.
            return prefix + Guid.NewGuid().ToString("N").Substring(0, 6);
        }

        static int DepartmentId(Browser admin, int parent, string name)
        {
            // Takes the id from the first cell of a row in parent's child list whose second cell
            // is name, with or without a link around it. Regex.Escape makes regex characters in
            // name match literally. It returns 0 when no row matches, which the tests use to show
            // a department is gone.
            Match m = Regex.Match(admin.Get("galvanix/Department.aspx?dpid=" + parent).Text, "<tr><td>(\\d+)</td><td>(?:<a [^>]*>)?" + Regex.Escape(name) + "<");
            return m.Success ? int.Parse(m.Groups[1].Value) : 0;
        }

        static int AddDepartment(Browser admin, int parent, string name)
        {
            // Id is posted as 0 for a new department, with the fields named as in the edit form.
            // The page's success text is checked before the id is looked up.
            Answer a = admin.Post("galvanix/Department.aspx?dpid=" + parent, "act", "true", "Id", "0", "Name", name, "Description", name, "ParentId", parent.ToString(), "loginpage", "login.htm");
            Assert.Contains("保存成功", a.Text);
            int id = DepartmentId(admin, parent, name);
            // An id of 0 would mean the saved department is not listed under parent.
            Assert.True(id > 0);
            return id;
        }

        static int MemberId(Browser admin, int dept, string account)
        {
            // Works like DepartmentId, but the account cell must match exactly up to its closing
            // </td>.
            Match m = Regex.Match(admin.Get("galvanix/Member.aspx?dpid=" + dept).Text, "<tr><td>(\\d+)</td><td>" + Regex.Escape(account) + "</td>");
            return m.Success ? int.Parse(m.Groups[1].Value) : 0;
        }

        static int AddMember(Browser admin, int dept, string account, string password, string menu = "")
        {
            // menu goes into MgmtMenu and defaults to empty.
            // DepartmentNameWithMarkupCharacterShowsAsTyped passes "1" so its member can open
            // Department.aspx.
            Answer a = admin.Post("galvanix/Member.aspx?dpid=" + dept, "act", "true", "Id", "0", "Account", account, "PassKey", password,
                "Name", "测试员", "Email", account + "@example.com", "Mobile", "13800000000", "Department", dept.ToString(), "Rolse", "0", "MgmtMenu", menu);
            Assert.Contains("保存成功", a.Text);
            int id = MemberId(admin, dept, account);
            Assert.True(id > 0);
            return id;
        }

        /// <summary>The fields of the page's form as a browser posts it untouched: each input's value, each select's selected option (else its first).</summary>
        static string[] FormAsShown(string page)
        {
            var fields = new List<string>();
            // Only the first form of the page is read. Singleline lets .*? cross line breaks, and
            // the lazy match stops at the first </form>.
            string form = Regex.Match(page, "<form .*?</form>", RegexOptions.Singleline).Value;
            // Each match is either an input, in groups 1 and 2, or a select, in groups 3 and 4.
            // Only hidden and text inputs whose type, name and value attributes come in exactly
            // this order are picked up.
            foreach (Match m in Regex.Matches(form, "<input type=\"(?:hidden|text)\" name=\"(\\w+)\" value=\"([^\"]*)\"|<select name=\"(\\w+)\">(.*?)</select>", RegexOptions.Singleline))
            {
                // For a select, the option marked selected wins, else the first option. For an
                // input, o is matched against an empty group and then not used.
                Match o = Regex.Match(m.Groups[4].Value, "<option value=\"([^\"]*)\" selected");
                if (!o.Success) o = Regex.Match(m.Groups[4].Value, "<option value=\"([^\"]*)\"");
                fields.Add(m.Groups[1].Success ? m.Groups[1].Value : m.Groups[3].Value);
                // Values are HTML-decoded, so &lt; in the page is posted back as <, as a browser
                // would post it.
                fields.Add(WebUtility.HtmlDecode(m.Groups[1].Success ? m.Groups[2].Value : o.Groups[1].Value));
            }
            return fields.ToArray();
        }

        static string Md5(string s)
        {
            // Lower-case hex of the MD5 of the UTF-8 bytes, without dashes. The import is given a
            // password in this form, and the member then signs in with the plain text.
            using (var md5 = MD5.Create())
                return BitConverter.ToString(md5.ComputeHash(Encoding.UTF8.GetBytes(s))).Replace("-", "").ToLowerInvariant();
        }

        [Fact]
        public void SignOnModuleSendsUnauthenticatedRequestsToTheLoginPage()
        {
            using (var b = new Browser(site))
            {
                // Both a page and an ajax handler must answer 302 to login.htm when the browser
                // holds no sign-on cookie.
                foreach (string path in new[] { "galvanix/Department.aspx", "galvanix/ajax/DeptMember.ashx?deptid=1" })
                {
                    Answer a = b.Get(path);
                    Assert.Equal(HttpStatusCode.Found, a.Status);
                    Assert.Equal(site.BaseUrl + "login.htm", a.Location);
                }
                // The login page itself must stay reachable without signing in.
                Assert.Equal(HttpStatusCode.OK, b.Get("login.htm").Status);
            }
        }

        [Fact]
        public void LoginSignsInWithTheRightPasswordOnly()
        {
            using (var b = new Browser(site))
            {
                // A wrong password answers 200 with the error text and no redirect. The browser
                // stays signed out, so Content.aspx still redirects.
                Answer wrong = b.Post("Login.aspx", "exs", "true", "key", "admin", "pwd", "wrong");
                Assert.Equal(HttpStatusCode.OK, wrong.Status);
                Assert.Contains("账户名或身份错误", wrong.Text);
                Assert.Equal(HttpStatusCode.Found, b.Get("galvanix/Content.aspx").Status);

                Answer right = b.Post("Login.aspx", "exs", "true", "key", "admin", "pwd", "admin");
                Assert.Equal(HttpStatusCode.Found, right.Status);
                Assert.Equal(site.BaseUrl + "galvanix/Content.aspx", right.Location);
                Answer content = b.Get("galvanix/Content.aspx");
                Assert.Equal(HttpStatusCode.OK, content.Status);
                // The signed-in member's display name appears in the element with id member.
                Assert.Contains("<b id=\"member\">管理员</b>", content.Text);
            }
        }

        [Fact]
        public void LogoutRevokesTheCertificateOfTheCookie()
        {
            using (var b = Browser.SignedIn(site, "admin", "admin"))
            using (var replay = new Browser(site))
            {
                Cookie signon = b.Cookies.GetCookies(new Uri(site.BaseUrl))["sysmgmt"];
                replay.Cookies.Add(new Cookie(signon.Name, signon.Value, "/", "127.0.0.1"));
                Assert.Equal(HttpStatusCode.OK, replay.Get("galvanix/Content.aspx").Status);

                // After logout, both browsers are redirected again, so the session ends on the
                // server and not only in the browser that logged out.
                Assert.Equal(HttpStatusCode.OK, b.Get("galvanix/Logout.aspx").Status);
                Assert.Equal(HttpStatusCode.Found, b.Get("galvanix/Content.aspx").Status);
                Assert.Equal(HttpStatusCode.Found, replay.Get("galvanix/Content.aspx").Status);
            }
        }

        [Fact]
        public void DepartmentIsListedByTheHandlersAndDeletedOnceEmpty()
        {
            using (var admin = Browser.SignedIn(site, "admin", "admin"))
            {
                string name = Unique("部门");
                int dept = AddDepartment(admin, 0, name);
                string account = Unique("dm");
                int member = AddMember(admin, dept, account, "pw1");

                // DeptMember.ashx lists the department's members as JSON objects that start with
                // id and name.
                Assert.Contains("{\"id\":" + member + ",\"name\":\"测试员\"", admin.Get("galvanix/ajax/DeptMember.ashx?deptid=" + dept).Text);

                int group;
                using (var c = site.Open())
                {
                    // The group and its link to the department are written straight into the
                    // database. SCOPE_IDENTITY returns the new group's id as a decimal, which
                    // ExecuteScalar reads and Convert.ToInt32 turns into an int.
                    var cmd = new System.Data.SqlClient.SqlCommand("INSERT INTO [DepartmentGroup] ([Mid], [Name]) VALUES (1, @n); SELECT SCOPE_IDENTITY()", c);
                    cmd.Parameters.AddWithValue("@n", "常用");
                    group = Convert.ToInt32(cmd.ExecuteScalar());
                    cmd = new System.Data.SqlClient.SqlCommand("INSERT INTO [DeparttmentGroupToDept] ([Mid], [Gid], [Name], [DeptId]) VALUES (1, @g, @n, @d)", c);
                    cmd.Parameters.AddWithValue("@g", group);
                    cmd.Parameters.AddWithValue("@n", name);
                    cmd.Parameters.AddWithValue("@d", dept);
                    cmd.ExecuteNonQuery();
                }
                // GroupDepment.ashx answers the group's departments as a JSON array of v (the id)
                // and t (the name); exactly this one entry is expected.
                Assert.Equal("[{\"v\":" + dept + ",\"t\":\"" + name + "\"}]", admin.Get("galvanix/ajax/GroupDepment.ashx?gid=" + group).Text);

                // A department with members or sub-departments stays.
                int child = AddDepartment(admin, dept, Unique("科室"));
                // Deleting by delid is a GET request. While the department still has a member and
                // a sub-department, it must remain listed at the top level.
                admin.Get("galvanix/Department.aspx?delid=" + dept);
                Assert.Equal(dept, DepartmentId(admin, 0, name));
                // The member is removed through memberid; the sub-department still keeps the
                // department from being deleted.
                Assert.Contains("删除成功", admin.Get("galvanix/Member.aspx?memberid=" + member + "&dpid=" + dept).Text);
                admin.Get("galvanix/Department.aspx?delid=" + dept);
                Assert.Equal(dept, DepartmentId(admin, 0, name));

                // Child first, then parent. Once empty, the department is deleted, DepartmentId
                // returns 0 and DeptMember.ashx returns an empty array.
                admin.Get("galvanix/Department.aspx?delid=" + child);
                admin.Get("galvanix/Department.aspx?delid=" + dept);
                Assert.Equal(0, DepartmentId(admin, 0, name));
                Assert.Equal("[]", admin.Get("galvanix/ajax/DeptMember.ashx?deptid=" + dept).Text);
            }
        }

        [Fact]
        public void MemberAddedHasItsAccountTakenAndSignsInWithItsPassword()
        {
            using (var admin = Browser.SignedIn(site, "admin", "admin"))
            {
                int dept = AddDepartment(admin, 0, Unique("部门"));
                string account = Unique("mb");
                // accountcheck.ashx answers v true when the account is taken, false when it is
                // free.
                Assert.Equal("{\"v\":false}", admin.Get("galvanix/ajax/accountcheck.ashx?acc=" + account).Text);
                int id = AddMember(admin, dept, account, "s3cret");
                Assert.Equal("{\"v\":true}", admin.Get("galvanix/ajax/accountcheck.ashx?acc=" + account).Text);
                // The account administrator is reported as taken too.
                Assert.Equal("{\"v\":true}", admin.Get("galvanix/ajax/accountcheck.ashx?acc=administrator").Text);

                // The same account is not added twice.
                admin.Post("galvanix/Member.aspx?dpid=" + dept, "act", "true", "Id", "0", "Account", account, "PassKey", "other", "Department", dept.ToString());
                // The second post with the same account must not add a row, so the account still
                // fills exactly one cell.
                Assert.Single(Regex.Matches(admin.Get("galvanix/Member.aspx?dpid=" + dept).Text, "<td>" + account + "</td>"));

                using (var m = Browser.SignedIn(site, account, "s3cret"))
                    Assert.Contains("<b id=\"member\">测试员</b>", m.Get("galvanix/Content.aspx").Text);
            }
        }

        [Fact]
        public void RoleGivesItsMembersItsMenus()
        {
            using (var admin = Browser.SignedIn(site, "admin", "admin"))
            {
                int dept = AddDepartment(admin, 0, Unique("部门"));
                string account = Unique("rm");
                int member = AddMember(admin, dept, account, "pw2");
                using (var m = Browser.SignedIn(site, account, "pw2"))
                {
                    // With no menus, the signed-in member is sent to err.htm rather than to the
                    // login page.
                    Answer refused = m.Get("galvanix/Department.aspx");
                    Assert.Equal(HttpStatusCode.Found, refused.Status);
                    Assert.Equal(site.BaseUrl + "err.htm", refused.Location);

                    // Menu 1 is the department management (BMGL in config/validate.config).
                    string role = Unique("科长");
                    Assert.Contains("保存成功", admin.Post("galvanix/Roles.aspx", "act", "true", "Id", "0", "Name", role, "Description", "科室负责人", "Menu", "1").Text);
                    // The role's id is read from the role list by its unique name.
                    Match r = Regex.Match(admin.Get("galvanix/Roles.aspx").Text, "<tr><td>(\\d+)</td><td>" + role + "</td>");
                    Assert.True(r.Success);
                    // actrolse posts the member's id against the role's id, giving the member that
                    // role.
                    Assert.Contains("保存成功", admin.Post("galvanix/Roles.aspx", "actrolse", "true", "rolseid", r.Groups[1].Value, "Uid", member.ToString()).Text);

                    // With rolse in the query, the handler adds mobile and the role name to each
                    // member's entry.
                    Assert.Contains("{\"id\":" + member + ",\"name\":\"测试员\",\"mobile\":true,\"rolse\":\"" + role + "\"}",
                        admin.Get("galvanix/ajax/DeptMember.ashx?deptid=" + dept + "&rolse=" + r.Groups[1].Value).Text);
                    // The same signed-in browser now gets the page without signing in again.
                    Assert.Equal(HttpStatusCode.OK, m.Get("galvanix/Department.aspx").Status);
                }
            }
        }

        [Fact]
        public void FeedBackIsWrittenAndRepliedTo()
        {
            using (var admin = Browser.SignedIn(site, "admin", "admin"))
            {
                string title = Unique("故障");
                Assert.Contains("保存成功", admin.Post("galvanix/FeedBack.aspx", "act", "true", "title", title, "content", "打印机无法使用").Text);
                // The feedback id is the 36-character GUID in the list's link. The back cell shows
                // 0 before any reply.
                Match f = Regex.Match(admin.Get("galvanix/FeedBack.aspx").Text, "fid=([0-9a-f-]{36})\">[0-9a-f-]{36}</a></td><td>" + title + "</td><td class=\"back\">0<");
                Assert.True(f.Success);
                string fid = f.Groups[1].Value;

                // WriteBack.asmx is posted as a plain form with fid and cot, and answers JSON.
                Assert.Equal("{\"v\":true}", admin.Post("galvanix/ajax/WriteBack.asmx", "fid", fid, "cot", "已派人维修").Text);
                // After the reply, the back cell counts 1.
                Assert.Contains(title + "</td><td class=\"back\">1<", admin.Get("galvanix/FeedBack.aspx").Text);
                // c matches the reply count of 1, and d is the admin's display name shown on
                // Content.aspx.
                Assert.Equal("{\"a\":\"" + title + "\",\"b\":\"打印机无法使用\",\"c\":1,\"d\":\"管理员\",\"e\":0,\"f\":\"无效部门\"}",
                    admin.Get("galvanix/ajax/FeedBack.ashx?fid=" + fid).Text);
                Assert.Contains(title + "</td><td></td><td>已回复", admin.Get("galvanix/WriteBack.aspx?deptid=0&key=" + title).Text);
            }
        }

        /// <summary>A member without the feedback menu who posts the feedback form is refused and nothing is written.</summary>
        [Fact]
        public void FeedBackPostedWithoutItsMenuIsNotWritten()
        {
            using (var admin = Browser.SignedIn(site, "admin", "admin"))
            {
                string account = Unique("fb"), title = Unique("无权");
                AddMember(admin, AddDepartment(admin, 0, Unique("部门")), account, "pw5");
                using (var m = Browser.SignedIn(site, account, "pw5"))
                    Assert.Equal(site.BaseUrl + "err.htm", m.Post("galvanix/FeedBack.aspx", "act", "true", "title", title, "content", "打印机无法使用").Location);
                using (var c = site.Open())
                {
                    var cmd = new System.Data.SqlClient.SqlCommand("SELECT COUNT(*) FROM [FeedBack] WHERE [Title] = @t", c);
                    cmd.Parameters.AddWithValue("@t", title);
                    Assert.Equal(0, Convert.ToInt32(cmd.ExecuteScalar()));
                }
            }
        }

        [Fact]
        public void LoadOaDataImportsADepartmentAndAMemberWhoSignsIn()
        {
            using (var oa = new Browser(site))
            using (var admin = Browser.SignedIn(site, "admin", "admin"))
            {
                string top = Unique("局"), office = Unique("办公室"), src = Unique("OA-");
                // The second department gives the first one's id as its source, so it is created
                // under it. DepartmentId then finds each one under its parent.
                Assert.Equal("true", oa.Soap("service/LoadOaData.asmx", "WriteDepartment", "nm", top, "id", src + "-1", "source", src + "-0"));
                Assert.Equal("true", oa.Soap("service/LoadOaData.asmx", "WriteDepartment", "nm", office, "id", src + "-2", "source", src + "-1"));
                int topId = DepartmentId(admin, 0, top), officeId = DepartmentId(admin, topId, office);
                Assert.True(topId > 0 && officeId > 0);

                string account = Unique("oa");
                // passkey is sent as the MD5 hex of the password, and deptsource is the office's
                // id, which places the member in the office.
                string[] member = { "account", account, "passkey", Md5("oapw"), "name", "王五", "email", "w@example.com", "mobile", "13900000000",
                    "deptsource", src + "-2", "remark", "", "isXXTUSER", "0", "usersource", src + "-u", "duty", "科员" };
                Assert.Equal("true", oa.Soap("service/LoadOaData.asmx", "WriteMember", member));
                // Writing the same member again answers false.
                Assert.Equal("false", oa.Soap("service/LoadOaData.asmx", "WriteMember", member));

                Assert.Contains("\"name\":\"王五\"", admin.Get("galvanix/ajax/DeptMember.ashx?deptid=" + officeId).Text);
                // The member signs in with the plain password whose MD5 was imported.
                using (var m = Browser.SignedIn(site, account, "oapw"))
                    Assert.Contains("<b id=\"member\">王五</b>", m.Get("galvanix/Content.aspx").Text);
            }
        }

        /// <summary>
        /// A sub-department's edit form saved as the page shows it keeps the department under its parent:
        /// the option lists still show it one level down.
        /// </summary>
        [Fact]
        public void SubDepartmentSavedAsItsFormShowsKeepsItsLevel()
        {
            using (var admin = Browser.SignedIn(site, "admin", "admin"))
            {
                int top = AddDepartment(admin, 0, Unique("财务部"));
                string name = Unique("会计组");
                int child = AddDepartment(admin, top, name);
                // The child's edit page is loaded with its parent as dpid, and its form is posted
                // back field by field as FormAsShown reads it.
                string page = admin.Get("galvanix/Department.aspx?id=" + child + "&dpid=" + top).Text;
                Assert.Contains("保存成功", admin.Post("galvanix/Department.aspx?dpid=" + top, FormAsShown(page)).Text);
                // ├─ marks a department one level below the top in the option list.
                Assert.Contains("<option value=\"" + child + "\">├─" + name + "</option>", admin.Get("galvanix/Department.aspx").Text);
            }
        }

        /// <summary>
        /// A department's name with a markup character, as the OA import writes it, shows as typed in the
        /// department lists, the paths and its member's welcome line.
        /// </summary>
        [Fact]
        public void DepartmentNameWithMarkupCharacterShowsAsTyped()
        {
            using (var oa = new Browser(site))
            using (var admin = Browser.SignedIn(site, "admin", "admin"))
            {
                // shown is the name as it appears in the HTML, with < written &lt;. For example,
                // 研发<B组1a2b3c shows as 研发&lt;B组1a2b3c.
                string name = Unique("研发<B组"), shown = name.Replace("<", "&lt;");
                Assert.Equal("true", oa.Soap("service/LoadOaData.asmx", "WriteDepartment", "nm", name, "id", Unique("OA-"), "source", Unique("OA-")));
                // The list page is matched on the escaped form of the name.
                int dept = DepartmentId(admin, 0, shown);
                Assert.True(dept > 0);
                Assert.Contains("<option value=\"" + dept + "\">" + shown + "</option>", admin.Get("galvanix/Department.aspx").Text);
                Assert.Contains("dpid=" + dept + "\">" + shown + "</a>", admin.Get("galvanix/Department.aspx?dpid=" + dept).Text);
                Assert.Contains("dpid=" + dept + "\">" + shown + "</a>", admin.Get("galvanix/Member.aspx?dpid=" + dept).Text);

                string account = Unique("dn");
                // Menu 1 lets this member open Department.aspx.
                AddMember(admin, dept, account, "pw4", "1");
                using (var m = Browser.SignedIn(site, account, "pw4"))
                {
                    Assert.Contains("<option value=\"" + dept + "\">" + shown + "</option>", m.Get("galvanix/Department.aspx").Text);
                    // The welcome line on Content.aspx shows the department name between a
                    // full-width comma and a full-width closing parenthesis.
                    Assert.Contains("，" + shown + "）", m.Get("galvanix/Content.aspx").Text);
                }
            }
        }

        /// <summary>
        /// A department's members shown with all its sub-departments' (a handler of the site's own pages
        /// reads DepartMentMembersPageData), and those of the sub-departments at depth 3: a department
        /// elsewhere adds none.
        /// </summary>
        [Fact]
        public void MembersOfAllSubDepartments()
        {
            // The handler is written into the site's ajax folder, so the site compiles it on the
            // first request and runs DepartMentMembersPageData inside its own process. Its answer
            // is the member ids of the first call, a bar, then the ids of the second.
            File.WriteAllText(Path.Combine(site.dir, "galvanix", "ajax", "AllMembers.ashx"), "<%@ WebHandler Language=\"C#\" Class=\"AllMembers\" %>\n" +
                "public class AllMembers : System.Web.IHttpHandler { public bool IsReusable { get { return false; } }\n" +
                "  public void ProcessRequest(System.Web.HttpContext c) { int d = int.Parse(c.Request[\"d\"]);\n" +
                "    foreach (var m in new AppBase.DataPage.DepartMentMembersPageData(d, 0, 1, 0, 0, true).list) c.Response.Write(m.Id + \",\");\n" +
                "    c.Response.Write(\"|\");\n" +
                "    foreach (var m in new AppBase.DataPage.DepartMentMembersPageData(d, 0, 1, 0, 0, 3).list) c.Response.Write(m.Id + \",\"); } }");
            using (var admin = Browser.SignedIn(site, "admin", "admin"))
            {
                // Three departments are nested a, b, c, each with one member. A fourth top-level
                // department also gets a member, who must appear in neither list.
                int a = AddDepartment(admin, 0, Unique("局")), b = AddDepartment(admin, a, Unique("处")), c = AddDepartment(admin, b, Unique("科"));
                int[] mine = { AddMember(admin, a, Unique("ma"), "pw6"), AddMember(admin, b, Unique("mb"), "pw6"), AddMember(admin, c, Unique("mc"), "pw6"),
                    AddMember(admin, AddDepartment(admin, 0, Unique("局")), Unique("mx"), "pw6") };
                string[] lists = admin.Get("galvanix/ajax/AllMembers.ashx?d=" + a).Text.Split('|');
                // Only this test's members are kept, since other tests add members to the same
                // site. With true, the members of a, b and c are expected, in that order.
                Assert.Equal(new[] { mine[0], mine[1], mine[2] }, lists[0].Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries).Select(int.Parse).Where(mine.Contains));
                // With 3, only the member of c, the department at depth 3, is expected.
                Assert.Equal(new[] { mine[2] }, lists[1].Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries).Select(int.Parse).Where(mine.Contains));
            }
        }

        /// <summary>
        /// An account typed with characters the login strips is saved as the login looks it up, and signs in.
        /// </summary>
        [Fact]
        public void MemberAccountTypedWithSpacesSignsInAsTyped()
        {
            using (var admin = Browser.SignedIn(site, "admin", "admin"))
            {
                int dept = AddDepartment(admin, 0, Unique("部门"));
                // Unique gives something like "wang wu!1a2b3c", with a space and a mark. The same
                // text as typed is then used to sign in.
                string account = Unique("wang wu!");
                // Posted without Email and Mobile.
                Assert.Contains("保存成功", admin.Post("galvanix/Member.aspx?dpid=" + dept, "act", "true", "Id", "0", "Account", account, "PassKey", "pw3",
                    "Name", "王五", "Department", dept.ToString(), "Rolse", "0", "MgmtMenu", "").Text);
                using (var m = Browser.SignedIn(site, account, "pw3"))
                    Assert.Contains("<b id=\"member\">王五</b>", m.Get("galvanix/Content.aspx").Text);
            }
        }
    }
}
