/*
 * Tests that need real windows show a Form, run its message loop with Pump, and check the result
 * both on screen and in the editor state; the other tests check single editors directly. Pump
 * gives queued messages about 300 ms to run (15 rounds of DoEvents with a 20 ms sleep), and
 * EditorTests uses it too. Shot copies a screen rectangle into a bitmap and saves it to the given
 * file before returning it; the caller disposes it. The window test stacks ten editors, opens the
 * lookup list with DoPopup, moves through it by key, and reads one pixel of the styled editor from
 * the screenshot.
 */
using System;
using System.Drawing;
using System.Threading;
using System.Windows.Forms;
using DorleMex.Utils;
using DorleMex.XtraEditors;
using DorleMex.XtraEditors.Controls;
using Xunit;

namespace DorleMex.XtraEditors.Tests {
	public class WindowTests {
		internal static void Pump() {
			for(int i = 0; i < 15; i++) {
				Application.DoEvents();
				Thread.Sleep(20);
			}
		}
		static Bitmap Shot(Rectangle screen, string file) {
			Bitmap b = new Bitmap(screen.Width, screen.Height);
			using(Graphics g = Graphics.FromImage(b)) g.CopyFromScreen(screen.Location, Point.Empty, screen.Size);
			b.Save(file);
			return b;
		}

		/// <summary>
		/// A window with one editor of each family is shown; the lookup drops its list down, the
		/// keyboard picks the next row and Enter closes the list with that row's key. The styled
		/// editor is painted in its style's back colour.
		/// </summary>
		[Fact]
		public void Window_ShowsTheEditorsAndTheLookUpListPicksARow() {
			Form form = new Form();
			// Placing the form at the screen origin keeps it inside the 480×480 capture, which
			// also starts at (0,0).
			form.StartPosition = FormStartPosition.Manual;
			form.Location = new Point(0, 0);
			form.ClientSize = new Size(460, 420);
			form.Text = "Editors";
			TestLookUpEdit lookUp = new TestLookUpEdit();
			lookUp.Properties.LookUpData.DataSource = EditorTestsData.Rows();
			lookUp.Properties.LookUpData.KeyField = "Id";
			lookUp.Properties.LookUpData.DisplayField = "Nome";
			lookUp.Properties.PopulateColumns();
			lookUp.EditValue = 1;
			TextEdit styled = new TextEdit();
			styled.Properties.Style = new ViewStyle("ControlStyle", "BaseEdit", new Font("Microsoft Sans Serif", 8f), "", (StyleOptions)1023,
				true, false, false, HorzAlignment.Far, VertAlignment.Default, null, Color.Yellow, Color.Blue);
			styled.EditValue = "right";
			CheckEdit check = new CheckEdit();
			check.Properties.Caption = "Controllo";
			check.EditValue = true;
			SpinEdit spin = new SpinEdit();
			spin.EditValue = 42m;
			MemoEdit memo = new MemoEdit();
			memo.Properties.AutoHeight = false;
			memo.EditValue = "prima riga\r\nseconda riga";
			DateEdit date = new DateEdit();
			date.EditValue = new DateTime(2024, 3, 5);
			DorleMex.XtraEditors.ProgressBar progress = new DorleMex.XtraEditors.ProgressBar();
			progress.Position = 60;
			Control[] editors = { lookUp, styled, new ButtonEdit(), check, spin, date, new CalcEdit(), new ColorEdit(), progress, memo };
			// Editors are stacked in one column with a 6 px gap; the memo gets a fixed 60 px
			// height, set after AutoHeight was turned off.
			int y = 10;
			foreach(Control c in editors) {
				c.Location = new Point(10, y);
				c.Width = 220;
				if(c == memo) c.Height = 60;
				form.Controls.Add(c);
				y += c.Height + 6;
			}
			// The styled editor is moved beside the column, to x 240, after the loop has placed
			// it.
			styled.Location = new Point(240, 10);
			CloseUpEventArgs closed = null;
			lookUp.CloseUp += delegate(object s, CloseUpEventArgs e) { closed = e; };
			try {
				form.Show();
				Pump();
				lookUp.Focus();
				Assert.True(lookUp.DoPopup());
				Pump();
				Assert.True(lookUp.IsPopupOpen);
				// Down moves from the row of key 1 to the next row; Enter then closes the list,
				// raises CloseUp and takes that row's key 2, shown as "Due".
				lookUp.Press(Keys.Down);
				Pump();
				using(Bitmap shot = Shot(new Rectangle(0, 0, 480, 480), System.IO.Path.Combine(System.IO.Path.GetTempPath(), "editors-window.png"))) {
					// A point 8 px right and 3 px down inside the styled editor is mapped to
					// screen coordinates, which match bitmap coordinates because the shot starts
					// at (0,0).
					Point inside = form.PointToScreen(new Point(styled.Left + 8, styled.Top + 3));
					Assert.Equal(Color.Yellow.ToArgb(), shot.GetPixel(inside.X, inside.Y).ToArgb());
				}
				lookUp.Press(Keys.Enter);
				Pump();
				Assert.False(lookUp.IsPopupOpen);
				Assert.NotNull(closed);
				Assert.Equal(2, lookUp.EditValue);
				Assert.Equal("Due", lookUp.Text);
			}
			finally {
				form.Close();
				form.Dispose();
			}
		}

		[Fact]
		public void DateEdit_DateTimeKeepsTheAssignedDateUnderAFormatString() {
			DateEdit date = new DateEdit();
			date.Properties.FormatString = "dd.MM.yyyy";
			// The format string changes only the display, and EditValue keeps the assigned date.
			date.DateTime = new DateTime(2024, 3, 5);
			Assert.Equal(new DateTime(2024, 3, 5), date.EditValue);
		}

		[Fact]
		public void SpinEdit_ArrowKeysStepTheValue() {
			TestSpinEdit spin = new TestSpinEdit();
			spin.EditValue = 5m;
			// With no Increment set, each arrow key steps by 1: 5 goes to 6, then two steps down
			// give 4.
			spin.Press(Keys.Up);
			Assert.Equal(6m, spin.EditValue);
			spin.Press(Keys.Down);
			spin.Press(Keys.Down);
			Assert.Equal(4m, spin.EditValue);
		}

		[Fact]
		public void ProgressBar_PercentTitleOfAnEmptyRangeIsLaidOut() {
			DorleMex.XtraEditors.ProgressBar bar = new DorleMex.XtraEditors.ProgressBar();
			bar.Properties.ShowTitle = true;
			// A Maximum of 0 with the title shown must not fail, and the position stays at 0.
			bar.Properties.Maximum = 0;
			Assert.Equal(0, bar.Position);
		}

		[Fact]
		public void ComboBox_TypedCyrillicLetterFindsItsItem() {
			DorleMex.XtraEditors.ComboBox combo = new DorleMex.XtraEditors.ComboBox();
			combo.Properties.Items.Add(new ComboBoxItem("Дом"));
			// A single typed Cyrillic letter is matched as the start of an item's text and fills
			// in the whole item "Дом".
			combo.SendKey(new KeyPressEventArgs('Д'));
			Assert.Equal("Дом", combo.Text);
		}
	}
}
