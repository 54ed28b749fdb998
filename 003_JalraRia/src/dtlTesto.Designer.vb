<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dtlTesto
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
        Me.LblApparecchio = New System.Windows.Forms.Label
        Me.LblInfo = New System.Windows.Forms.Label
        Me.cmdSalva = New Renvaren.Controls.OutlookControls.ImageButton
        Me.cmdAnnulla = New Renvaren.Controls.OutlookControls.ImageButton
        Me.txtDescrizione = New Renvaren.Controls.CommonControls.TouchTextBox
        Me.LblDescrizione = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.MyInput = New Microsoft.WindowsCE.Forms.InputPanel
        Me.SuspendLayout()
        '
        'LblApparecchio
        '
        Me.LblApparecchio.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.LblApparecchio.Location = New System.Drawing.Point(5, 5)
        Me.LblApparecchio.Name = "LblApparecchio"
        Me.LblApparecchio.Size = New System.Drawing.Size(232, 16)
        '
        'LblInfo
        '
        Me.LblInfo.Location = New System.Drawing.Point(2, 30)
        Me.LblInfo.Name = "LblInfo"
        Me.LblInfo.Size = New System.Drawing.Size(236, 36)
        '
        'cmdSalva
        '
        Me.cmdSalva.BackColor = System.Drawing.Color.SeaGreen
        Me.cmdSalva.BorderColor = System.Drawing.Color.DarkGreen
        Me.cmdSalva.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.Ellipsis
        Me.cmdSalva.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.cmdSalva.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.cmdSalva.Location = New System.Drawing.Point(132, 262)
        Me.cmdSalva.Name = "cmdSalva"
        Me.cmdSalva.Size = New System.Drawing.Size(94, 38)
        Me.cmdSalva.TabIndex = 100
        Me.cmdSalva.Text = "Salva"
        '
        'cmdAnnulla
        '
        Me.cmdAnnulla.BackColor = System.Drawing.Color.OrangeRed
        Me.cmdAnnulla.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.Ellipsis
        Me.cmdAnnulla.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.cmdAnnulla.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.cmdAnnulla.Location = New System.Drawing.Point(16, 262)
        Me.cmdAnnulla.Name = "cmdAnnulla"
        Me.cmdAnnulla.Size = New System.Drawing.Size(95, 38)
        Me.cmdAnnulla.TabIndex = 99
        Me.cmdAnnulla.Text = "Annulla"
        '
        'txtDescrizione
        '
        Me.txtDescrizione.BorderCornerSize = 2
        Me.txtDescrizione.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.Flat3D
        Me.txtDescrizione.DefaultTextFont = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.txtDescrizione.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.txtDescrizione.Location = New System.Drawing.Point(11, 90)
        Me.txtDescrizione.Multiline = True
        Me.txtDescrizione.Name = "txtDescrizione"
        Me.txtDescrizione.RealSelectionLength = 0
        Me.txtDescrizione.RealSelectionStart = 0
        Me.txtDescrizione.Size = New System.Drawing.Size(215, 92)
        Me.txtDescrizione.TabIndex = 102
        '
        'LblDescrizione
        '
        Me.LblDescrizione.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblDescrizione.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblDescrizione.Location = New System.Drawing.Point(16, 74)
        Me.LblDescrizione.Name = "LblDescrizione"
        Me.LblDescrizione.Size = New System.Drawing.Size(54, 13)
        Me.LblDescrizione.Text = "Descrizione"
        '
        'dtlTesto
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.Controls.Add(Me.txtDescrizione)
        Me.Controls.Add(Me.LblDescrizione)
        Me.Controls.Add(Me.LblApparecchio)
        Me.Controls.Add(Me.LblInfo)
        Me.Controls.Add(Me.cmdSalva)
        Me.Controls.Add(Me.cmdAnnulla)
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "dtlTesto"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LblApparecchio As System.Windows.Forms.Label
    Friend WithEvents LblInfo As System.Windows.Forms.Label
    Friend WithEvents cmdSalva As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents cmdAnnulla As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents txtDescrizione As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents LblDescrizione As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents MyInput As Microsoft.WindowsCE.Forms.InputPanel
End Class
