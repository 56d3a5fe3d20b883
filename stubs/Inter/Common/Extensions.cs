// Stands in for Inter.Common.Extensions of the Inter framework: reading typed values from the
// query string (Get*) and the posted form (Post*), and filters for text taken from a request.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using System.Web;

namespace Inter.Common.Extensions
{
    public static class RequestExtensions
    {
        public static string GetString(this HttpRequest request, string name, string def = "") { return request.QueryString[name] ?? def; }

        public static int GetInt(this HttpRequest request, string name) { return GetInt(request, name, 0); }

        public static int GetInt(this HttpRequest request, string name, int def) { return ToInt(request.QueryString[name], def); }

        public static bool GetBoolean(this HttpRequest request, string name) { return GetBoolean(request, name, false); }

        public static bool GetBoolean(this HttpRequest request, string name, bool def) { return ToBoolean(request.QueryString[name], def); }

        public static Guid GetGuid(this HttpRequest request, string name) { return ToGuid(request.QueryString[name], Guid.Empty); }

        public static string PostString(this HttpRequest request, string name) { return PostString(request, name, string.Empty); }

        public static string PostString(this HttpRequest request, string name, string def) { return request.Form[name] ?? def; }

        public static int PostInt(this HttpRequest request, string name) { return PostInt(request, name, 0); }

        public static int PostInt(this HttpRequest request, string name, int def) { return ToInt(request.Form[name], def); }

        public static bool PostBoolean(this HttpRequest request, string name) { return PostBoolean(request, name, false); }

        public static bool PostBoolean(this HttpRequest request, string name, bool def) { return ToBoolean(request.Form[name], def); }

        public static Guid PostGuid(this HttpRequest request, string name) { return PostGuid(request, name, Guid.Empty); }

        public static Guid PostGuid(this HttpRequest request, string name, Guid def) { return ToGuid(request.Form[name], def); }

        public static byte PostByte(this HttpRequest request, string name)
        {
            byte b;
            return byte.TryParse(request.Form[name], out b) ? b : (byte)0;
        }

        /// <summary>The numbers posted under a name (several fields or one list separated by commas).</summary>
        public static IEnumerable<int> PostIntEnum(this HttpRequest request, string name)
        {
            string v = request.Form[name];
            if (string.IsNullOrEmpty(v)) return Enumerable.Empty<int>();
            var list = new List<int>();
            foreach (string s in v.Split(','))
            {
                int i;
                if (int.TryParse(s.Trim(), out i)) list.Add(i);
            }
            return list;
        }

        static int ToInt(string s, int def)
        {
            int i;
            return int.TryParse(s, out i) ? i : def;
        }

        static bool ToBoolean(string s, bool def)
        {
            if (string.IsNullOrEmpty(s)) return def;
            s = s.Trim();
            if (s == "1" || s.Equals("true", StringComparison.OrdinalIgnoreCase) || s.Equals("on", StringComparison.OrdinalIgnoreCase)) return true;
            if (s == "0" || s.Equals("false", StringComparison.OrdinalIgnoreCase) || s.Equals("off", StringComparison.OrdinalIgnoreCase)) return false;
            return def;
        }

        static Guid ToGuid(string s, Guid def)
        {
            Guid g;
            return Guid.TryParse(s, out g) ? g : def;
        }
    }

    public static class StringExtensions
    {
        /// <summary>Text with what the pattern matches replaced, cut to maxLength characters.</summary>
        public static string Filter(this string s, string pattern, string replacement, int maxLength)
        {
            return Cut(Regex.Replace(s ?? string.Empty, pattern, replacement), maxLength);
        }

        /// <summary>Chinese characters, Latin letters and digits only, cut to maxLength characters.</summary>
        public static string Holdcn(this string s, int maxLength)
        {
            return Filter(s, "[^\u4e00-\u9fa5A-Za-z0-9]", string.Empty, maxLength);
        }

        /// <summary>Plain readable text: no markup, no control characters, spaces collapsed and trimmed.</summary>
        public static string HoldReadability(this string s)
        {
            s = FilterHtml(s);
            s = Regex.Replace(s, "[\\p{Cc}\\p{Cf}]", " ");
            return Regex.Replace(s, "\\s+", " ").Trim();
        }

        public static string HoldReadability(this string s, int maxLength)
        {
            return Cut(HoldReadability(s), maxLength);
        }

        /// <summary>Text without HTML tags.</summary>
        public static string FilterHtml(this string s)
        {
            return Regex.Replace(s ?? string.Empty, "<[^>]*>", string.Empty);
        }

        public static string UrlEncode(this string s)
        {
            return HttpUtility.UrlEncode(s ?? string.Empty);
        }

        public static string tostr(this int i)
        {
            return i.ToString(System.Globalization.CultureInfo.InvariantCulture);
        }

        static string Cut(string s, int maxLength)
        {
            return maxLength > 0 && s.Length > maxLength ? s.Substring(0, maxLength) : s;
        }
    }
}

namespace Inter.Common
{
    public static class RequestExtensions
    {
        /// <summary>The query string value of name, or "".</summary>
        public static string GetString(this HttpRequest request, string name)
        {
            return Inter.Common.Extensions.RequestExtensions.GetString(request, name);
        }
    }
}
