public sealed partial class MainForm
{
    private void InitializeComponent()
    {
        this.components = new System.ComponentModel.Container();
        this.mainMenu1 = new System.Windows.Forms.MainMenu();
        this.menuItem1 = new System.Windows.Forms.MenuItem();
        this.menuItem2 = new System.Windows.Forms.MenuItem();
        this.menuItemReload = new System.Windows.Forms.MenuItem();
        this.menuItem10 = new System.Windows.Forms.MenuItem();
        this.menuSaveAs = new System.Windows.Forms.MenuItem();
        this.menuItem14 = new System.Windows.Forms.MenuItem();
        this.menuItem3 = new System.Windows.Forms.MenuItem();
        this.menuItemSet = new System.Windows.Forms.MenuItem();
        this.menuItem11 = new System.Windows.Forms.MenuItem();
        this.menuItemRestore = new System.Windows.Forms.MenuItem();
        this.menuItem15 = new System.Windows.Forms.MenuItem();
        this.menuItem4 = new System.Windows.Forms.MenuItem();
        this.menuEnUS = new System.Windows.Forms.MenuItem();
        this.menuEnCA = new System.Windows.Forms.MenuItem();
        this.menuEnGB = new System.Windows.Forms.MenuItem();
        this.menuItem13 = new System.Windows.Forms.MenuItem();
        this.menuItemExit = new System.Windows.Forms.MenuItem();
        this.menuItem5 = new System.Windows.Forms.MenuItem();
        this.menuItemAbout = new System.Windows.Forms.MenuItem();
        this.textCommand = new System.Windows.Forms.TextBox();
        this.buttonTransmit = new System.Windows.Forms.Button();
        this.buttonPreset = new System.Windows.Forms.Button();
        this.textResponse = new System.Windows.Forms.TextBox();
        this.serialPort1 = new System.IO.Ports.SerialPort(this.components);
        this.timer1 = new System.Windows.Forms.Timer();
        this.inputPanel1 = new Microsoft.WindowsCE.Forms.InputPanel();
        this.saveFileDialog1 = new System.Windows.Forms.SaveFileDialog();
        this.SuspendLayout();
        // 
        // mainMenu1
        // 
        this.mainMenu1.MenuItems.Add(this.menuItem1);
        this.mainMenu1.MenuItems.Add(this.menuItem5);
        // 
        // menuItem1
        // 
        this.menuItem1.MenuItems.Add(this.menuItem2);
        this.menuItem1.MenuItems.Add(this.menuItem14);
        this.menuItem1.MenuItems.Add(this.menuItem3);
        this.menuItem1.MenuItems.Add(this.menuItem15);
        this.menuItem1.MenuItems.Add(this.menuItem4);
        this.menuItem1.MenuItems.Add(this.menuItem13);
        this.menuItem1.MenuItems.Add(this.menuItemExit);
        this.menuItem1.Text = "File";
        // 
        // menuItem2
        // 
        this.menuItem2.MenuItems.Add(this.menuItemReload);
        this.menuItem2.MenuItems.Add(this.menuItem10);
        this.menuItem2.MenuItems.Add(this.menuSaveAs);
        this.menuItem2.Text = "Commands";
        this.menuItemReload.Text = "Reload";
        this.menuItem10.Text = "-";
        this.menuSaveAs.Text = "Save As";
        this.menuItem14.Text = "-";
        // 
        // menuItem3
        // 
        this.menuItem3.MenuItems.Add(this.menuItemSet);
        this.menuItem3.MenuItems.Add(this.menuItem11);
        this.menuItem3.MenuItems.Add(this.menuItemRestore);
        this.menuItem3.Text = "Port";
        this.menuItemSet.Text = "Set";
        this.menuItem11.Text = "-";
        this.menuItemRestore.Text = "Restore";
        this.menuItem15.Text = "-";
        // 
        // menuItem4
        // 
        this.menuItem4.MenuItems.Add(this.menuEnUS);
        this.menuItem4.MenuItems.Add(this.menuEnCA);
        this.menuItem4.MenuItems.Add(this.menuEnGB);
        this.menuItem4.Text = "Language";
        this.menuEnUS.Text = "en-US";
        this.menuEnCA.Text = "en-CA";
        this.menuEnGB.Text = "en-GB";
        this.menuItem13.Text = "-";
        this.menuItemExit.Text = "Exit";
        // 
        // menuItem5
        // 
        this.menuItem5.MenuItems.Add(this.menuItemAbout);
        this.menuItem5.Text = "Help";
        this.menuItemAbout.Text = "About";
        // 
        // textCommand
        // 
        this.textCommand.Location = new System.Drawing.Point(3, 3);
        this.textCommand.Size = new System.Drawing.Size(234, 21);
        // 
        // buttonTransmit
        // 
        this.buttonTransmit.Location = new System.Drawing.Point(3, 30);
        this.buttonTransmit.Size = new System.Drawing.Size(114, 24);
        this.buttonTransmit.Text = "Transmit";
        // 
        // buttonPreset
        // 
        this.buttonPreset.Location = new System.Drawing.Point(123, 30);
        this.buttonPreset.Size = new System.Drawing.Size(114, 24);
        this.buttonPreset.Text = "Preset";
        // 
        // textResponse
        // 
        this.textResponse.Location = new System.Drawing.Point(3, 60);
        this.textResponse.Multiline = true;
        this.textResponse.ReadOnly = true;
        this.textResponse.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
        this.textResponse.Size = new System.Drawing.Size(234, 205);
        // 
        // MainForm
        // 
        this.ClientSize = new System.Drawing.Size(240, 268);
        this.Controls.Add(this.textResponse);
        this.Controls.Add(this.buttonPreset);
        this.Controls.Add(this.buttonTransmit);
        this.Controls.Add(this.textCommand);
        this.Menu = this.mainMenu1;
        this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
        this.Text = "Serial terminal";
        this.ResumeLayout(false);
    }
}
