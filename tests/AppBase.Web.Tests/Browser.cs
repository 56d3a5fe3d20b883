/*
 * Talks to the web site over HTTP for the tests. Browser wraps an HttpClient whose handler uses
 * the public CookieContainer and does not follow redirects, so a test sees each 302 and its
 * Location. Answer carries one response's status, Location header and body. Get, Post and Soap
 * build each URL from the site's BaseUrl plus a relative path and block on the task's Result.
 * SignedIn posts the login form and keeps the session cookies it gets for later calls.
 */
using System;
using System.Collections.Generic;
using System.Net;
using System.Net.Http;
using System.Text;
using System.Text.RegularExpressions;

namespace AppBase.Web.Tests
{
    /// <summary>Answer of one request: status, redirect target and text.</summary>
    public sealed class Answer
    {
        public HttpStatusCode Status;
        public string Location;
        public string Text;
    }

    /// <summary>A client of the site that keeps its cookies and does not follow redirects.</summary>
    public sealed class Browser : IDisposable
    {
        readonly WebSite site;
        readonly HttpClient http;
        /// <summary>
        /// Public so a test can read the session cookie, or put a copy into another Browser; the
        /// handler shares this same container.
        /// </summary>
        public readonly CookieContainer Cookies = new CookieContainer();

        public Browser(WebSite site)
        {
            this.site = site;
            // With AllowAutoRedirect false, the 302 answers reach the tests, which assert on their
            // status and Location.
            http = new HttpClient(new HttpClientHandler { CookieContainer = Cookies, AllowAutoRedirect = false });
        }

        /// <summary>A browser signed in through the login form; fails when the login is refused.</summary>
        public static Browser SignedIn(WebSite site, string account, string password)
        {
            var b = new Browser(site);
            Answer a = b.Post("Login.aspx", "exs", "true", "key", account, "pwd", password);
            // A login that succeeds answers 302 to galvanix/Content.aspx. Any other answer, such
            // as the 200 page of a wrong password, throws with its status and text.
            if (a.Status != HttpStatusCode.Found || !a.Location.EndsWith("/galvanix/Content.aspx"))
                throw new InvalidOperationException("Login of " + account + " refused: " + a.Status + " " + a.Text);
            return b;
        }

        public Answer Get(string path)
        {
            return Read(http.GetAsync(site.BaseUrl + path).Result);
        }

        /// <summary>A form post: names and values in turn.</summary>
        public Answer Post(string path, params string[] form)
        {
            var fields = new List<KeyValuePair<string, string>>();
            // form holds name and value pairs in turn; an odd count throws on the last name, which
            // has no value after it.
            for (int i = 0; i < form.Length; i += 2) fields.Add(new KeyValuePair<string, string>(form[i], form[i + 1]));
            return Read(http.PostAsync(site.BaseUrl + path, new FormUrlEncodedContent(fields)).Result);
        }

        /// <summary>A SOAP 1.1 call of a web method of the namespace http://tempuri.org/; the method's result.</summary>
        public string Soap(string path, string method, params string[] args)
        {
            var body = new StringBuilder();
            for (int i = 0; i < args.Length; i += 2)
                body.Append("<" + args[i] + ">" + WebUtility.HtmlEncode(args[i + 1]) + "</" + args[i] + ">");
            string envelope = "<?xml version=\"1.0\" encoding=\"utf-8\"?><soap:Envelope xmlns:soap=\"http://schemas.xmlsoap.org/soap/envelope/\"><soap:Body>"
                + "<" + method + " xmlns=\"http://tempuri.org/\">" + body + "</" + method + "></soap:Body></soap:Envelope>";
            var content = new StringContent(envelope, Encoding.UTF8, "text/xml");
            // SOAP 1.1 names the action in a quoted SOAPAction header, built here from the
            // namespace and the method name.
            content.Headers.Add("SOAPAction", "\"http://tempuri.org/" + method + "\"");
            Answer a = Read(http.PostAsync(site.BaseUrl + path, content).Result);
            // The result is the text of the element named after the method plus Result, matched
            // lazily. WriteDepartment, for example, yields the text of WriteDepartmentResult.
            Match m = Regex.Match(a.Text, "<" + method + "Result>(.*?)</" + method + "Result>");
            // A non-200 status or a missing result element throws with the whole answer.
            if (a.Status != HttpStatusCode.OK || !m.Success) throw new InvalidOperationException(method + ": " + a.Status + " " + a.Text);
            return m.Groups[1].Value;
        }

        static Answer Read(HttpResponseMessage r)
        {
            // Location is kept as the header gives it; tests compare it with BaseUrl plus a path.
            return new Answer
            {
                Status = r.StatusCode,
                Location = r.Headers.Location == null ? null : r.Headers.Location.ToString(),
                Text = r.Content.ReadAsStringAsync().Result,
            };
        }

        public void Dispose()
        {
            http.Dispose();
        }
    }
}
