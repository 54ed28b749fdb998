public sealed partial class AboutForm
{
    private void InitializeComponent()
    {
        this.components = new System.ComponentModel.Container();
        this.buttonOK = new System.Windows.Forms.Button();
        this.label1 = new System.Windows.Forms.Label();
        this.label2 = new System.Windows.Forms.Label();
        this.textBox3 = new System.Windows.Forms.TextBox();
        this.label3 = new System.Windows.Forms.Label();
        this.labelTelegram = new System.Windows.Forms.Label();
        this.linkTelegram = new System.Windows.Forms.LinkLabel();
        this.SuspendLayout();
        // 
        // label1
        // 
        this.label1.Location = new System.Drawing.Point(3, 3);
        this.label1.Size = new System.Drawing.Size(234, 20);
        this.label1.Text = "Serial terminal";
        // 
        // label2
        // 
        this.label2.Location = new System.Drawing.Point(3, 26);
        this.label2.Size = new System.Drawing.Size(234, 20);
        this.label2.Text = "Commands over a COM port";
        // 
        // label3
        // 
        this.label3.Location = new System.Drawing.Point(3, 49);
        this.label3.Size = new System.Drawing.Size(234, 20);
        this.label3.Text = "Notes";
        // 
        // textBox3
        // 
        this.textBox3.Location = new System.Drawing.Point(3, 72);
        this.textBox3.Multiline = true;
        this.textBox3.ReadOnly = true;
        this.textBox3.Size = new System.Drawing.Size(234, 100);
        // 
        // labelTelegram
        // 
        this.labelTelegram.Location = new System.Drawing.Point(3, 178);
        this.labelTelegram.Size = new System.Drawing.Size(80, 20);
        this.labelTelegram.Text = "Telegram:";
        // 
        // linkTelegram
        // 
        this.linkTelegram.Location = new System.Drawing.Point(86, 178);
        this.linkTelegram.Size = new System.Drawing.Size(151, 20);
        this.linkTelegram.Text = "Telegram";
        // 
        // buttonOK
        // 
        this.buttonOK.DialogResult = System.Windows.Forms.DialogResult.OK;
        this.buttonOK.Location = new System.Drawing.Point(83, 210);
        this.buttonOK.Size = new System.Drawing.Size(74, 24);
        this.buttonOK.Text = "OK";
        // 
        // AboutForm
        // 
        this.ClientSize = new System.Drawing.Size(240, 240);
        this.Controls.Add(this.buttonOK);
        this.Controls.Add(this.linkTelegram);
        this.Controls.Add(this.labelTelegram);
        this.Controls.Add(this.textBox3);
        this.Controls.Add(this.label3);
        this.Controls.Add(this.label2);
        this.Controls.Add(this.label1);
        this.Text = "About";
        this.ResumeLayout(false);
    }
}
