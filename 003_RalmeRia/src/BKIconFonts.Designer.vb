<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class BKIconFonts
    Inherits AntdUI.Window

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.WindowBar1 = New AntdUI.WindowBar()
        Me.Label1 = New AntdUI.Label()
        Me.ButtonSkinColor = New AntdUI.ColorPicker()
        Me.ButtonOK = New AntdUI.Button()
        Me.ButtonInputColor = New AntdUI.ColorPicker()
        Me.Label2 = New AntdUI.Label()
        Me.ButtonKeyColor = New AntdUI.ColorPicker()
        Me.Label3 = New AntdUI.Label()
        Me.ProgressBarSideIcon = New AntdUI.Progress()
        Me.SuspendLayout()
        '
        'WindowBar1
        '
        Me.WindowBar1.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.WindowBar1.Location = New System.Drawing.Point(0, 0)
        Me.WindowBar1.Margin = New System.Windows.Forms.Padding(9)
        Me.WindowBar1.MaximizeBox = False
        Me.WindowBar1.MinimizeBox = False
        Me.WindowBar1.Name = "WindowBar1"
        Me.WindowBar1.ShowIcon = False
        Me.WindowBar1.Size = New System.Drawing.Size(400, 30)
        Me.WindowBar1.TabIndex = 0
        Me.WindowBar1.Text = "图标字体样式设置"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(82, 38)
        Me.Label1.Margin = New System.Windows.Forms.Padding(9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 32)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "图标颜色"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ButtonSkinColor
        '
        Me.ButtonSkinColor.Location = New System.Drawing.Point(180, 39)
        Me.ButtonSkinColor.Margin = New System.Windows.Forms.Padding(9)
        Me.ButtonSkinColor.Name = "ButtonSkinColor"
        Me.ButtonSkinColor.Radius = 2
        Me.ButtonSkinColor.Size = New System.Drawing.Size(81, 30)
        Me.ButtonSkinColor.TabIndex = 2
        Me.ButtonSkinColor.Text = "ButtonSkinColor"
        Me.ButtonSkinColor.Value = System.Drawing.Color.FromArgb(CType(CType(22, Byte), Integer), CType(CType(119, Byte), Integer), CType(CType(255, Byte), Integer))
        '
        'ButtonOK
        '
        Me.ButtonOK.Location = New System.Drawing.Point(101, 165)
        Me.ButtonOK.Margin = New System.Windows.Forms.Padding(0)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Radius = 2
        Me.ButtonOK.Size = New System.Drawing.Size(200, 40)
        Me.ButtonOK.TabIndex = 7
        Me.ButtonOK.Text = "保存样式"
        Me.ButtonOK.WaveSize = 0
        '
        'ButtonInputColor
        '
        Me.ButtonInputColor.Location = New System.Drawing.Point(180, 75)
        Me.ButtonInputColor.Margin = New System.Windows.Forms.Padding(9)
        Me.ButtonInputColor.Name = "ButtonInputColor"
        Me.ButtonInputColor.Radius = 2
        Me.ButtonInputColor.Size = New System.Drawing.Size(81, 30)
        Me.ButtonInputColor.TabIndex = 9
        Me.ButtonInputColor.Text = "ButtonInputColor"
        Me.ButtonInputColor.Value = System.Drawing.Color.FromArgb(CType(CType(22, Byte), Integer), CType(CType(119, Byte), Integer), CType(CType(255, Byte), Integer))
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(82, 74)
        Me.Label2.Margin = New System.Windows.Forms.Padding(9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 32)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "输入色"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ButtonKeyColor
        '
        Me.ButtonKeyColor.Location = New System.Drawing.Point(180, 111)
        Me.ButtonKeyColor.Margin = New System.Windows.Forms.Padding(9)
        Me.ButtonKeyColor.Name = "ButtonKeyColor"
        Me.ButtonKeyColor.Radius = 2
        Me.ButtonKeyColor.Size = New System.Drawing.Size(81, 30)
        Me.ButtonKeyColor.TabIndex = 11
        Me.ButtonKeyColor.Text = "ButtonKeyColor"
        Me.ButtonKeyColor.Value = System.Drawing.Color.FromArgb(CType(CType(22, Byte), Integer), CType(CType(119, Byte), Integer), CType(CType(255, Byte), Integer))
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(82, 110)
        Me.Label3.Margin = New System.Windows.Forms.Padding(9)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(80, 32)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "快捷指令色"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ProgressBarSideIcon
        '
        Me.ProgressBarSideIcon.Back = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.ProgressBarSideIcon.ContainerControl = Me
        Me.ProgressBarSideIcon.Location = New System.Drawing.Point(98, 163)
        Me.ProgressBarSideIcon.Name = "ProgressBarSideIcon"
        Me.ProgressBarSideIcon.Radius = 2
        Me.ProgressBarSideIcon.Shape = AntdUI.TShapeProgress.Round
        Me.ProgressBarSideIcon.Size = New System.Drawing.Size(212, 44)
        Me.ProgressBarSideIcon.TabIndex = 12
        Me.ProgressBarSideIcon.Text = "Progress1"
        Me.ProgressBarSideIcon.TextUnit = ""
        Me.ProgressBarSideIcon.UseSystemText = True
        Me.ProgressBarSideIcon.ValueRatio = 5.0!
        '
        'BKIconFonts
        '
        Me.AllowDrop = True
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(400, 250)
        Me.ControlBox = False
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.ButtonKeyColor)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.ButtonInputColor)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ButtonSkinColor)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.WindowBar1)
        Me.Controls.Add(Me.ProgressBarSideIcon)
        Me.Margin = New System.Windows.Forms.Padding(27)
        Me.MaximumSize = New System.Drawing.Size(400, 250)
        Me.MinimumSize = New System.Drawing.Size(400, 250)
        Me.Name = "BKIconFonts"
        Me.Resizable = False
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "图标字体"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents WindowBar1 As AntdUI.WindowBar
    Friend WithEvents Label1 As AntdUI.Label
    Friend WithEvents ButtonSkinColor As AntdUI.ColorPicker
    Friend WithEvents ButtonOK As AntdUI.Button
    Friend WithEvents ButtonInputColor As AntdUI.ColorPicker
    Friend WithEvents Label2 As AntdUI.Label
    Friend WithEvents ButtonKeyColor As AntdUI.ColorPicker
    Friend WithEvents Label3 As AntdUI.Label
    Friend WithEvents ProgressBarSideIcon As AntdUI.Progress
End Class
