/*
 * Hosts elements in a real 240x320 form. It drives them by calling the control's mouse and key
 * handlers directly, so all coordinates are in the host's own client space. Parallel test runs are
 * disabled for the whole assembly, so tests run one at a time.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Renvaren.UIElements;
using Renvaren.UIElements.Controls;

[assembly: Xunit.CollectionBehavior(DisableTestParallelization = true)]

namespace Renvaren.UIElements.Tests
{
	/// <summary>A shown form with an element host that the tests tap, drag and type on.</summary>
	public class TestHost : UIElementPanelControl, IDisposable
	{
		readonly Form m_form = new Form { ClientSize = new Size(240, 320) };

		public TestHost(params UIElement[] elements)
		{
			Dock = DockStyle.Fill;
			// Layout is held back while the children are added and resumed once the host is on the
			// form.
			SuspendElementLayout();
			foreach (UIElement e in elements)
				Children.Add(e);
			m_form.Controls.Add(this);
			ResumeElementLayout(false);
			m_form.Show();
			// Lets the form finish showing, so layout has run before a test reads sizes or
			// positions.
			Application.DoEvents();
		}

		public void Down(Point p) { OnMouseDown(new MouseEventArgs(MouseButtons.Left, 1, p.X, p.Y, 0)); }
		/// <summary>
		/// new hides the inherited Move member of the same name.
		/// </summary>
		public new void Move(Point p) { OnMouseMove(new MouseEventArgs(MouseButtons.Left, 0, p.X, p.Y, 0)); }
		public void Up(Point p) { OnMouseUp(new MouseEventArgs(MouseButtons.Left, 1, p.X, p.Y, 0)); }

		public void Tap(Point p)
		{
			// A tap is a press and a release at the same point, with no move between them.
			Down(p);
			Up(p);
		}

		/// <summary>Taps the middle of the element.</summary>
		public void Tap(UIElement e)
		{
			Rectangle r = e.ElementToContainer();
			Tap(new Point(r.X + r.Width / 2, r.Y + r.Height / 2));
		}

		public void Type(string s)
		{
			foreach (char c in s)
				OnKeyPress(new KeyPressEventArgs(c));
		}

		public void Key(Keys k)
		{
			OnKeyDown(new KeyEventArgs(k));
			OnKeyUp(new KeyEventArgs(k));
		}

		public new void Dispose()
		{
			// Disposing the form also disposes this host, because the host is one of the form's
			// controls.
			m_form.Dispose();
		}
	}
}
