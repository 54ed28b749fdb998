public sealed partial class ValueDialog
{
    private void InitializeComponent()
    {
        this.components = new System.ComponentModel.Container();
        this.PromptLabel = new System.Windows.Forms.Label();
        this.ValueInput = new System.Windows.Forms.NumericUpDown();
        this.buttonOk = new System.Windows.Forms.Button();
        this.button1 = new System.Windows.Forms.Button();
        this.SuspendLayout();
        // 
        // PromptLabel
        // 
        this.PromptLabel.Location = new System.Drawing.Point(3, 3);
        this.PromptLabel.Size = new System.Drawing.Size(194, 20);
        this.PromptLabel.Text = "Value:";
        // 
        // ValueInput
        // 
        this.ValueInput.Location = new System.Drawing.Point(3, 26);
        this.ValueInput.Size = new System.Drawing.Size(194, 22);
        // 
        // buttonOk
        // 
        this.buttonOk.DialogResult = System.Windows.Forms.DialogResult.OK;
        this.buttonOk.Location = new System.Drawing.Point(3, 56);
        this.buttonOk.Size = new System.Drawing.Size(94, 24);
        this.buttonOk.Text = "OK";
        // 
        // button1
        // 
        this.button1.DialogResult = System.Windows.Forms.DialogResult.Cancel;
        this.button1.Location = new System.Drawing.Point(103, 56);
        this.button1.Size = new System.Drawing.Size(94, 24);
        this.button1.Text = "Cancel";
        // 
        // ValueDialog
        // 
        this.ClientSize = new System.Drawing.Size(200, 84);
        this.Controls.Add(this.button1);
        this.Controls.Add(this.buttonOk);
        this.Controls.Add(this.ValueInput);
        this.Controls.Add(this.PromptLabel);
        this.Text = "Value";
        this.ResumeLayout(false);
    }
}
