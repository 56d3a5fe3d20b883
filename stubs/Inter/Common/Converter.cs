// Stands in for Inter.Common.Converter of the Inter framework: the initials of a name in capitals,
// a Chinese character giving the initial of its pinyin. The common Chinese characters (GB2312
// level 1, rows 16 to 55) are ordered by pinyin, so the initial follows from the character's
// GB2312 code and the code where each initial begins.
using System.Text;

namespace Inter.Common.Converter
{
    public static class AlephExtensions
    {
        static readonly int[] starts =
        {
            0xB0A1, 0xB0C5, 0xB2C1, 0xB4EE, 0xB6EA, 0xB7A2, 0xB8C1, 0xB9FE, 0xBBF7, 0xBFA6, 0xC0AC, 0xC2E8,
            0xC4C3, 0xC5B6, 0xC5BE, 0xC6DA, 0xC8BB, 0xC8F6, 0xCBFA, 0xCDDA, 0xCEF4, 0xD1B9, 0xD4D1, 0xD7FA
        };
        const string letters = "ABCDEFGHJKLMNOPQRSTWXYZ";

        static Encoding gb2312;

        /// <summary>"部门管理" -> "BMGL": letters and digits in capitals, Chinese characters by the initial of their pinyin.</summary>
        public static string AlephToUpper(this string s)
        {
            var sb = new StringBuilder();
            foreach (char c in s ?? string.Empty)
            {
                if (c < 128)
                {
                    if (char.IsLetterOrDigit(c)) sb.Append(char.ToUpperInvariant(c));
                    continue;
                }
                if (gb2312 == null) gb2312 = Encoding.GetEncoding("gb2312");
                byte[] b = gb2312.GetBytes(new[] { c });
                if (b.Length != 2) continue;
                int code = b[0] << 8 | b[1];
                for (int i = 0; i < letters.Length; i++)
                {
                    if (code >= starts[i] && code < starts[i + 1])
                    {
                        sb.Append(letters[i]);
                        break;
                    }
                }
            }
            return sb.ToString();
        }
    }
}
