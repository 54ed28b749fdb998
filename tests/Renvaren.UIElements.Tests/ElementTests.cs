/*
 * Puts UIElements on a TestHost and checks them through taps, keys and typed text, or by reading
 * their properties after layout has run. Elements that never need layout, such as the progress
 * bar, the themed image and the serialized tree, are tested without a host.
 */
using System;
using System.Drawing;
using System.IO;
using System.Text;
using System.Windows.Forms;
using Renvaren.UIElements;
using Renvaren.UIElements.Themes;
using Xunit;

namespace Renvaren.UIElements.Tests
{
	public class ElementTests
	{
		/// <summary>
		/// Gives a 60x30 button placed at (x, y) by an explicit rectangle; the serialization test
		/// compares this layout after the round trip.
		/// </summary>
		static UIButton Button(int x, int y)
		{
			return new UIButton { Text = "B", Layout = new ElementLayout(new Rectangle(x, y, 60, 30)) };
		}

		[Fact]
		public void EnsureVisibleScrollsAPanelToAChildBelowIt()
		{
			UIPanel panel = new UIPanel { Layout = new ElementLayout(0, 0, 0, 0) };
			// Placed at y 600 with height 30, so its bottom at 630 is far below the 320-pixel-high
			// host form.
			UIButton low = Button(10, 600);
			panel.Children.Add(Button(10, 10));
			panel.Children.Add(low);
			using (new TestHost(panel))
			{
				Assert.True(panel.DocumentSize.Height >= 630);
				Assert.True(panel.EnsureVisible(low));
				Rectangle shown = low.ElementToContainer();
				Assert.InRange(shown.Bottom, 0, panel.Height);
				// Expects the smallest scroll that shows the button: its bottom, 630, minus the
				// visible content height. With content 300 high, for example, Y would be 330.
				Assert.Equal(630 - panel.ContentSize.Height, panel.ScrollPosition.Y);
			}
		}

		[Fact]
		public void ATabPanelShowsOnlyTheSelectedPage()
		{
			UITabPanel tabs = new UITabPanel { Layout = new ElementLayout(0) };
			tabs.TabPagesShowMode = UITabPagesShowMode.Show;
			UITabPage one = new UITabPage { Text = "One" }, two = new UITabPage { Text = "Two" };
			tabs.TabPages.Add(one);
			tabs.TabPages.Add(two);
			using (new TestHost(tabs))
			{
				Assert.Equal(0, tabs.SelectedIndex);
				int changes = 0;
				// The handler is attached after the host has shown the tabs, so only the change
				// made below is counted.
				tabs.SelectedIndexChanged += delegate { changes++; };
				tabs.SelectedIndex = 1;
				Assert.Same(two, tabs.SelectedPage);
				Assert.True(two.Visible);
				Assert.False(one.Visible);
				// The tab panel's toolbar follows the selection too.
				Assert.Equal(1, tabs.Toolbar.SelectedIndex);
				Assert.Equal(1, changes);
				// Removing the selected page shows the one that takes its place; a page added
				// after the last one is gone is shown too.
				tabs.SelectedIndex = 0;
				tabs.TabPages.Remove(one);
				Assert.Same(two, tabs.SelectedPage);
				Assert.True(two.Visible);
				// With every page removed, the next page added is expected to become the shown
				// one.
				tabs.TabPages.Remove(two);
				UITabPage three = new UITabPage { Text = "Three" };
				tabs.TabPages.Add(three);
				Assert.True(three.Visible);
			}
		}

		[Fact]
		public void ATextBoxTakesTypingAtTheCaret()
		{
			UITextBox box = new UITextBox { Text = "abc", Layout = new ElementLayout(new Rectangle(5, 5, 150, 24)) };
			using (TestHost host = new TestHost(box))
			{
				// Tapping focuses the box, and later keys and typed characters go to the focused
				// element.
				host.Tap(box);
				Assert.Same(box, host.FocusedElement);
				host.Key(Keys.End);
				host.Key(Keys.Left);
				// End then Left put the caret at 2, before "c". "X" gives "abXc" with the caret at
				// 3, the first backspace removes X, the second removes "b" to give "ac" at 1, and
				// "Y" gives "aYc" with the caret at 2.
				host.Type("X\b\bY");
				Assert.Equal("aYc", box.Text);
				Assert.Equal(2, box.SelectionStart);
			}
		}

		[Fact]
		public void ADateTimePickerTakesTheValueOfItsRollers()
		{
			UIDateTimePicker picker = new UIDateTimePicker { Layout = new ElementLayout(new Rectangle(5, 5, 200, 24)) };
			DateTime day = new DateTime(2024, 3, 9);
			picker.Value = day;
			// Before any format is set, Text shows the long date form.
			Assert.Equal(day.ToLongDateString(), picker.Text);
			using (TestHost host = new TestHost(picker))
			{
				picker.DroppedDown = true;
				// Opening the dropdown loads the picker's value into the rollers.
				Assert.Equal(day, picker.DateTimeForm.DateTimeRoller.Value);
				UIDateTimeRoller rollers = picker.DateTimeForm.DateTimeRoller;
				// The last roller holds the years, indexed from MinDate's year, so 2025 sits at
				// 2025 - MinDate.Year.
				UIRoller years = rollers.Rollers[rollers.Rollers.Count - 1];
				years.Select(2025 - rollers.MinDate.Year, true, 0);
				// Closing the dropdown copies the rollers' value back, so only the year changes.
				picker.DroppedDown = false;
				Assert.Equal(new DateTime(2025, 3, 9), picker.Value);
				// A form handed in through DateTimeForm closes the picker from its own buttons.
				picker.DateTimeForm = new UIDateTimeForm { FormButtons = DateTimeButtons.Buttons_OKCancel };
				picker.DroppedDown = true;
				Rectangle bar = picker.DateTimeForm.ButtonBar.ElementToContainer();
				// Taps 30 pixels right of the button bar's middle; the test checks only that the
				// dropdown closes.
				host.Tap(new Point(bar.X + bar.Width / 2 + 30, bar.Y + bar.Height / 2));
				Assert.False(picker.DroppedDown);
			}
			// An empty custom format leaves a standard format as it is.
			picker.Format = DateTimePickerFormat.Short;
			picker.CustomFormat = "";
			Assert.Equal(DateTimePickerFormat.Short, picker.Format);
		}

		[Fact]
		public void AProgressBarValueStaysInItsRange()
		{
			UIProgressBar bar = new UIProgressBar { Minimum = 0, Maximum = 50, Step = 20 };
			// With Step 20, two steps reach 40; a third would give 60, which is clamped to Maximum
			// 50.
			bar.PerformStep();
			bar.PerformStep();
			Assert.Equal(40, bar.Value);
			bar.PerformStep();
			Assert.Equal(50, bar.Value);
		}

		[Fact]
		public void TappingACheckBoxOrASwitchTogglesIt()
		{
			UICheckBox box = new UICheckBox { Text = "Check", AutoSize = false, Layout = new ElementLayout(new Rectangle(5, 5, 120, 30)) };
			UISwitchButton sw = new UISwitchButton { AutoSize = false, Layout = new ElementLayout(new Rectangle(5, 50, 60, 30)) };
			using (TestHost host = new TestHost(box, sw))
			{
				int changed = 0;
				box.CheckedChanged += delegate { changed++; };
				host.Tap(box);
				Assert.True(box.Checked);
				host.Tap(box);
				Assert.False(box.Checked);
				// Each tap toggles the box once and raises CheckedChanged once.
				Assert.Equal(2, changed);
				box.ThreeState = true;
				// A three-state box in Indeterminate counts as checked. Moving there from
				// unchecked raises CheckedChanged again, making three.
				box.CheckState = CheckState.Indeterminate;
				Assert.True(box.Checked);
				Assert.Equal(3, changed);
				host.Tap(sw);
				Assert.True(sw.Checked);
			}
		}

		[Fact]
		public void ALookSavedToTheThemeStylesNewElementsOfThatType()
		{
			UIImage styled = new UIImage();
			styled.BackColor = Color.Teal;
			styled.Padding = new Thickness(7);
			// Saving makes this look the default for the type, so UIImage instances created later
			// in the same process start with it, including those in other tests.
			Assert.True(styled.SaveAppearanceToTheme());
			UIImage fresh = new UIImage();
			Assert.Equal(Color.Teal, fresh.BackColor);
			Assert.Equal(new Thickness(7), fresh.Padding);
		}

		[Fact]
		public void AnElementTreeIsWrittenAndReadBack()
		{
			UIPanel panel = new UIPanel { Name = "Root", Padding = new Thickness(4) };
			UIButton b = Button(10, 20);
			b.Name = "Ok";
			b.BackColor = Color.Red;
			panel.Children.Add(b);
			panel.Children.Add(new UIDateTimePicker { Name = "Day", Format = DateTimePickerFormat.Short, RollerForeColor = Color.Blue });
			panel.Children.Add(new UICheckBox { Name = "Tick", Text = "Tick", Checked = true });
			panel.BackgroundImage = new Bitmap(3, 2);
			MemoryStream ms = new MemoryStream();
			// Disposing the writer may also close ms; ToArray still works on a closed
			// MemoryStream.
			using (UIWriter w = new UIWriter(ms, Encoding.UTF8))
				w.Save(panel);
			UIResources images;
			// The tree is read from a copy of the bytes, so it shares nothing with the saved one;
			// images is not checked.
			UIPanel read = (UIPanel)UIReader.Load(new MemoryStream(ms.ToArray()), out images);
			Assert.Equal("Root", read.Name);
			Assert.Equal(new Thickness(4), read.Padding);
			UIButton rb = (UIButton)read.ElementByName("Ok");
			Assert.Equal("B", rb.Text);
			Assert.Equal(b.Layout, rb.Layout);
			// Colours are compared as ARGB because a colour read back need not be a named Color,
			// and Color equality compares names as well as values.
			Assert.Equal(Color.Red.ToArgb(), rb.BackColor.ToArgb());
			Assert.Equal(DateTimePickerFormat.Short, ((UIDateTimePicker)read.ElementByName("Day")).Format);
			Assert.Equal(Color.Blue.ToArgb(), ((UIDateTimePicker)read.ElementByName("Day")).RollerForeColor.ToArgb());
			Assert.True(((UICheckBox)read.ElementByName("Tick")).Checked);
			// Only the background image's size is checked after the round trip.
			Assert.Equal(new Size(3, 2), read.BackgroundImage.Size);
		}
	}
}
