/*
 * Static regex helpers that split simple and regex-style masks into literal, directive and mask
 * captures, turn simple mask letters into regex classes, and shield doubled backslashes.
 */
using System;
using System.Text.RegularExpressions;

namespace DorleMex.XtraEditors.Controls {
	internal class MaskRunner {
		public MaskRunner() {}
		public static string ReplaceDoubleSlash(string s) {
			// Turns each escaped backslash into a backslash plus a vertical tab so later patterns
			// do not read it as an escape; RestoreDoubleSlash reverses this.
			return Regex.Replace(s, @"\\\\", "\\\v");
		}
		public static string RestoreDoubleSlash(string s) {
			return Regex.Replace(s, @"\\\v", "\\\\");
		}
		public static void RestoreDoubleSlash(string[] ss) {
			for(int i = 0; i < ss.Length; i++)
				ss[i] = RestoreDoubleSlash(ss[i]);
		}
		public static string[] ToStrings(string s) {
			// Splits between every pair of characters, newlines included, so "abc" gives "a", "b",
			// "c".
			return Regex.Split(s, "(?<=.)(?=.)", RegexOptions.Singleline);
		}
		public static MatchCollection MaskToMatches(string s) {
			return Regex.Matches(s, @"(?<lit>\\.) | (?<lit>[^09#aclACL<>!]) | (?<dir><>) | (?<dir>[<>]) | 
(?<dir>!) | (?<mask>[09#aclACL])", 
				RegexOptions.IgnorePatternWhitespace);
		}
		public static MatchCollection RegMaskToMatches(string s) {
			return Regex.Matches(s, @"(?<mask>(?<!\\)\[.*?(?<!\\)\](?:{[^{]*} | [*?+])?) | 
(?<mask>\\[dDwW](?:{[^{]*} | [*?+])?) | (?<mask>\.(?:{[^{]*} | [*?+])?) |
(?<dir><>) | (?<dir>[<>]) | (?<dir>!) | (?<lit>\\[^dDwW]) | (?<lit>[^*?+\.\[\]{}\\])", 
				RegexOptions.IgnorePatternWhitespace);
		}
		/// <summary>
		/// Only the first listed letter found in s is replaced, at every occurrence: "0" becomes
		/// "[\d]", "9" becomes "[\d]?".
		/// </summary>
		public static string ToRegexMask(string s) {
			string[] masks = new string[] {"0", "9", "#", "A", "a", "C", "c", "L", "l"};
			string[] maskToRegexMasks = new string[] {
				@"[\d]", @"[\d]?", @"[\d+-]?", @"[^\W_]", @"[^\W_]?",
				@".", @".?", @"[^\W\d_]", @"[^\W\d_]?"};
			for(int i = 0; i < masks.Length; i++) {
				Regex r = new Regex(masks[i]);
				if(r.IsMatch(s)) return r.Replace("" + s, maskToRegexMasks[i]);
			}
			return s;
		}
	}
}
