<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Speech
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

    '注意:  以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim SliderMarkItem1 As AntdUI.SliderMarkItem = New AntdUI.SliderMarkItem()
        Dim SliderMarkItem2 As AntdUI.SliderMarkItem = New AntdUI.SliderMarkItem()
        Dim SliderMarkItem3 As AntdUI.SliderMarkItem = New AntdUI.SliderMarkItem()
        Dim SliderMarkItem4 As AntdUI.SliderMarkItem = New AntdUI.SliderMarkItem()
        Dim SliderMarkItem5 As AntdUI.SliderMarkItem = New AntdUI.SliderMarkItem()
        Dim SliderMarkItem6 As AntdUI.SliderMarkItem = New AntdUI.SliderMarkItem()
        Dim SliderMarkItem7 As AntdUI.SliderMarkItem = New AntdUI.SliderMarkItem()
        Me.TitleBar = New AntdUI.WindowBar()
        Me.VoiceSelect = New AntdUI.Select()
        Me.StyleSelect = New AntdUI.Select()
        Me.SpeedSlider = New AntdUI.Slider()
        Me.VoiceLabel = New System.Windows.Forms.Label()
        Me.StyleLabel = New System.Windows.Forms.Label()
        Me.SpeedLabel = New System.Windows.Forms.Label()
        Me.RoleSelect = New AntdUI.Select()
        Me.RoleLabel = New System.Windows.Forms.Label()
        Me.SpeakButton = New AntdUI.Button()
        Me.ReadSelectionButton = New AntdUI.Button()
        Me.SpeakProgress = New AntdUI.Progress()
        Me.ExportButton = New AntdUI.Button()
        Me.SuspendLayout()
        '
        'TitleBar
        '
        Me.TitleBar.Location = New System.Drawing.Point(0, 0)
        Me.TitleBar.MaximizeBox = False
        Me.TitleBar.MinimizeBox = False
        Me.TitleBar.Name = "WindowBar1"
        Me.TitleBar.ShowIcon = False
        Me.TitleBar.Size = New System.Drawing.Size(400, 30)
        Me.TitleBar.TabIndex = 0
        Me.TitleBar.Text = "设置"
        '
        'VoiceSelect
        '
        Me.VoiceSelect.Location = New System.Drawing.Point(89, 46)
        Me.VoiceSelect.Name = "Select1"
        Me.VoiceSelect.Radius = 2
        Me.VoiceSelect.Size = New System.Drawing.Size(250, 30)
        Me.VoiceSelect.TabIndex = 1
        Me.VoiceSelect.Text = "中文 (台灣)"
        '
        'StyleSelect
        '
        Me.StyleSelect.Location = New System.Drawing.Point(89, 85)
        Me.StyleSelect.Name = "Select2"
        Me.StyleSelect.Radius = 2
        Me.StyleSelect.Size = New System.Drawing.Size(250, 30)
        Me.StyleSelect.TabIndex = 2
        '
        'SpeedSlider
        '
        Me.SpeedSlider.Dots = True
        Me.SpeedSlider.FillHover = System.Drawing.Color.FromArgb(CType(CType(22, Byte), Integer), CType(CType(119, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.SpeedSlider.LineSize = 2
        Me.SpeedSlider.Location = New System.Drawing.Point(89, 160)
        SliderMarkItem1.Value = 50
        SliderMarkItem2.Value = 75
        SliderMarkItem3.Value = 100
        SliderMarkItem4.Value = 125
        SliderMarkItem5.Value = 150
        SliderMarkItem6.Value = 175
        SliderMarkItem7.Value = 200
        Me.SpeedSlider.Marks.Add(SliderMarkItem1)
        Me.SpeedSlider.Marks.Add(SliderMarkItem2)
        Me.SpeedSlider.Marks.Add(SliderMarkItem3)
        Me.SpeedSlider.Marks.Add(SliderMarkItem4)
        Me.SpeedSlider.Marks.Add(SliderMarkItem5)
        Me.SpeedSlider.Marks.Add(SliderMarkItem6)
        Me.SpeedSlider.Marks.Add(SliderMarkItem7)
        Me.SpeedSlider.MaxValue = 200
        Me.SpeedSlider.MinValue = 50
        Me.SpeedSlider.Name = "Slider1"
        Me.SpeedSlider.ShowValue = True
        Me.SpeedSlider.Size = New System.Drawing.Size(250, 23)
        Me.SpeedSlider.TabIndex = 3
        Me.SpeedSlider.Text = "Slider1"
        Me.SpeedSlider.Value = 100
        '
        'VoiceLabel
        '
        Me.VoiceLabel.AutoSize = True
        Me.VoiceLabel.Location = New System.Drawing.Point(30, 55)
        Me.VoiceLabel.Name = "Label1"
        Me.VoiceLabel.Size = New System.Drawing.Size(41, 12)
        Me.VoiceLabel.TabIndex = 4
        Me.VoiceLabel.Text = "听说语言"
        '
        'StyleLabel
        '
        Me.StyleLabel.AutoSize = True
        Me.StyleLabel.Location = New System.Drawing.Point(42, 94)
        Me.StyleLabel.Name = "Label2"
        Me.StyleLabel.Size = New System.Drawing.Size(29, 12)
        Me.StyleLabel.TabIndex = 5
        Me.StyleLabel.Text = "音源"
        '
        'SpeedLabel
        '
        Me.SpeedLabel.AutoSize = True
        Me.SpeedLabel.Location = New System.Drawing.Point(42, 165)
        Me.SpeedLabel.Name = "Label3"
        Me.SpeedLabel.Size = New System.Drawing.Size(29, 12)
        Me.SpeedLabel.TabIndex = 6
        Me.SpeedLabel.Text = "语速"
        '
        'RoleSelect
        '
        Me.RoleSelect.Location = New System.Drawing.Point(89, 124)
        Me.RoleSelect.Name = "Select3"
        Me.RoleSelect.Radius = 2
        Me.RoleSelect.Size = New System.Drawing.Size(250, 30)
        Me.RoleSelect.TabIndex = 7
        '
        'RoleLabel
        '
        Me.RoleLabel.AutoSize = True
        Me.RoleLabel.Location = New System.Drawing.Point(42, 133)
        Me.RoleLabel.Name = "Label4"
        Me.RoleLabel.Size = New System.Drawing.Size(29, 12)
        Me.RoleLabel.TabIndex = 8
        Me.RoleLabel.Text = "音色"
        '
        'SpeakButton
        '
        Me.SpeakButton.Location = New System.Drawing.Point(44, 218)
        Me.SpeakButton.Margin = New System.Windows.Forms.Padding(0)
        Me.SpeakButton.Name = "Button1"
        Me.SpeakButton.Radius = 2
        Me.SpeakButton.Size = New System.Drawing.Size(80, 30)
        Me.SpeakButton.TabIndex = 9
        Me.SpeakButton.Text = "重置"
        Me.SpeakButton.WaveSize = 0
        '
        'ReadSelectionButton
        '
        Me.ReadSelectionButton.Location = New System.Drawing.Point(258, 218)
        Me.ReadSelectionButton.Margin = New System.Windows.Forms.Padding(9)
        Me.ReadSelectionButton.Name = "Button2"
        Me.ReadSelectionButton.Radius = 2
        Me.ReadSelectionButton.Size = New System.Drawing.Size(80, 30)
        Me.ReadSelectionButton.TabIndex = 10
        Me.ReadSelectionButton.Text = "关闭"
        Me.ReadSelectionButton.WaveSize = 0
        '
        'SpeakProgress
        '
        Me.SpeakProgress.Back = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.SpeakProgress.ContainerControl = Me
        Me.SpeakProgress.Fill = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(243, Byte), Integer))
        Me.SpeakProgress.Location = New System.Drawing.Point(42, 216)
        Me.SpeakProgress.Name = "Progress1"
        Me.SpeakProgress.Radius = 2
        Me.SpeakProgress.Shape = AntdUI.TShapeProgress.Round
        Me.SpeakProgress.Size = New System.Drawing.Size(92, 34)
        Me.SpeakProgress.StepGap = 1
        Me.SpeakProgress.Steps = 1
        Me.SpeakProgress.TabIndex = 13
        Me.SpeakProgress.Text = "Progress1"
        Me.SpeakProgress.TextUnit = "Progress1"
        Me.SpeakProgress.UseSystemText = True
        Me.SpeakProgress.ValueRatio = 5.0!
        '
        'ExportButton
        '
        Me.ExportButton.Location = New System.Drawing.Point(151, 218)
        Me.ExportButton.Margin = New System.Windows.Forms.Padding(9)
        Me.ExportButton.Name = "Button3"
        Me.ExportButton.Radius = 2
        Me.ExportButton.Size = New System.Drawing.Size(80, 30)
        Me.ExportButton.TabIndex = 14
        Me.ExportButton.Tag = "hello"
        Me.ExportButton.Text = "应用"
        Me.ExportButton.WaveSize = 0
        '
        'Speech
        '
        Me.AllowDrop = True
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(400, 300)
        Me.ControlBox = False
        Me.Controls.Add(Me.ExportButton)
        Me.Controls.Add(Me.SpeakButton)
        Me.Controls.Add(Me.SpeakProgress)
        Me.Controls.Add(Me.ReadSelectionButton)
        Me.Controls.Add(Me.RoleLabel)
        Me.Controls.Add(Me.RoleSelect)
        Me.Controls.Add(Me.SpeedLabel)
        Me.Controls.Add(Me.StyleLabel)
        Me.Controls.Add(Me.VoiceLabel)
        Me.Controls.Add(Me.SpeedSlider)
        Me.Controls.Add(Me.StyleSelect)
        Me.Controls.Add(Me.VoiceSelect)
        Me.Controls.Add(Me.TitleBar)
        Me.Margin = New System.Windows.Forms.Padding(9)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(400, 300)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(400, 300)
        Me.Name = "Speech"
        Me.Resizable = False
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Speech"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents TitleBar As AntdUI.WindowBar
    Friend WithEvents VoiceSelect As AntdUI.Select
    Friend WithEvents StyleSelect As AntdUI.Select
    Friend WithEvents SpeedSlider As AntdUI.Slider
    Friend WithEvents VoiceLabel As Label
    Friend WithEvents StyleLabel As Label
    Friend WithEvents SpeedLabel As Label
    Friend WithEvents RoleSelect As AntdUI.Select
    Friend WithEvents RoleLabel As Label
    Friend WithEvents SpeakButton As AntdUI.Button
    Friend WithEvents ReadSelectionButton As AntdUI.Button
    Friend WithEvents SpeakProgress As AntdUI.Progress
    Friend WithEvents ExportButton As AntdUI.Button
End Class
