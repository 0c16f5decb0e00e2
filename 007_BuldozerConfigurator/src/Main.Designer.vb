<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Main
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main))
        Me.btn_save = New System.Windows.Forms.Button()
        Me.opt_low = New System.Windows.Forms.RadioButton()
        Me.opt_standard = New System.Windows.Forms.RadioButton()
        Me.opt_high = New System.Windows.Forms.RadioButton()
        Me.opt_veryHigh = New System.Windows.Forms.RadioButton()
        Me.opt_Ultra = New System.Windows.Forms.RadioButton()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.help = New System.Windows.Forms.Button()
        Me.lb_applyTo = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.l_pdrive = New System.Windows.Forms.Label()
        Me.opt_default = New System.Windows.Forms.RadioButton()
        Me.Config_description = New System.Windows.Forms.Label()
        Me.UseGamePath = New System.Windows.Forms.CheckBox()
        Me.BuldozerPath = New System.Windows.Forms.TextBox()
        Me.ButtonBrowse = New System.Windows.Forms.Button()
        Me.BuldozerPathBrowser = New System.Windows.Forms.OpenFileDialog()
        Me.SuspendLayout()
        '
        'btn_save
        '
        Me.btn_save.Location = New System.Drawing.Point(12, 266)
        Me.btn_save.Name = "btn_save"
        Me.btn_save.Size = New System.Drawing.Size(356, 25)
        Me.btn_save.TabIndex = 31
        Me.btn_save.Text = "Apply configuration"
        Me.btn_save.UseVisualStyleBackColor = True
        '
        'opt_low
        '
        Me.opt_low.AutoSize = True
        Me.opt_low.Location = New System.Drawing.Point(306, 183)
        Me.opt_low.Name = "opt_low"
        Me.opt_low.Size = New System.Drawing.Size(45, 17)
        Me.opt_low.TabIndex = 29
        Me.opt_low.Text = "Low"
        Me.opt_low.UseVisualStyleBackColor = True
        '
        'opt_standard
        '
        Me.opt_standard.AutoSize = True
        Me.opt_standard.Checked = True
        Me.opt_standard.Location = New System.Drawing.Point(306, 160)
        Me.opt_standard.Name = "opt_standard"
        Me.opt_standard.Size = New System.Drawing.Size(68, 17)
        Me.opt_standard.TabIndex = 28
        Me.opt_standard.TabStop = True
        Me.opt_standard.Text = "Standard"
        Me.opt_standard.UseVisualStyleBackColor = True
        '
        'opt_high
        '
        Me.opt_high.AutoSize = True
        Me.opt_high.Location = New System.Drawing.Point(306, 137)
        Me.opt_high.Name = "opt_high"
        Me.opt_high.Size = New System.Drawing.Size(47, 17)
        Me.opt_high.TabIndex = 27
        Me.opt_high.Text = "High"
        Me.opt_high.UseVisualStyleBackColor = True
        '
        'opt_veryHigh
        '
        Me.opt_veryHigh.AutoSize = True
        Me.opt_veryHigh.Location = New System.Drawing.Point(306, 114)
        Me.opt_veryHigh.Name = "opt_veryHigh"
        Me.opt_veryHigh.Size = New System.Drawing.Size(69, 17)
        Me.opt_veryHigh.TabIndex = 26
        Me.opt_veryHigh.Text = "Very high"
        Me.opt_veryHigh.UseVisualStyleBackColor = True
        '
        'opt_Ultra
        '
        Me.opt_Ultra.AutoSize = True
        Me.opt_Ultra.Location = New System.Drawing.Point(306, 91)
        Me.opt_Ultra.Name = "opt_Ultra"
        Me.opt_Ultra.Size = New System.Drawing.Size(47, 17)
        Me.opt_Ultra.TabIndex = 25
        Me.opt_Ultra.Text = "Ultra"
        Me.opt_Ultra.UseVisualStyleBackColor = True
        '
        'help
        '
        Me.help.BackgroundImage = My.Resources.ico_help
        Me.help.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.help.Font = New System.Drawing.Font("Consolas", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.help.Location = New System.Drawing.Point(375, 266)
        Me.help.Margin = New System.Windows.Forms.Padding(0)
        Me.help.Name = "help"
        Me.help.Size = New System.Drawing.Size(25, 25)
        Me.help.TabIndex = 32
        Me.ToolTip1.SetToolTip(Me.help, "View online help")
        Me.help.UseVisualStyleBackColor = True
        '
        'lb_applyTo
        '
        Me.lb_applyTo.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.lb_applyTo.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.lb_applyTo.FormattingEnabled = True
        Me.lb_applyTo.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.lb_applyTo.Items.AddRange(New Object() {"Object Builder and Terrain Builder", "Object Builder only", "Terrain Builder only"})
        Me.lb_applyTo.Location = New System.Drawing.Point(15, 38)
        Me.lb_applyTo.MaxDropDownItems = 3
        Me.lb_applyTo.Name = "lb_applyTo"
        Me.lb_applyTo.Size = New System.Drawing.Size(288, 21)
        Me.lb_applyTo.TabIndex = 34
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(137, 13)
        Me.Label1.TabIndex = 33
        Me.Label1.Text = "Apply this configuration to..."
        '
        'l_pdrive
        '
        Me.l_pdrive.Image = My.Resources.taskFailed_ca
        Me.l_pdrive.Location = New System.Drawing.Point(365, 9)
        Me.l_pdrive.Name = "l_pdrive"
        Me.l_pdrive.Size = New System.Drawing.Size(32, 32)
        Me.l_pdrive.TabIndex = 35
        '
        'opt_default
        '
        Me.opt_default.AutoSize = True
        Me.opt_default.Location = New System.Drawing.Point(306, 68)
        Me.opt_default.Name = "opt_default"
        Me.opt_default.Size = New System.Drawing.Size(90, 17)
        Me.opt_default.TabIndex = 36
        Me.opt_default.Text = "Default (Ultra)"
        Me.opt_default.UseVisualStyleBackColor = True
        '
        'Config_description
        '
        Me.Config_description.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Config_description.Font = New System.Drawing.Font("Lucida Console", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Config_description.ForeColor = System.Drawing.Color.White
        Me.Config_description.Image = My.Resources.img_prev5
        Me.Config_description.ImageAlign = System.Drawing.ContentAlignment.TopRight
        Me.Config_description.Location = New System.Drawing.Point(12, 68)
        Me.Config_description.Name = "Config_description"
        Me.Config_description.Size = New System.Drawing.Size(288, 132)
        Me.Config_description.TabIndex = 37
        Me.Config_description.Text = "Label2"
        Me.Config_description.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'UseGamePath
        '
        Me.UseGamePath.AutoSize = True
        Me.UseGamePath.Location = New System.Drawing.Point(14, 205)
        Me.UseGamePath.Name = "UseGamePath"
        Me.UseGamePath.Size = New System.Drawing.Size(261, 17)
        Me.UseGamePath.TabIndex = 38
        Me.UseGamePath.Text = "Use Buldozer from the install directory of the game"
        Me.UseGamePath.UseVisualStyleBackColor = True
        '
        'BuldozerPath
        '
        Me.BuldozerPath.Location = New System.Drawing.Point(12, 229)
        Me.BuldozerPath.Name = "BuldozerPath"
        Me.BuldozerPath.Size = New System.Drawing.Size(356, 20)
        Me.BuldozerPath.TabIndex = 39
        '
        'ButtonBrowse
        '
        Me.ButtonBrowse.BackgroundImage = My.Resources.folder
        Me.ButtonBrowse.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ButtonBrowse.Location = New System.Drawing.Point(375, 226)
        Me.ButtonBrowse.Name = "ButtonBrowse"
        Me.ButtonBrowse.Size = New System.Drawing.Size(23, 25)
        Me.ButtonBrowse.TabIndex = 40
        Me.ButtonBrowse.UseVisualStyleBackColor = True
        '
        'BuldozerPathBrowser
        '
        Me.BuldozerPathBrowser.FileName = "Buldozer.exe"
        Me.BuldozerPathBrowser.Filter = "buldozer.exe|buldozer.exe|Game exe (arma3.exe)|Arma3.exe"
        '
        'Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(409, 303)
        Me.Controls.Add(Me.ButtonBrowse)
        Me.Controls.Add(Me.BuldozerPath)
        Me.Controls.Add(Me.UseGamePath)
        Me.Controls.Add(Me.Config_description)
        Me.Controls.Add(Me.opt_default)
        Me.Controls.Add(Me.l_pdrive)
        Me.Controls.Add(Me.btn_save)
        Me.Controls.Add(Me.opt_low)
        Me.Controls.Add(Me.opt_standard)
        Me.Controls.Add(Me.opt_high)
        Me.Controls.Add(Me.opt_veryHigh)
        Me.Controls.Add(Me.opt_Ultra)
        Me.Controls.Add(Me.lb_applyTo)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.help)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Main"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Buldozer Configurator"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btn_save As System.Windows.Forms.Button
    Friend WithEvents opt_low As System.Windows.Forms.RadioButton
    Friend WithEvents opt_standard As System.Windows.Forms.RadioButton
    Friend WithEvents opt_high As System.Windows.Forms.RadioButton
    Friend WithEvents opt_veryHigh As System.Windows.Forms.RadioButton
    Friend WithEvents opt_Ultra As System.Windows.Forms.RadioButton
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents help As System.Windows.Forms.Button
    Friend WithEvents lb_applyTo As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents l_pdrive As System.Windows.Forms.Label
    Friend WithEvents opt_default As System.Windows.Forms.RadioButton
    Friend WithEvents Config_description As System.Windows.Forms.Label
    Friend WithEvents UseGamePath As System.Windows.Forms.CheckBox
    Friend WithEvents BuldozerPath As System.Windows.Forms.TextBox
    Friend WithEvents ButtonBrowse As System.Windows.Forms.Button
    Friend WithEvents BuldozerPathBrowser As System.Windows.Forms.OpenFileDialog
End Class
