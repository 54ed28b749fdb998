/*
 * Lays out UIOptionView sections in a TestHost and checks where rows are placed and what tapping
 * them does. Text rows switch into and out of edit mode, a page row opens its own view and comes
 * back with the picked text, and a switch row toggles. RowCentre works out a tap point from an
 * item's stored position and height.
 */
using System.Drawing;
using Renvaren.UIElements;
using Xunit;

namespace Renvaren.UIElements.Tests
{
	public class OptionViewTests
	{
		/// <summary>
		/// Stretches the view over the whole host with zero margins and gives it one section.
		/// </summary>
		static UIOptionView View(OptionSection s)
		{
			UIOptionView v = new UIOptionView();
			v.Layout = new ElementLayout(HAlignment.Stretch, VAlignment.Stretch, 0, 0, 0, 0, 0, 0);
			v.Sections.Add(s);
			return v;
		}

		/// <summary>
		/// m_position is a document offset, so the scroll position is subtracted before the row
		/// goes to container coordinates; the point is a third of the way across and halfway down.
		/// </summary>
		static Point RowCentre(UIOptionView v, OptionItem item)
		{
			v.ItemBounds(item);
			Rectangle r = v.ContentToContainer(new Rectangle(0, item.m_position - v.ScrollPosition.Y, v.ContentSize.Width, item.m_height));
			return new Point(r.X + r.Width / 3, r.Y + r.Height / 2);
		}

		[Fact]
		public void RowsFollowEachOtherUnderTheSectionTitle()
		{
			OptionSection s = new OptionSection { Text = "General" };
			OptionLabel a = new OptionLabel { Label = "Version", Text = "1.0" };
			OptionLabel b = new OptionLabel { Label = "Serial", Text = "-" };
			s.Items.Add(a);
			s.Items.Add(b);
			UIOptionView v = View(s);
			using (new TestHost(v))
			{
				// The section's own height is its title area, so the first row starts just below
				// it and each later row starts at the previous row's Bottom.
				Assert.Equal(s.m_height, a.m_position);
				Assert.True(a.m_height > 0);
				Assert.Equal(a.Bottom, b.m_position);
				// The document ends DPIScaleX(4) pixels below the last row.
				Assert.Equal(b.Bottom + Constants.DPIScaleX(4), v.DocumentSize.Height);
			}
		}

		[Fact]
		public void TappingATextRowEditsItsValueAndTheNextTapKeepsIt()
		{
			OptionSection s = new OptionSection();
			OptionTextBox port = new OptionTextBox { Label = "Printer port", Text = "2" };
			OptionLabel other = new OptionLabel { Label = "Other", Text = "x" };
			s.Items.Add(port);
			s.Items.Add(other);
			UIOptionView v = View(s);
			string changed = null;
			v.ItemChanged += (o, e) => changed = ((OptionLabel)e.Item).Text;
			using (TestHost host = new TestHost(v))
			{
				host.Tap(RowCentre(v, port));
				Assert.True(port.EditMode);
				Assert.Same(port.TextBoxElement, host.FocusedElement);
				// The backspace removes the initial "2", so the field holds just "7".
				host.Type("\b7");
				Assert.Equal("7", port.Text);

				// Tapping another row ends editing; the typed text stays, and ItemChanged carries
				// it.
				host.Tap(RowCentre(v, other));
				Assert.False(port.EditMode);
				Assert.Equal("7", port.Text);
				Assert.Equal("7", changed);
			}
		}

		[Fact]
		public void APagePickCopiesTheChoiceToThePageRowAndGoesBack()
		{
			OptionSection choices = new OptionSection { Text = "Pick" };
			OptionRadioBox mpp = new OptionRadioBox { Text = "MPP", ModifyParentsText = true, AutoBackOnPrevPage = true };
			OptionRadioBox ap = new OptionRadioBox { Text = "AP", ModifyParentsText = true, AutoBackOnPrevPage = true };
			choices.Items.Add(mpp);
			choices.Items.Add(ap);
			OptionPage page = new OptionPage { Label = "Printer", Text = "AP" };
			page.Sections.Add(choices);
			OptionSection s = new OptionSection();
			s.Items.Add(page);
			UIOptionView v = View(s);
			using (TestHost host = new TestHost(v))
			{
				host.Tap(RowCentre(v, page));
				// The page's sections get their own view, reached through Owner. Opening it hides
				// the first view, and the choice matching the page row's text "AP" starts checked.
				UIOptionView pageView = page.Sections.Owner;
				Assert.False(v.Visible);
				Assert.True(ap.Checked);

				// With ModifyParentsText and AutoBackOnPrevPage, a pick writes its text into the
				// page row, unchecks the other choice and shows the first view again.
				host.Tap(RowCentre(pageView, mpp));
				Assert.True(v.Visible);
				Assert.Equal("MPP", page.Text);
				Assert.True(mpp.Checked);
				Assert.False(ap.Checked);
			}
		}

		[Fact]
		public void TappingASwitchRowTogglesIt()
		{
			OptionSection s = new OptionSection();
			OptionSwitchButton sw = new OptionSwitchButton { Label = "Debug" };
			s.Items.Add(sw);
			UIOptionView v = View(s);
			using (TestHost host = new TestHost(v))
			{
				Rectangle c = sw.RightControl.ElementToContainer();
				// Tapping the switch control itself turns it on.
				host.Tap(new Point(c.X + c.Width / 2, c.Y + c.Height / 2));
				Assert.True(sw.Checked);
				// A further tap at the point RowCentre gives is expected to leave the switch on.
				host.Tap(RowCentre(v, sw));
				Assert.True(sw.Checked);
			}
		}
	}
}
