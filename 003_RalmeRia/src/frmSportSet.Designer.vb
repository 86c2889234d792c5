<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmSportSet
    Inherits System.Windows.Forms.Form

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '窗体重写 Dispose，以清理组件列表。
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.HintLabel = New System.Windows.Forms.Label()
        Me.LevelGroup = New System.Windows.Forms.GroupBox()
        Me.LevelTrackBar = New System.Windows.Forms.TrackBar()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.ApplyButton = New System.Windows.Forms.Button()
        Me.ColorGroup = New System.Windows.Forms.GroupBox()
        Me.PrimaryBox = New System.Windows.Forms.PictureBox()
        Me.SecondaryBox = New System.Windows.Forms.PictureBox()
        Me.ModeGroup = New System.Windows.Forms.GroupBox()
        Me.ShowBothRadio = New System.Windows.Forms.RadioButton()
        Me.PrimaryOnlyRadio = New System.Windows.Forms.RadioButton()
        Me.SecondaryOnlyRadio = New System.Windows.Forms.RadioButton()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.LevelGroup.SuspendLayout()
        CType(Me.LevelTrackBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ColorGroup.SuspendLayout()
        CType(Me.PrimaryBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SecondaryBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ModeGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'HintLabel
        '
        Me.HintLabel.AutoSize = True
        Me.HintLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.HintLabel.Location = New System.Drawing.Point(63, 306)
        Me.HintLabel.Margin = New System.Windows.Forms.Padding(9, 0, 9, 0)
        Me.HintLabel.Name = "Label1"
        Me.HintLabel.Size = New System.Drawing.Size(447, 36)
        Me.HintLabel.TabIndex = 27
        Me.HintLabel.Text = "5.1不推荐打开播放声音,关闭此功能后,需要重启APP"
        '
        'LevelGroup
        '
        Me.LevelGroup.Controls.Add(Me.LevelTrackBar)
        Me.LevelGroup.Location = New System.Drawing.Point(36, 378)
        Me.LevelGroup.Margin = New System.Windows.Forms.Padding(9, 9, 9, 9)
        Me.LevelGroup.Name = "GroupBox2"
        Me.LevelGroup.Padding = New System.Windows.Forms.Padding(9, 9, 9, 9)
        Me.LevelGroup.Size = New System.Drawing.Size(756, 207)
        Me.LevelGroup.TabIndex = 26
        Me.LevelGroup.TabStop = False
        Me.LevelGroup.Text = "若不设置,将按照系统自己提示的语速进行选择"
        '
        'LevelTrackBar
        '
        Me.LevelTrackBar.Location = New System.Drawing.Point(24, 54)
        Me.LevelTrackBar.Margin = New System.Windows.Forms.Padding(9, 9, 9, 9)
        Me.LevelTrackBar.Maximum = 100
        Me.LevelTrackBar.Name = "TrackBar1"
        Me.LevelTrackBar.Size = New System.Drawing.Size(723, 136)
        Me.LevelTrackBar.TabIndex = 19
        Me.LevelTrackBar.Value = 30
        '
        'CloseButton
        '
        Me.CloseButton.Location = New System.Drawing.Point(519, 603)
        Me.CloseButton.Margin = New System.Windows.Forms.Padding(9, 9, 9, 9)
        Me.CloseButton.Name = "Button1"
        Me.CloseButton.Size = New System.Drawing.Size(273, 93)
        Me.CloseButton.TabIndex = 24
        Me.CloseButton.Text = "取消"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'ApplyButton
        '
        Me.ApplyButton.Location = New System.Drawing.Point(36, 603)
        Me.ApplyButton.Margin = New System.Windows.Forms.Padding(9, 9, 9, 9)
        Me.ApplyButton.Name = "AxWindowsMediaPlayer1"
        Me.ApplyButton.Size = New System.Drawing.Size(273, 93)
        Me.ApplyButton.TabIndex = 25
        Me.ApplyButton.Text = "确定"
        Me.ApplyButton.UseVisualStyleBackColor = True
        '
        'ColorGroup
        '
        Me.ColorGroup.Controls.Add(Me.PrimaryBox)
        Me.ColorGroup.Controls.Add(Me.SecondaryBox)
        Me.ColorGroup.Location = New System.Drawing.Point(36, 36)
        Me.ColorGroup.Margin = New System.Windows.Forms.Padding(9, 9, 9, 9)
        Me.ColorGroup.Name = "GroupBox4"
        Me.ColorGroup.Padding = New System.Windows.Forms.Padding(9, 9, 9, 9)
        Me.ColorGroup.Size = New System.Drawing.Size(474, 246)
        Me.ColorGroup.TabIndex = 23
        Me.ColorGroup.TabStop = False
        Me.ColorGroup.Text = "背景文字颜色设置"
        '
        'PrimaryBox
        '
        Me.PrimaryBox.BackColor = System.Drawing.Color.Yellow
        Me.PrimaryBox.Location = New System.Drawing.Point(216, 24)
        Me.PrimaryBox.Margin = New System.Windows.Forms.Padding(9, 9, 9, 9)
        Me.PrimaryBox.Name = "BackColorPCSY"
        Me.PrimaryBox.Size = New System.Drawing.Size(48, 219)
        Me.PrimaryBox.TabIndex = 5
        Me.PrimaryBox.TabStop = False
        '
        'SecondaryBox
        '
        Me.SecondaryBox.BackColor = System.Drawing.Color.Yellow
        Me.SecondaryBox.Location = New System.Drawing.Point(0, 111)
        Me.SecondaryBox.Margin = New System.Windows.Forms.Padding(9, 9, 9, 9)
        Me.SecondaryBox.Name = "ForeColorPCSY"
        Me.SecondaryBox.Size = New System.Drawing.Size(474, 48)
        Me.SecondaryBox.TabIndex = 4
        Me.SecondaryBox.TabStop = False
        '
        'ModeGroup
        '
        Me.ModeGroup.Controls.Add(Me.ShowBothRadio)
        Me.ModeGroup.Controls.Add(Me.PrimaryOnlyRadio)
        Me.ModeGroup.Controls.Add(Me.SecondaryOnlyRadio)
        Me.ModeGroup.Location = New System.Drawing.Point(570, 36)
        Me.ModeGroup.Margin = New System.Windows.Forms.Padding(9, 9, 9, 9)
        Me.ModeGroup.Name = "GroupBox6"
        Me.ModeGroup.Padding = New System.Windows.Forms.Padding(9, 9, 9, 9)
        Me.ModeGroup.Size = New System.Drawing.Size(222, 246)
        Me.ModeGroup.TabIndex = 22
        Me.ModeGroup.TabStop = False
        Me.ModeGroup.Text = "背景墙壁类型"
        '
        'ShowBothRadio
        '
        Me.ShowBothRadio.AutoSize = True
        Me.ShowBothRadio.Checked = True
        Me.ShowBothRadio.Location = New System.Drawing.Point(18, 174)
        Me.ShowBothRadio.Margin = New System.Windows.Forms.Padding(9, 9, 9, 9)
        Me.ShowBothRadio.Name = "RadioButton3"
        Me.ShowBothRadio.Size = New System.Drawing.Size(149, 40)
        Me.ShowBothRadio.TabIndex = 2
        Me.ShowBothRadio.TabStop = True
        Me.ShowBothRadio.Text = "图 片 +文字"
        Me.ShowBothRadio.UseVisualStyleBackColor = True
        '
        'PrimaryOnlyRadio
        '
        Me.PrimaryOnlyRadio.AutoSize = True
        Me.PrimaryOnlyRadio.Location = New System.Drawing.Point(18, 111)
        Me.PrimaryOnlyRadio.Margin = New System.Windows.Forms.Padding(9, 9, 9, 9)
        Me.PrimaryOnlyRadio.Name = "RadioButton2"
        Me.PrimaryOnlyRadio.Size = New System.Drawing.Size(95, 40)
        Me.PrimaryOnlyRadio.TabIndex = 1
        Me.PrimaryOnlyRadio.Text = "图 片"
        Me.PrimaryOnlyRadio.UseVisualStyleBackColor = True
        '
        'SecondaryOnlyRadio
        '
        Me.SecondaryOnlyRadio.AutoSize = True
        Me.SecondaryOnlyRadio.Location = New System.Drawing.Point(18, 48)
        Me.SecondaryOnlyRadio.Margin = New System.Windows.Forms.Padding(9, 9, 9, 9)
        Me.SecondaryOnlyRadio.Name = "RadioButton1"
        Me.SecondaryOnlyRadio.Size = New System.Drawing.Size(95, 40)
        Me.SecondaryOnlyRadio.TabIndex = 0
        Me.SecondaryOnlyRadio.Text = "文 字"
        Me.SecondaryOnlyRadio.UseVisualStyleBackColor = True
        '
        'frmSportSet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(18.0!, 36.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1068, 759)
        Me.Controls.Add(Me.HintLabel)
        Me.Controls.Add(Me.LevelGroup)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.ApplyButton)
        Me.Controls.Add(Me.ColorGroup)
        Me.Controls.Add(Me.ModeGroup)
        Me.Margin = New System.Windows.Forms.Padding(9, 9, 9, 9)
        Me.Name = "frmSportSet"
        Me.ShowIcon = False
        Me.Text = "配置骰子(语速设置)"
        Me.LevelGroup.ResumeLayout(False)
        Me.LevelGroup.PerformLayout()
        CType(Me.LevelTrackBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ColorGroup.ResumeLayout(False)
        CType(Me.PrimaryBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SecondaryBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ModeGroup.ResumeLayout(False)
        Me.ModeGroup.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents HintLabel As System.Windows.Forms.Label
    Friend WithEvents LevelGroup As System.Windows.Forms.GroupBox
    Friend WithEvents LevelTrackBar As System.Windows.Forms.TrackBar
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents ApplyButton As System.Windows.Forms.Button
    Friend WithEvents ColorGroup As System.Windows.Forms.GroupBox
    Friend WithEvents PrimaryBox As System.Windows.Forms.PictureBox
    Friend WithEvents SecondaryBox As System.Windows.Forms.PictureBox
    Friend WithEvents ModeGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ShowBothRadio As System.Windows.Forms.RadioButton
    Friend WithEvents PrimaryOnlyRadio As System.Windows.Forms.RadioButton
    Friend WithEvents SecondaryOnlyRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
End Class
