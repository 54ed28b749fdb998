/*
 * Checks the serial terminal's main window and how XmlController.StartBuildTree loads Commands.xml
 * from the test's base folder. A good file should leave the state loaded and not dirty. A missing
 * or malformed file should give an empty Commands root, with the state not loaded and dirty. The
 * theory changes the shipped file and restores it afterwards.
 */
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using System.Xml;
using Xunit;

public class SerialTerminalTests
{
    static readonly string CommandFile = Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "Commands.xml");

    static XmlDocument Tree(XmlController controller)
    {
        // Reads the private instance field xDoc by reflection; if that field is renamed, GetField
        // gives null and this throws.
        return (XmlDocument)typeof(XmlController).GetField("xDoc", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(controller);
    }

    [Fact]
    public void MainWindowOpensWithItsControlsCenteredOnScreen()
    {
        using (var form = new MainForm())
        {
            form.Show();
            Assert.Equal(2, form.Controls.OfType<Button>().Count());
            Assert.Equal(2, form.Controls.OfType<TextBox>().Count());
            Assert.Equal(new[] { "File", "Help" }, form.Menu.MenuItems.Cast<MenuItem>().Select(m => m.Text));
            var area = Screen.PrimaryScreen.WorkingArea;
            // The working area's spare width and height, halved with integer division, are
            // expected to give Left and Top exactly.
            Assert.Equal((area.Width - form.Width) / 2, form.Left);
            Assert.Equal((area.Height - form.Height) / 2, form.Top);
        }
    }

    [Fact]
    public void StartBuildTreeLoadsTheShippedCommandFile()
    {
        var state = new AppState();
        var controller = new XmlController(new Settings(), state);
        controller.StartBuildTree();
        Assert.Equal("Commands", Tree(controller).DocumentElement.Name);
        Assert.True(state.IsLoaded);
        Assert.False(state.IsDirty);
    }

    [Theory]
    [InlineData(null)]
    [InlineData("<Commands")]
    public void StartBuildTreeStartsAnEmptyTreeWhenTheFileIsMissingOrBad(string content)
    {
        // The file is read before the try, so if the shipped file is missing the test fails here
        // and the finally block writes nothing.
        string shipped = File.ReadAllText(CommandFile);
        try
        {
            if (content == null)
                File.Delete(CommandFile);
            else
                File.WriteAllText(CommandFile, content);
            var state = new AppState();
            var controller = new XmlController(new Settings(), state);
            controller.StartBuildTree();
            Assert.Equal("Commands", Tree(controller).DocumentElement.Name);
            Assert.False(Tree(controller).DocumentElement.HasChildNodes);
            Assert.False(state.IsLoaded);
            Assert.True(state.IsDirty);
        }
        finally
        {
            // Restores the shipped file even when an assertion fails, so other tests see it
            // unchanged.
            File.WriteAllText(CommandFile, shipped);
        }
    }
}
