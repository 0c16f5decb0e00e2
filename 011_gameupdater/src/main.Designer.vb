<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class main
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tb_login = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tb_passw = New System.Windows.Forms.TextBox()
        Me.cb_logonSave = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tb_d_dir = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.l_d_appid = New System.Windows.Forms.Label()
        Me.b_appid = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cb_branch = New System.Windows.Forms.ComboBox()
        Me.b_update = New System.Windows.Forms.Button()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.l_status = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "Steam login"
        '
        'tb_login
        '
        Me.tb_login.Location = New System.Drawing.Point(110, 12)
        Me.tb_login.Name = "tb_login"
        Me.tb_login.Size = New System.Drawing.Size(200, 20)
        Me.tb_login.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.Text = "Password"
        '
        'tb_passw
        '
        Me.tb_passw.Location = New System.Drawing.Point(110, 38)
        Me.tb_passw.Name = "tb_passw"
        Me.tb_passw.Size = New System.Drawing.Size(200, 20)
        Me.tb_passw.TabIndex = 1
        Me.tb_passw.UseSystemPasswordChar = True
        '
        'cb_logonSave
        '
        Me.cb_logonSave.AutoSize = True
        Me.cb_logonSave.Location = New System.Drawing.Point(316, 40)
        Me.cb_logonSave.Name = "cb_logonSave"
        Me.cb_logonSave.TabIndex = 2
        Me.cb_logonSave.Text = "Remember"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 67)
        Me.Label3.Name = "Label3"
        Me.Label3.Text = "Game folder"
        '
        'tb_d_dir
        '
        Me.tb_d_dir.Location = New System.Drawing.Point(110, 64)
        Me.tb_d_dir.Name = "tb_d_dir"
        Me.tb_d_dir.Size = New System.Drawing.Size(300, 20)
        Me.tb_d_dir.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 93)
        Me.Label4.Name = "Label4"
        Me.Label4.Text = "App ID"
        '
        'l_d_appid
        '
        Me.l_d_appid.AutoSize = True
        Me.l_d_appid.Location = New System.Drawing.Point(110, 93)
        Me.l_d_appid.Name = "l_d_appid"
        Me.l_d_appid.Text = "107410"
        '
        'b_appid
        '
        Me.b_appid.Location = New System.Drawing.Point(180, 88)
        Me.b_appid.Name = "b_appid"
        Me.b_appid.Size = New System.Drawing.Size(30, 23)
        Me.b_appid.TabIndex = 4
        Me.b_appid.Text = "..."
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 120)
        Me.Label5.Name = "Label5"
        Me.Label5.Text = "Branch"
        '
        'cb_branch
        '
        Me.cb_branch.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_branch.Items.AddRange(New Object() {"Development", "Legacy", "Main", "RC"})
        Me.cb_branch.Location = New System.Drawing.Point(110, 117)
        Me.cb_branch.Name = "cb_branch"
        Me.cb_branch.Size = New System.Drawing.Size(120, 21)
        Me.cb_branch.TabIndex = 5
        '
        'b_update
        '
        Me.b_update.Location = New System.Drawing.Point(310, 115)
        Me.b_update.Name = "b_update"
        Me.b_update.Size = New System.Drawing.Size(100, 23)
        Me.b_update.TabIndex = 6
        Me.b_update.Text = "&Update"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(12, 150)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(398, 12)
        '
        'l_status
        '
        Me.l_status.AutoSize = True
        Me.l_status.Location = New System.Drawing.Point(12, 168)
        Me.l_status.Name = "l_status"
        Me.l_status.Text = "Ready"
        '
        'main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(422, 190)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.tb_login, Me.Label2, Me.tb_passw, Me.cb_logonSave, Me.Label3, Me.tb_d_dir, Me.Label4, Me.l_d_appid, Me.b_appid, Me.Label5, Me.cb_branch, Me.b_update, Me.ProgressBar1, Me.l_status})
        Me.Name = "main"
        Me.Text = "Game Updater"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tb_login As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tb_passw As System.Windows.Forms.TextBox
    Friend WithEvents cb_logonSave As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tb_d_dir As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents l_d_appid As System.Windows.Forms.Label
    Friend WithEvents b_appid As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cb_branch As System.Windows.Forms.ComboBox
    Friend WithEvents b_update As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents l_status As System.Windows.Forms.Label
End Class
