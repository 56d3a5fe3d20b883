/*
 * Turns an edit mask into a list of per-character slots and moves text in and out of them.
 * CreateChars parses the mask from MaskData through MaskRunner into literal, fixed and
 * variable-length slots, applying case and direction directives as it goes; mask or mask-type
 * changes rebuild the list. The SetItems overloads spread a string over the slots, then
 * AcceptChanges removes ManagedChars marked Deleted and marks the rest Unchanged. GetSmartText and
 * Text read the slots back.
 */
using System;
using System.Text.RegularExpressions;
using System.Collections;
using System.Globalization;
using DorleMex.XtraEditors.Repository;
using System.Drawing;

namespace DorleMex.XtraEditors.Controls {
	internal class MaskCharsManager: MaskCharCollection {
		MaskData maskData;
		public MaskData MaskData {
			get { return maskData; }
			// Moves the change subscription from the old MaskData to the new one and rebuilds the
			// slots from its mask.
			set {
				if(maskData != null)
					maskData.AfterChange -= new ChangeEventHandler(OnMaskDataAfterChange);
				maskData = value;
				maskData.AfterChange += new ChangeEventHandler(OnMaskDataAfterChange);
				Reset();
			}
		}
		public string SaveLiteralText { get { return GetSmartText(maskData.SaveLiteral); } }
		public string Text {
			get {
				string s = "";
				foreach(MaskedChar item in this)
					s += item.EditValue;
				return s;
			}
		}
		public MaskCharsManager() {
			maskData = new MaskData();
			maskData.AfterChange += new ChangeEventHandler(OnMaskDataAfterChange);
		}
		/// <summary>
		/// Returns the index of the first slot whose IsValueMatch is false, or -1 when all match or
		/// the list is empty.
		/// </summary>
		public int GetMatchedIndex() {
			foreach(MaskedChar item in this) 
				if(!item.IsValueMatch)
					return IndexOf(item);
			return -1;
		}
		/// <summary>
		/// A ManagedChar adds its manager's SmartText once and the following slots that manager
		/// contains are skipped; a ManagedChar of another manager adds that manager's text, and the
		/// first slot outside any manager is added before the outer loop resumes.
		/// </summary>
		public string GetSmartText(bool saveLiteral) {
			string text = "";
			IEnumerator charEnumerator = GetEnumerator();
			while(charEnumerator.MoveNext()) {
				if(charEnumerator.Current is ManagedChar) {
					CharsManager manager = ((ManagedChar)charEnumerator.Current).Manager;
					text += manager.SmartText;
					while(charEnumerator.MoveNext()) {
						if(!manager.Contains(charEnumerator.Current))
							if(charEnumerator.Current is ManagedChar) {
								manager = ((ManagedChar)charEnumerator.Current).Manager;
								text += manager.SmartText;
							}
							else {
								text = AddCharValue((MaskedChar)charEnumerator.Current, text, saveLiteral);
								break;
							}
					}
				}
				else text = AddCharValue((MaskedChar)charEnumerator.Current, text, saveLiteral);
			}
			return text;
		}
		string AddCharValue(MaskedChar maskedChar, string s, bool saveLiteral) {
			// Literal slots are left out unless saveLiteral is set.
			if(!saveLiteral && maskedChar is LiteralChar) return s;
			return s + maskedChar.EditValue;
		}
		void OnMaskDataAfterChange(object sender, ChangeEventArgs e) {
			// Only EditMask or MaskType changes rebuild the slots.
			if(e.NameEquals(new string[] { "EditMask", "MaskType" }))
				Reset();
		}
		/// <summary>
		/// Maps the invariant date separator "/", time separator ":" and "$" to the current
		/// culture's separators and currency symbol; other strings pass through.
		/// </summary>
		string InvariantToCurrent(string s) {
			s = (s.Equals(DateTimeFormatInfo.InvariantInfo.DateSeparator)) ?
				DateTimeFormatInfo.CurrentInfo.DateSeparator :
			(s.Equals(DateTimeFormatInfo.InvariantInfo.TimeSeparator)) ?
				DateTimeFormatInfo.CurrentInfo.TimeSeparator :
			(s.Equals("$")) ?
				NumberFormatInfo.CurrentInfo.CurrencySymbol : s;
			return s;
		}
		void CreateChars() {
			if(maskData.MaskType.Equals(MaskType.None))
				return;
			// Escaped backslashes are hidden before matching so they cannot escape the next
			// character, then restored in each captured piece.
			string editMask = MaskRunner.ReplaceDoubleSlash(maskData.EditMask);
			MatchCollection matches = (maskData.MaskType.Equals(MaskType.Regular))?
				MaskRunner.RegMaskToMatches(editMask): MaskRunner.MaskToMatches(editMask);
			// Directives accumulate and apply to every mask slot after them, not just the next
			// one.
			MaskDirectives directives = MaskDirectives.None;
			foreach(Match match in matches) {
				string captureString = match.Groups["lit"].Value;
				if(captureString.Length > 0) {
					captureString = MaskRunner.RestoreDoubleSlash(captureString);
					captureString = InvariantToCurrent(captureString);
					LiteralChar litChar = new LiteralChar(captureString, this);
					Add(litChar); continue;
				}
				captureString = match.Groups["dir"].Value;
				if(captureString.Length > 0) {
					MaskDirectives newDir = StringToDirectives(captureString);
					directives = UnionDirectives(directives, newDir);
					continue;
				}
				captureString = match.Groups["mask"].Value;
				if(captureString.Length > 0) {
					captureString = MaskRunner.RestoreDoubleSlash(captureString);
					if(maskData.MaskType.Equals(MaskType.Simple))
						captureString = MaskRunner.ToRegexMask(captureString);
					AddChars(captureString, directives); continue;
				}
			}
		}
		MaskedChar CreateMatchedChar(string s, MaskDirectives directives) {
			string mask = MaskRunner.ToRegexMask(s);
			return new MatchedChar(mask, directives, this);
		}
		/// <summary>
		/// Splits a regex-style mask into a character pattern and its quantifier. A fixed count
		/// adds that many separate MatchedChars; an optional part adds one ManagedChar with a new
		/// CharsManager sized by the minimum and extra counts. Example: "[\d]{3}" adds three
		/// MatchedChars, "[\d]?" one ManagedChar with manager (0, 1).
		/// </summary>
		void AddChars(string mask, MaskDirectives directives) {
			Match match = Regex.Match(mask, @"(?<pattern>\[.+\] | \\[dDwW] | \.)(?<factor>.*)",
				RegexOptions.IgnorePatternWhitespace);
			string pattern = match.Groups["pattern"].Value;
			if(pattern.Length == 0)	return;
			string factor = match.Groups["factor"].Value;
			Point counts = GetCharCounts(factor);
			if(counts.Y <= 0) {
				for(int i = 0; i < counts.X; i++) {
					MatchedChar matchedChar = new MatchedChar(pattern, directives, this);
					Add(matchedChar);
				}
			}
			else {
				CharsManager manager = new CharsManager(counts.X, counts.Y);
				ManagedChar matchedChar = new ManagedChar(pattern, directives, this, manager);
				manager.Add(matchedChar);
				Add(matchedChar);
			}
		}
		/// <summary>
		/// Returns X as the required count and Y as the extra optional count: no quantifier gives
		/// (1, 0), "*" (0, MaxValue), "?" (0, 1), "+" (1, MaxValue), "{3}" (3, 0), "{2,5}" (2, 3)
		/// and "{2,}" (2, MaxValue - 2).
		/// </summary>
		Point GetCharCounts(string factor) {
			Match match = Regex.Match(factor, @"(?<!\\) { (?<fir>\d+) (?<comma>,)? (?<sec>\d*) (?!\\)} | (?<aster>[*]) | (?<quest>[?]) | (?<plus>[+])",
				RegexOptions.IgnorePatternWhitespace);
			if(!match.Success) return new Point(1, 0);
			string capture = match.Groups["aster"].Value;
			if(capture.Length > 0) return new Point(0, int.MaxValue);
			capture = match.Groups["quest"].Value;
			if(capture.Length > 0) return new Point(0, 1);
			capture = match.Groups["plus"].Value;
			if(capture.Length > 0) return new Point(1, int.MaxValue);
			capture = match.Groups["fir"].Value;
			int min = Convert.ToInt32(capture);
			int max = min;
			capture = match.Groups["comma"].Value;
			if(capture.Length > 0) {
				capture = match.Groups["sec"].Value;
				max = (capture.Length > 0) ?  Convert.ToInt32(capture): int.MaxValue;
			}
			return new Point(min, max - min);
		}
		MaskDirectives StringToDirectives(string s) {
			if(s.Equals("<")) return MaskDirectives.LowerCase;
			if(s.Equals(">")) return MaskDirectives.UpperCase;
			if(s.Equals("!")) return MaskDirectives.ReverseDir;
			// "<>" falls through to None, which clears the case directives in UnionDirectives.
			return MaskDirectives.None;
		}
		/// <summary>
		/// A new case directive replaces the opposite one, any other directive clears both case
		/// flags, then the new flags are added; ReverseDir is never cleared once set. Example:
		/// "&gt;" then "&lt;" leaves only LowerCase.
		/// </summary>
		MaskDirectives UnionDirectives(MaskDirectives a, MaskDirectives b) {
			MaskDirectives c = ((int)b & (int)MaskDirectives.LowerCase) > 0 ?
				ExcDirectives(a, MaskDirectives.UpperCase):
				(((int)b & (int)MaskDirectives.UpperCase) > 0) ?
					ExcDirectives(a, MaskDirectives.LowerCase) :
					ExcDirectives(a, MaskDirectives.LowerCase | MaskDirectives.UpperCase);
			c = c | b;
			return c;
		}
		MaskDirectives ExcDirectives(MaskDirectives a, MaskDirectives b) {
			int c = (int)a; c &= ~(int)b; a = (MaskDirectives)c;
			return a;
		}
		public void SetItemsValue(string s, int index, int count) {
			// Walks the range from its last slot back to index, skipping null slots, then settles
			// pending deletions.
			for(int i = index + count; i > index; i--) {
				MaskedChar item = this[i - 1];
				if(item == null) continue;
				item.SetValue(s);
			}
			AcceptChanges();
		}
		public void SetItems(string s) { 
			SetItems(s, MaskData.SaveLiteral);
		}
		/// <summary>
		/// When no character is accepted, lastChar is null and every item is cleared.
		/// </summary>
		public void SetItems(string s, bool setLiteral) {
			// Filling starts at slot 0; every slot after the last one that took a character is
			// cleared.
			MaskedChar lastChar = InnerSetItems(s, 0, setLiteral);
			if(lastChar != null)
				ClearExtraChars(lastChar.Index + 1);
			else
				ClearExtraChars(0);
			AcceptChanges();
		}
		void ClearExtraChars(int index) {
			if(index >= 0)
				SetItemsValue("", index, Count - index);
		}
		public void Reset() {
			Clear();
			CreateChars();
		}
		void AcceptChanges() {
			// Runs backward so removing a slot does not shift the indices still to be visited.
			for(int i = Count - 1; i >= 0; i--)  {
				MaskedChar item = this[i];
				if(item is ManagedChar)
					AcceptItem(item as ManagedChar);
			}
		}
		void AcceptItem(ManagedChar item) {
			if(item.State == ItemState.Deleted) 
				Remove(item);
			else item.State = ItemState.Unchanged;
		}
		public void SetItems(string s, int index) {
			InnerSetItems(s, index, true);
			AcceptChanges();
		}
		/// <summary>
		/// Fills slots from index with the characters of s in order and returns the last slot that
		/// accepted one; a character a slot rejects is offered to the next eligible slot. Once s is
		/// used up, or if it is empty, reading Current throws and the empty catch ends the loop.
		/// </summary>
		MaskedChar InnerSetItems(string s, int index, bool setLiteral) {
			MaskedChar lastChar = null;
			try {
				IEnumerator valueEnumerator = s.GetEnumerator();
				valueEnumerator.MoveNext();
				while(true) {
					index = GetCorrectedIndex(index, setLiteral);
					if(index < 0) break;
					MaskedChar item = this[index];
					if(SetItemValue(item, valueEnumerator.Current)) {
						lastChar = item;
						valueEnumerator.MoveNext();
					}
					index++;
				}
			}
			catch {
			}
			return lastChar;
		}
		/// <summary>
		/// Finds the first slot at or after start that is not a Deleted ManagedChar, also skipping
		/// literals unless literal is set; -1 when none is left.
		/// </summary>
		int GetCorrectedIndex(int start, bool literal) {
			for(int i = Math.Max(0, start); i < Count; i++) {
				MaskedChar item = this[i];
				if(IsUnchangedItem(item))
					if(literal || !(item is LiteralChar))
						return i;
			}
			return -1;
		}   
		bool IsUnchangedItem(MaskedChar item) {
			if(!(item is ManagedChar) || ((ManagedChar)item).State != ItemState.Deleted)
				return true;
			return false;
		}
		bool SetItemValue(MaskedChar item, object value) {
			string s = value.ToString();
			// The mask's Blank character clears the slot and counts as accepted.
			if(s.Equals(maskData.Blank)) {
				item.SetValue(""); return true;
			}
			return item.SetValue(s);
		}
	}
}
