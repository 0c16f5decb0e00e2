<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class update_game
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(update_game))
        Me.pb_process = New System.Windows.Forms.ProgressBar()
        Me.rtb_log = New System.Windows.Forms.RichTextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.l_d_ver = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.l_d_date = New System.Windows.Forms.Label()
        Me.l_d_dirDesc = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.b_cancel = New System.Windows.Forms.Button()
        Me.b_hide = New System.Windows.Forms.Button()
        Me.CB_playSound = New System.Windows.Forms.CheckBox()
        Me.l_d_dir = New System.Windows.Forms.Label()
        Me.l_d_dirSize = New System.Windows.Forms.Label()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.notificationIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.Label4 = New System.Windows.Forms.Label()
        Me.l_step = New System.Windows.Forms.Label()
        Me.refresh_ui = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.l_branch = New System.Windows.Forms.Label()
        Me.refresh_downsteam = New System.Windows.Forms.Timer(Me.components)
        Me.l_speed = New System.Windows.Forms.Label()
        Me.l_download = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'pb_process
        '
        Me.pb_process.BackColor = System.Drawing.Color.LightGray
        Me.pb_process.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.pb_process.ForeColor = System.Drawing.Color.FromArgb(CType(CType(195, Byte), Integer), CType(CType(129, Byte), Integer), CType(CType(19, Byte), Integer))
        Me.pb_process.Location = New System.Drawing.Point(12, 331)
        Me.pb_process.Name = "pb_process"
        Me.pb_process.Size = New System.Drawing.Size(785, 20)
        Me.pb_process.Step = 1
        Me.pb_process.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.pb_process.TabIndex = 5
        '
        'rtb_log
        '
        Me.rtb_log.BackColor = System.Drawing.Color.White
        Me.rtb_log.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.rtb_log.Font = New System.Drawing.Font("Segoe UI", 8.25!)
        Me.rtb_log.Location = New System.Drawing.Point(0, 84)
        Me.rtb_log.Name = "rtb_log"
        Me.rtb_log.ReadOnly = True
        Me.rtb_log.Size = New System.Drawing.Size(809, 241)
        Me.rtb_log.TabIndex = 4
        Me.rtb_log.Text = ""
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(84, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Current version: "
        '
        'l_d_ver
        '
        Me.l_d_ver.AutoSize = True
        Me.l_d_ver.Location = New System.Drawing.Point(93, 9)
        Me.l_d_ver.Name = "l_d_ver"
        Me.l_d_ver.Size = New System.Drawing.Size(67, 13)
        Me.l_d_ver.TabIndex = 7
        Me.l_d_ver.Text = "<VERSION>"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 33)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(82, 13)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Date of version:"
        '
        'l_d_date
        '
        Me.l_d_date.AutoSize = True
        Me.l_d_date.Location = New System.Drawing.Point(93, 33)
        Me.l_d_date.Name = "l_d_date"
        Me.l_d_date.Size = New System.Drawing.Size(48, 13)
        Me.l_d_date.TabIndex = 9
        Me.l_d_date.Text = "<DATE>"
        '
        'l_d_dirDesc
        '
        Me.l_d_dirDesc.AutoSize = True
        Me.l_d_dirDesc.Location = New System.Drawing.Point(508, 9)
        Me.l_d_dirDesc.Name = "l_d_dirDesc"
        Me.l_d_dirDesc.Size = New System.Drawing.Size(76, 13)
        Me.l_d_dirDesc.TabIndex = 10
        Me.l_d_dirDesc.Text = "Root directory:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(508, 33)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(58, 13)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "Download:"
        '
        'b_cancel
        '
        Me.b_cancel.Location = New System.Drawing.Point(627, 357)
        Me.b_cancel.Name = "b_cancel"
        Me.b_cancel.Size = New System.Drawing.Size(170, 25)
        Me.b_cancel.TabIndex = 13
        Me.b_cancel.Text = "&Cancel and Exit"
        Me.b_cancel.UseVisualStyleBackColor = True
        '
        'b_hide
        '
        Me.b_hide.Location = New System.Drawing.Point(451, 357)
        Me.b_hide.Name = "b_hide"
        Me.b_hide.Size = New System.Drawing.Size(170, 25)
        Me.b_hide.TabIndex = 14
        Me.b_hide.Text = "&Send to notification zone"
        Me.b_hide.UseVisualStyleBackColor = True
        '
        'CB_playSound
        '
        Me.CB_playSound.AutoSize = True
        Me.CB_playSound.Location = New System.Drawing.Point(12, 362)
        Me.CB_playSound.Name = "CB_playSound"
        Me.CB_playSound.Size = New System.Drawing.Size(149, 17)
        Me.CB_playSound.TabIndex = 15
        Me.CB_playSound.Text = "Play sound when it's done"
        Me.CB_playSound.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CB_playSound.UseVisualStyleBackColor = True
        '
        'l_d_dir
        '
        Me.l_d_dir.AutoEllipsis = True
        Me.l_d_dir.Location = New System.Drawing.Point(591, 9)
        Me.l_d_dir.Name = "l_d_dir"
        Me.l_d_dir.Size = New System.Drawing.Size(206, 13)
        Me.l_d_dir.TabIndex = 16
        Me.l_d_dir.Text = "<PATH>"
        '
        'l_d_dirSize
        '
        Me.l_d_dirSize.AutoSize = True
        Me.l_d_dirSize.Location = New System.Drawing.Point(759, 299)
        Me.l_d_dirSize.Name = "l_d_dirSize"
        Me.l_d_dirSize.Size = New System.Drawing.Size(43, 13)
        Me.l_d_dirSize.TabIndex = 17
        Me.l_d_dirSize.Text = "<SIZE>"
        Me.l_d_dirSize.Visible = False
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Enabled = False
        Me.CheckBox1.Location = New System.Drawing.Point(167, 362)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(146, 17)
        Me.CheckBox1.TabIndex = 18
        Me.CheckBox1.Text = "Clean cache and settings"
        Me.CheckBox1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBox1.UseVisualStyleBackColor = True
        Me.CheckBox1.Visible = False
        '
        'notificationIcon
        '
        Me.notificationIcon.BalloonTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.notificationIcon.BalloonTipTitle = "Game Updater"
        Me.notificationIcon.Icon = CType(resources.GetObject("notificationIcon.Icon"), System.Drawing.Icon)
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(3, 57)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(44, 13)
        Me.Label4.TabIndex = 19
        Me.Label4.Text = "Branch:"
        '
        'l_step
        '
        Me.l_step.Location = New System.Drawing.Point(591, 57)
        Me.l_step.Name = "l_step"
        Me.l_step.Size = New System.Drawing.Size(206, 13)
        Me.l_step.TabIndex = 20
        Me.l_step.Text = "<STEP>"
        '
        'refresh_ui
        '
        Me.refresh_ui.Enabled = True
        Me.refresh_ui.Interval = 5000
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(508, 57)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(35, 13)
        Me.Label1.TabIndex = 21
        Me.Label1.Text = "Step: "
        '
        'l_branch
        '
        Me.l_branch.AutoSize = True
        Me.l_branch.Location = New System.Drawing.Point(93, 57)
        Me.l_branch.Name = "l_branch"
        Me.l_branch.Size = New System.Drawing.Size(64, 13)
        Me.l_branch.TabIndex = 22
        Me.l_branch.Text = "<BRANCH>"
        '
        'refresh_downsteam
        '
        Me.refresh_downsteam.Interval = 1000
        '
        'l_speed
        '
        Me.l_speed.AutoSize = True
        Me.l_speed.Location = New System.Drawing.Point(775, 312)
        Me.l_speed.Name = "l_speed"
        Me.l_speed.Size = New System.Drawing.Size(27, 13)
        Me.l_speed.TabIndex = 23
        Me.l_speed.Text = "N/A"
        Me.l_speed.Visible = False
        '
        'l_download
        '
        Me.l_download.BackColor = System.Drawing.Color.Transparent
        Me.l_download.Location = New System.Drawing.Point(591, 33)
        Me.l_download.Name = "l_download"
        Me.l_download.Size = New System.Drawing.Size(206, 13)
        Me.l_download.TabIndex = 25
        Me.l_download.Text = "<X / Y MB>"
        '
        'update_game
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(814, 390)
        Me.ControlBox = False
        Me.Controls.Add(Me.l_download)
        Me.Controls.Add(Me.l_speed)
        Me.Controls.Add(Me.l_branch)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.l_step)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.l_d_dirSize)
        Me.Controls.Add(Me.l_d_dir)
        Me.Controls.Add(Me.CB_playSound)
        Me.Controls.Add(Me.b_hide)
        Me.Controls.Add(Me.b_cancel)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.l_d_dirDesc)
        Me.Controls.Add(Me.l_d_date)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.l_d_ver)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.pb_process)
        Me.Controls.Add(Me.rtb_log)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "update_game"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Game Updater (Arma 3)"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents rtb_log As System.Windows.Forms.RichTextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents l_d_ver As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents l_d_date As System.Windows.Forms.Label
    Friend WithEvents l_d_dirDesc As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents b_cancel As System.Windows.Forms.Button
    Friend WithEvents b_hide As System.Windows.Forms.Button
    Friend WithEvents CB_playSound As System.Windows.Forms.CheckBox
    Friend WithEvents l_d_dir As System.Windows.Forms.Label
    Friend WithEvents l_d_dirSize As System.Windows.Forms.Label
    Friend WithEvents notificationIcon As System.Windows.Forms.NotifyIcon
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents l_step As System.Windows.Forms.Label
    Public WithEvents pb_process As System.Windows.Forms.ProgressBar
    Friend WithEvents refresh_ui As System.Windows.Forms.Timer
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents l_branch As System.Windows.Forms.Label
    Friend WithEvents refresh_downsteam As System.Windows.Forms.Timer
    Friend WithEvents l_speed As System.Windows.Forms.Label
    Friend WithEvents l_download As System.Windows.Forms.Label
End Class
