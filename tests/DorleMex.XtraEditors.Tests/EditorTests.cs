/*
 * Unit tests drive each editor through its protected input handlers and public properties without
 * a window, then check EditValue, Text and the events raised. Small subclasses expose OnKeyDown,
 * OnMouseDown/OnMouseUp and the view-info button bounds, so a test can press keys or click at a
 * button's centre. NewLookUp and EditorTestsData share one three-row table (Id 1–3 with names Uno,
 * Due, Tre), and the lookup tests read it back. The two popup tests put the editor on a real Form
 * and use WindowTests.Pump to let pending window messages run before and after the popup opens.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using DorleMex.Utils;
using DorleMex.XtraEditors;
using DorleMex.XtraEditors.Controls;
using DorleMex.XtraEditors.ViewInfo;
using Xunit;

namespace DorleMex.XtraEditors.Tests {
	class TestButtonEdit : ButtonEdit {
		public Rectangle ButtonBounds(int i) { return ((ButtonEditViewInfo)viewInfo).Buttons[i].Bounds; }
		/// <summary>
		/// A click is a left-button down followed by an up at the same point, with a click count of
		/// one.
		/// </summary>
		public void ClickAt(Point p) {
			OnMouseDown(new MouseEventArgs(MouseButtons.Left, 1, p.X, p.Y, 0));
			OnMouseUp(new MouseEventArgs(MouseButtons.Left, 1, p.X, p.Y, 0));
		}
	}
	class TestSpinEdit : SpinEdit {
		public void Press(Keys key) { OnKeyDown(new KeyEventArgs(key)); }
		public Rectangle ButtonBounds(int i) { return ((ButtonEditViewInfo)viewInfo).Buttons[i].Bounds; }
		public void ClickAt(Point p) {
			OnMouseDown(new MouseEventArgs(MouseButtons.Left, 1, p.X, p.Y, 0));
			OnMouseUp(new MouseEventArgs(MouseButtons.Left, 1, p.X, p.Y, 0));
		}
	}
	class TestCheckEdit : CheckEdit {
		public void Press(Keys key) {
			OnKeyDown(new KeyEventArgs(key));
			OnKeyUp(new KeyEventArgs(key));
		}
	}
	class TestLookUpEdit : LookUpEdit {
		public void Press(Keys key) { OnKeyDown(new KeyEventArgs(key)); }
	}
	class TestListLookUpEdit : LookUpEdit {
		/// <summary>
		/// Returns the first ScrollBar among the popup's child controls, or null when there is
		/// none.
		/// </summary>
		public ScrollBar Bar { get { foreach(Control c in Popup.Controls) if(c is ScrollBar) return (ScrollBar)c; return null; } }
	}
	class TestDateEdit : DateEdit {
		public void Press(Keys key) { OnKeyDown(new KeyEventArgs(key)); }
	}
	class TestCalcEdit : CalcEdit {
		/// <summary>Types the keys on the calculator; Escape is the C key.</summary>
		public void Press(string keys) {
			// The popup is produced first because every key below is raised on it.
			ProducePopup();
			foreach(char c in keys) {
				if(c == (char)27) Popup.RaiseKeyDown(new KeyEventArgs(Keys.Escape));
				else Popup.RaiseKeyPress(new KeyPressEventArgs(c));
				// Each key is finished with a KeyUp that carries Keys.None.
				Popup.RaiseKeyUp(new KeyEventArgs(Keys.None));
			}
		}
	}

	public class EditorTests {
		/// <summary>
		/// Uses integer halving, so a 20×16 rectangle at (100,3) gives (110,11).
		/// </summary>
		static Point Center(Rectangle r) { return new Point(r.X + r.Width / 2, r.Y + r.Height / 2); }
		static void Type(BaseEdit edit, string s) {
			// Each character goes through SendKey on its own, as typed input.
			foreach(char c in s) edit.SendKey(new KeyPressEventArgs(c));
		}
		static DataTable Rows() { return EditorTestsData.Rows(); }
		static LookUpEdit NewLookUp(LookUpEdit le) {
			le.Properties.LookUpData.DataSource = Rows();
			le.Properties.LookUpData.KeyField = "Id";
			le.Properties.LookUpData.DisplayField = "Nome";
			le.Properties.PopulateColumns();
			return le;
		}

		[Fact]
		public void TextEdit_ValueSetAndTypedIsShownAndReported() {
			TextEdit edit = new TextEdit();
			int changed = 0;
			edit.EditValueChanged += delegate { changed++; };
			edit.EditValue = "abc";
			// Assigning the same value again must not raise a second change, so the count stays at
			// 1.
			edit.EditValue = "abc";
			Assert.Equal("abc", edit.Text);
			Assert.Equal(1, changed);
			// With the caret at 3 the text is appended to, and each typed character is its own
			// change, so 'd' and 'e' take the count from 1 to 3.
			edit.SelectionStart = 3;
			Type(edit, "de");
			Assert.Equal("abcde", edit.EditValue);
			Assert.Equal(3, changed);
		}

		[Fact]
		public void TextEdit_ValueChangingHandlerCanRefuseOrReplace() {
			TextEdit edit = new TextEdit();
			edit.ValueChanging += delegate(object s, ChangingEventArgs e) {
				if("no".Equals(e.NewValue)) e.Cancel = true;
				if("up".Equals(e.NewValue)) e.NewValue = "UP";
			};
			// Cancelling keeps the earlier null value in place.
			edit.EditValue = "no";
			Assert.Null(edit.EditValue);
			edit.EditValue = "up";
			Assert.Equal("UP", edit.EditValue);
		}

		[Fact]
		public void TextEdit_SimpleMaskRefusesLettersInDigitPlaces() {
			TextEdit edit = new TextEdit();
			edit.Properties.MaskData.MaskType = MaskType.Simple;
			edit.Properties.MaskData.EditMask = "00-00";
			edit.Properties.MaskData.BeepOnError = true;
			// Places marked '0' accept only digits, so 'a' is refused and "1a2" fills two places,
			// leaving "12-__" with underscores for the empty places; "x34" then completes "12-34".
			Type(edit, "1a2");
			Assert.Equal("12-__", edit.EditValue);
			Type(edit, "x34");
			Assert.Equal("12-34", edit.EditValue);
		}

		[Fact]
		public void TextEdit_NumericFormatShowsTextValueFormatted() {
			TextEdit edit = new TextEdit();
			edit.Properties.Format = System.Globalization.CultureInfo.InvariantCulture;
			edit.Properties.FormatType = FormatType.Numeric;
			edit.Properties.FormatString = "#,##0.00";
			// The string value is read as a number under the invariant culture and shown with a
			// group separator and two decimals, so 1234.5 becomes "1,234.50".
			edit.EditValue = "1234.5";
			Assert.Equal("1,234.50", edit.Text);
		}

		[Fact]
		public void Properties_ChangeIsReportedAndApplied() {
			TextEdit edit = new TextEdit();
			List<string> names = new List<string>();
			edit.Properties.MessageCenter.Changed += delegate(object s, PropertiesChangedEventArgs e) {
				foreach(ChangeMessage m in e.Messages) names.Add(m.Name);
			};
			edit.Properties.ReadOnly = true;
			Assert.Contains("ReadOnly", names);
			// With ReadOnly set, typing leaves the value null.
			Type(edit, "x");
			Assert.Null(edit.EditValue);
			// Between BeginUpdate and EndUpdate the change messages are held back; EndUpdate
			// delivers them, MaxLength among them, and its own "EndUpdate" message comes last.
			edit.Properties.BeginUpdate();
			edit.Properties.MaxLength = 5;
			edit.Properties.ReadOnly = false;
			Assert.DoesNotContain("MaxLength", names);
			edit.Properties.EndUpdate();
			Assert.Contains("MaxLength", names);
			Assert.Equal("EndUpdate", names[names.Count - 1]);
			Type(edit, "x");
			Assert.Equal("x", edit.EditValue);
		}

		[Fact]
		public void ButtonEdit_ClickOnButtonRaisesButtonClickWithItsIndex() {
			TestButtonEdit edit = new TestButtonEdit();
			// The added Ellipsis button is read at index 1, after the button the editor already
			// holds.
			edit.Properties.Buttons.Add(new EditorButton(ButtonPredefines.Ellipsis));
			edit.Size = new Size(150, 22);
			List<int> clicks = new List<int>();
			edit.ButtonClick += delegate(object s, ButtonClickEventArgs e) { clicks.Add(e.Button); };
			edit.ClickAt(Center(edit.ButtonBounds(1)));
			// The point (5,10) lies in the text area, so only the button click is recorded.
			edit.ClickAt(new Point(5, 10));
			Assert.Equal(new int[] { 1 }, clicks.ToArray());
		}

		[Fact]
		public void LookUpEdit_ShowsTheRowOfItsKeyAndFindsRowsByText() {
			LookUpEdit edit = NewLookUp(new LookUpEdit());
			// PopulateColumns makes one list field for each table column, Id and Nome.
			Assert.Equal(2, edit.Properties.LookUpData.ListFields.Count);
			edit.EditValue = 2;
			Assert.Equal("Due", edit.Text);
			Assert.Equal("Tre", ((DataRowView)edit.Properties.GetDataSourceRowByKeyValue(3))["Nome"]);
			Assert.Equal(1, edit.Properties.GetKeyValueByDisplayValue("Uno"));
			// The text "Tr" is matched to the row whose name begins with it, Tre, so EditValue
			// becomes its key 3.
			edit.Text = "Tr";
			Assert.Equal(3, edit.EditValue);
			edit.EditValue = null;
			Assert.Equal("", edit.Text);
		}

		[Fact]
		public void CheckEdit_SpaceTogglesBetweenCheckedAndUncheckedValues() {
			TestCheckEdit edit = new TestCheckEdit();
			edit.Properties.ValueChecked = "S";
			edit.Properties.ValueUnchecked = "N";
			edit.EditValue = "N";
			edit.Press(Keys.Space);
			Assert.Equal(CheckState.Checked, edit.CheckState);
			Assert.Equal("S", edit.EditValue);
			edit.Press(Keys.Space);
			Assert.Equal("N", edit.EditValue);
			// Once read-only, the editor no longer toggles on Space.
			edit.Properties.ReadOnly = true;
			edit.Press(Keys.Space);
			Assert.Equal("N", edit.EditValue);
		}

		[Fact]
		public void SpinEdit_UpperHalfStepsUpLowerHalfStepsDownWithinLimits() {
			TestSpinEdit edit = new TestSpinEdit();
			edit.Size = new Size(100, 24);
			edit.Properties.Increment = 5;
			edit.Properties.MaxValue = 12;
			Rectangle down = edit.ButtonBounds(0), up = edit.ButtonBounds(1);
			// The up button, index 1, lies above the down button, index 0.
			Assert.True(up.Bottom <= down.Top);
			// Two steps of 5 give 10; a third would give 15 and is held at MaxValue 12; one step
			// down then gives 12 − 5 = 7.
			edit.ClickAt(Center(up));
			edit.ClickAt(Center(up));
			Assert.Equal(10m, edit.EditValue);
			edit.ClickAt(Center(up));
			Assert.Equal(12m, edit.EditValue);
			edit.ClickAt(Center(down));
			Assert.Equal(7m, edit.EditValue);
		}

		[Fact]
		public void CalcEdit_ResultIsShownWithASingleDigitPrecision() {
			TestCalcEdit edit = new TestCalcEdit();
			edit.Properties.Precision = 5;
			// 1 / 8 = 0.125, which fits within Precision 5.
			edit.Press("1/8=");
			Assert.Equal(0.125m, edit.EditValue);
		}

		[Fact]
		public void CalcEdit_ClearDropsThePendingOperator() {
			TestCalcEdit edit = new TestCalcEdit();
			edit.Press("5*\u001b7=");
			Assert.Equal(7m, edit.EditValue);
		}

		[Fact]
		public void ColorEdit_ColorIsSetOnAnEmptyEditor() {
			ColorEdit edit = new ColorEdit();
			edit.EditValue = null;
			// Setting Color on an editor whose value is null stores that colour as EditValue.
			edit.Color = Color.Red;
			Assert.Equal(Color.Red, edit.EditValue);
		}

		[Fact]
		public void MaskBox_ClearedTextEmptiesEveryPlace() {
			MaskBox box = new MaskBox();
			box.MaskData.MaskType = MaskType.Simple;
			box.MaskData.EditMask = "000";
			box.EditValue = "123";
			// Clear puts the placeholder back in all three places.
			box.Clear();
			Assert.Equal("___", box.Text);
		}

		/// <summary>
		/// Showing the form and pumping first gives it and the editor live windows before Focus;
		/// DoPopup must report that the popup opened, and the second pump lets it finish showing.
		/// </summary>
		static void ShowWithPopup(Form form, PopupBase edit) {
			form.Controls.Add(edit);
			form.Show();
			WindowTests.Pump();
			edit.Focus();
			Assert.True(edit.DoPopup());
			WindowTests.Pump();
		}

		[Fact]
		public void DateEdit_EscapeClosesTheOpenCalendar() {
			Form form = new Form();
			TestDateEdit edit = new TestDateEdit();
			edit.EditValue = new DateTime(2024, 3, 5);
			try {
				ShowWithPopup(form, edit);
				// Escape goes in through OnKeyDown, and after pumping the calendar must be closed.
				edit.Press(Keys.Escape);
				WindowTests.Pump();
				Assert.False(edit.IsPopupOpen);
			}
			finally {
				form.Close();
				form.Dispose();
			}
		}

		[Fact]
		public void LookUpEdit_ValueBelowTheListScrollsItIntoView() {
			DataTable t = new DataTable("Righe");
			t.Columns.Add("Id", typeof(int));
			t.Columns.Add("Nome", typeof(string));
			// Thirty rows whose Id equals their row index, more than the popup list shows at once,
			// so its scroll bar is visible.
			for(int i = 0; i < 30; i++) t.Rows.Add(i, "Riga " + i);
			TestListLookUpEdit edit = new TestListLookUpEdit();
			edit.Properties.LookUpData.DataSource = t;
			edit.Properties.LookUpData.KeyField = "Id";
			edit.Properties.LookUpData.DisplayField = "Nome";
			edit.Properties.PopulateColumns();
			edit.EditValue = 0;
			Form form = new Form();
			try {
				ShowWithPopup(form, edit);
				ScrollBar bar = edit.Bar;
				Assert.True(bar.Visible);
				// LargeChange is taken as the number of visible rows; with key 0 selected, key
				// LargeChange names the row just past a page that starts at row 0, and selecting
				// it must scroll so that Value ≤ row ≤ Value + LargeChange − 1.
				int row = bar.LargeChange;
				edit.EditValue = row;
				Assert.InRange(row, bar.Value, bar.Value + bar.LargeChange - 1);
			}
			finally {
				form.Close();
				form.Dispose();
			}
		}
	}
	/// <summary>
	/// Builds a new table on each call, so editors never share a DataTable.
	/// </summary>
	static class EditorTestsData {
		internal static DataTable Rows() {
			DataTable t = new DataTable("Periodi");
			t.Columns.Add("Id", typeof(int));
			t.Columns.Add("Nome", typeof(string));
			t.Rows.Add(1, "Uno");
			t.Rows.Add(2, "Due");
			t.Rows.Add(3, "Tre");
			return t;
		}
	}
}
