// Example of the UI element library: a form with an option view (a section with a label, a text
// box, radio boxes and a switch button) above a list view.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Renvaren.UIElements;
using Renvaren.UIElements.Controls;

static class Program
{
	/// <summary>
	/// Windows Forms needs the UI thread to be single-threaded apartment.
	/// </summary>
	[STAThread]
	static void Main()
	{
		Form form = new Form { Text = "UI elements", ClientSize = new Size(240, 320) };
		UIElementPanelControl host = new UIElementPanelControl { Dock = DockStyle.Fill };
		// Holds back element layout while the option view and the list are built. The single
		// ResumeElementLayout below brings the count back to zero, lays out every panel once and
		// repaints.
		host.SuspendElementLayout();

		UIOptionView options = new UIOptionView();
		options.Layout = new ElementLayout(HAlignment.Stretch, VAlignment.Top, 2, 2, 2, 0, 0, 190);
		options.LabelForeColor = Color.OrangeRed;
		options.RowColor = Color.PeachPuff;
		OptionSection section = new OptionSection { Text = "Settings" };
		section.Items.Add(new OptionLabel { Label = "Version", Text = "1.0" });
		section.Items.Add(new OptionTextBox { Label = "Name", Text = "Mario" });
		section.Items.Add(new OptionRadioBox { Text = "Printer", Checked = true });
		section.Items.Add(new OptionRadioBox { Text = "Screen" });
		OptionSwitchButton sound = new OptionSwitchButton { Label = "Sound" };
		section.Items.Add(sound);
		options.Sections.Add(section);
		host.Children.Add(options);

		UIListView list = new UIListView();
		list.Layout = new ElementLayout(HAlignment.Stretch, VAlignment.Stretch, 2, 196, 2, 2, 0, 0);
		list.DataSource = new List<string> { "Monday", "Tuesday", "Wednesday", "Thursday", "Friday", "Saturday", "Sunday" };
		host.Children.Add(list);

		form.Controls.Add(host);
		// Runs after the host has joined the form. The false argument leaves scroll positions as
		// they are rather than moving them back inside their documents.
		host.ResumeElementLayout(false);
		sound.Checked = true;
		list.SelectedIndex = 2;
		// The handler is attached after SelectedIndex is set to 2, so that first selection does
		// not change the form's title.
		list.SelectedIndexChanged += delegate { form.Text = "Picked " + list.SelectedItem; };
		Application.Run(form);
	}
}
