/*
 * Checks rules that hold for every element. Hit testing picks the last-added child covering a
 * point and falls through to the parent. Disabled elements ignore taps and typing. A panel's
 * border and padding shrink its content, while a child's margin places it inside that content.
 */
using System.Drawing;
using Renvaren.UIElements;
using Xunit;

namespace Renvaren.UIElements.Tests
{
	public class RuleTests
	{
		[Fact]
		public void HitTestingFindsTheTopmostChildAndPassesMouseTransparentOnesToTheParent()
		{
			UIPanel panel = new UIPanel { Layout = new ElementLayout(0) };
			UIButton under = new UIButton { Layout = new ElementLayout(new Rectangle(0, 0, 100, 100)) };
			UIButton over = new UIButton { Layout = new ElementLayout(new Rectangle(50, 50, 100, 100)) };
			UIPanel inner = new UIPanel { Layout = new ElementLayout(new Rectangle(0, 150, 100, 100)) };
			UIButton deep = new UIButton { Layout = new ElementLayout(new Rectangle(10, 10, 30, 30)) };
			inner.Children.Add(deep);
			panel.Children.Add(under);
			panel.Children.Add(over);
			panel.Children.Add(inner);
			using (new TestHost(panel))
			{
				// under and over overlap from 50 to 100 on both axes; over was added later and
				// wins there, while (20,20) lies inside under only.
				Assert.Same(over, panel.GetChildAtPoint(new Point(60, 60)));
				Assert.Same(under, panel.GetChildAtPoint(new Point(20, 20)));
				// inner starts at y 150 and deep 10 pixels inside it, so (15,165) falls in deep;
				// the search goes down through nested panels.
				Assert.Same(deep, panel.GetChildAtPoint(new Point(15, 165)));
				// A point that no child covers returns the panel itself.
				Assert.Same(panel, panel.GetChildAtPoint(new Point(200, 20)));
				over.IsHitTestVisible = false;
				// (120,120) lies inside over only, so with over not hit-test visible the point
				// passes to the panel, not to under.
				Assert.Same(panel, panel.GetChildAtPoint(new Point(120, 120)));
			}
		}

		[Fact]
		public void ADisabledElementTakesNoInput()
		{
			UICheckBox box = new UICheckBox { Text = "Off", AutoSize = false, Enabled = false, Layout = new ElementLayout(new Rectangle(5, 5, 100, 30)) };
			UITextBox text = new UITextBox { Text = "a", Enabled = false, Layout = new ElementLayout(new Rectangle(5, 50, 100, 24)) };
			OptionSection s = new OptionSection();
			OptionSwitchButton sw = new OptionSwitchButton { Label = "Sound", Enabled = false };
			s.Items.Add(sw);
			UIOptionView view = new UIOptionView { Layout = new ElementLayout(new Rectangle(5, 100, 200, 100)) };
			view.Sections.Add(s);
			using (TestHost host = new TestHost(box, text, view))
			{
				host.Tap(box);
				Assert.False(box.Checked);
				host.Tap(text);
				// A disabled text box takes no focus, so the typed "b" reaches no element.
				Assert.Null(host.FocusedElement);
				host.Type("b");
				Assert.Equal("a", text.Text);
				host.Tap(sw.RightControl);
				Assert.False(sw.Checked);
			}
		}

		[Fact]
		public void MarginsPlaceAnElementAndPaddingAndBorderShrinkItsContent()
		{
			UIPanel panel = new UIPanel { Layout = new ElementLayout(new Rectangle(0, 0, 200, 200)), Padding = new Thickness(10, 20) };
			panel.BorderThickness = 2;
			UIButton child = new UIButton { Layout = new ElementLayout(HAlignment.Stretch, VAlignment.Top, new Thickness(5), new Size(0, 30)) };
			panel.Children.Add(child);
			using (new TestHost(panel))
			{
				// Border 2 plus padding 10 across and 20 down puts the content origin at (12,22),
				// taking 24 from the width and 44 from the height.
				Assert.Equal(new Rectangle(12, 22, 200 - 24, 200 - 44), panel.ContentRectangle);
				// The child's bounds are relative to the content. Margin 5 gives (5,5), and
				// stretching fills the content width of 176 less 10 for both side margins, at the
				// fixed height of 30.
				Assert.Equal(new Rectangle(5, 5, 200 - 24 - 10, 30), child.Bounds);
				// In container coordinates the content origin is added, giving (12+5, 22+5).
				Assert.Equal(new Point(12 + 5, 22 + 5), child.ElementToContainer().Location);
			}
		}
	}
}
