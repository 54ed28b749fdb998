<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fStart
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PctLogo = New System.Windows.Forms.PictureBox
        Me.TmrLoad = New System.Windows.Forms.Timer
        Me.Lbl = New System.Windows.Forms.Label
        Me.LblData = New System.Windows.Forms.Label
        Me.PBStart = New Renvaren.Controls.ProgressBar.ProgressBar
        Me.SuspendLayout()
        '
        'PctLogo
        '
        Me.PctLogo.Location = New System.Drawing.Point(1, 1)
        Me.PctLogo.Name = "PctLogo"
        Me.PctLogo.Size = New System.Drawing.Size(240, 88)
        Me.PctLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'TmrLoad
        '
        Me.TmrLoad.Interval = 700
        '
        'Lbl
        '
        Me.Lbl.ForeColor = System.Drawing.Color.MidnightBlue
        Me.Lbl.Location = New System.Drawing.Point(99, 97)
        Me.Lbl.Name = "Lbl"
        Me.Lbl.Size = New System.Drawing.Size(138, 19)
        Me.Lbl.Text = "VERSIONE:"
        Me.Lbl.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LblData
        '
        Me.LblData.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.LblData.ForeColor = System.Drawing.Color.MidnightBlue
        Me.LblData.Location = New System.Drawing.Point(3, 170)
        Me.LblData.Name = "LblData"
        Me.LblData.Size = New System.Drawing.Size(234, 46)
        Me.LblData.Text = "..."
        Me.LblData.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'PBStart
        '
        Me.PBStart.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PBStart.BackgroundColor = System.Drawing.SystemColors.Window
        Me.PBStart.BackgroundGradientColor = New Renvaren.Controls.ProgressBar.GradientColor(System.Drawing.Color.Gainsboro, System.Drawing.Color.Transparent, System.Drawing.Color.Transparent, System.Drawing.Color.LightGray, 50, 50, Renvaren.Controls.ProgressBar.FillDirection.Horizontal)
        Me.PBStart.BarColor = System.Drawing.Color.MidnightBlue
        Me.PBStart.BorderColor = System.Drawing.Color.MidnightBlue
        Me.PBStart.BorderStyle = Renvaren.Controls.ProgressBar.ProgressBarBorderStyle.Flat
        Me.PBStart.Location = New System.Drawing.Point(28, 222)
        Me.PBStart.Name = "PBStart"
        Me.PBStart.Size = New System.Drawing.Size(184, 18)
        Me.PBStart.TabIndex = 4
        Me.PBStart.Text = "0%"
        Me.PBStart.Visible = False
        '
        'fStart
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.PBStart)
        Me.Controls.Add(Me.LblData)
        Me.Controls.Add(Me.Lbl)
        Me.Controls.Add(Me.PctLogo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "fStart"
        Me.Text = "Money Palm"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PctLogo As System.Windows.Forms.PictureBox
    Friend WithEvents TmrLoad As System.Windows.Forms.Timer
    Friend WithEvents Lbl As System.Windows.Forms.Label
    Friend WithEvents LblData As System.Windows.Forms.Label
    Friend WithEvents PBStart As Renvaren.Controls.ProgressBar.ProgressBar
End Class
