<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Main
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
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

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main))
        Me.Source = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.src = New System.Windows.Forms.TextBox()
        Me.btn_Convert = New System.Windows.Forms.Button()
        Me.OpenFileSource = New System.Windows.Forms.OpenFileDialog()
        Me.help = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'Source
        '
        Me.Source.AutoSize = True
        Me.Source.Location = New System.Drawing.Point(9, 13)
        Me.Source.Name = "Source"
        Me.Source.Size = New System.Drawing.Size(41, 13)
        Me.Source.TabIndex = 0
        Me.Source.Text = "Source"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(216, 26)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(65, 23)
        Me.Button1.TabIndex = 4
        Me.Button1.Text = "Browse"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'src
        '
        Me.src.Location = New System.Drawing.Point(12, 29)
        Me.src.Name = "src"
        Me.src.Size = New System.Drawing.Size(193, 20)
        Me.src.TabIndex = 3
        '
        'btn_Convert
        '
        Me.btn_Convert.Location = New System.Drawing.Point(12, 56)
        Me.btn_Convert.Name = "btn_Convert"
        Me.btn_Convert.Size = New System.Drawing.Size(241, 25)
        Me.btn_Convert.TabIndex = 14
        Me.btn_Convert.Text = "Convert"
        Me.btn_Convert.UseVisualStyleBackColor = True
        '
        'OpenFileSource
        '
        Me.OpenFileSource.FileName = "OpenFileSource"
        '
        'help
        '
        Me.help.BackgroundImage = Global.WAVToLIPGUI.My.Resources.Resources.ico_help
        Me.help.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.help.Font = New System.Drawing.Font("Consolas", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.help.Location = New System.Drawing.Point(256, 56)
        Me.help.Margin = New System.Windows.Forms.Padding(0)
        Me.help.Name = "help"
        Me.help.Size = New System.Drawing.Size(25, 25)
        Me.help.TabIndex = 15
        Me.ToolTip1.SetToolTip(Me.help, "View online help")
        Me.help.UseVisualStyleBackColor = True
        '
        'Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(290, 90)
        Me.Controls.Add(Me.help)
        Me.Controls.Add(Me.btn_Convert)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.src)
        Me.Controls.Add(Me.Source)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Main"
        Me.Text = "WAVToLIP"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Source As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents src As System.Windows.Forms.TextBox
    Friend WithEvents btn_Convert As System.Windows.Forms.Button
    Friend WithEvents OpenFileSource As System.Windows.Forms.OpenFileDialog
    Friend WithEvents help As Button
    Friend WithEvents ToolTip1 As ToolTip
End Class
