<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial NotInheritable Class ActivationForm
    Inherits System.Windows.Forms.Form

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
        Me.TitleLabel = New Label()
        Me.LeftHeaderLabel = New Label()
        Me.RightHeaderLabel = New Label()
        Me.SubtitleLabel = New Label()
        Me.WarningLabel = New Label()
        Me.InputBox = New TextBox()
        Me.InputCaptionLabel = New Label()
        Me.ConfirmButton = New Button()
        Me.StatusLabel = New Label()
        Me.SuspendLayout()
        '
        'TitleLabel
        '
        Me.TitleLabel.Location = New Point(43, 38)
        Me.TitleLabel.Name = "Label1"
        Me.TitleLabel.Size = New Size(644, 184)
        Me.TitleLabel.TabIndex = 0
        Me.TitleLabel.Text = "AntDesign是一套设计语言 ，旨在提高工作效率 ，它内置了现有的设计方法和默认通用设计" &
    "和底层实现 ，有助于工作流畅性和高效产品制作 。"
        '
        'LeftHeaderLabel
        '
        Me.LeftHeaderLabel.AutoSize = True
        Me.LeftHeaderLabel.Font = New Font("微软雅黑", 9.0!, FontStyle.Bold, GraphicsUnit.Point, CType(134, Byte))
        Me.LeftHeaderLabel.Location = New Point(60, 286)
        Me.LeftHeaderLabel.Name = "Label2"
        Me.LeftHeaderLabel.Size = New Size(275, 36)
        Me.LeftHeaderLabel.TabIndex = 2
        Me.LeftHeaderLabel.Text = "版本号：20231004.1"
        '
        'RightHeaderLabel
        '
        Me.RightHeaderLabel.AutoSize = True
        Me.RightHeaderLabel.Font = New Font("微软雅黑", 9.0!, FontStyle.Bold, GraphicsUnit.Point, CType(134, Byte))
        Me.RightHeaderLabel.Location = New Point(407, 286)
        Me.RightHeaderLabel.Name = "Label3"
        Me.RightHeaderLabel.Size = New Size(275, 36)
        Me.RightHeaderLabel.TabIndex = 3
        Me.RightHeaderLabel.Text = "发布日期：2023/10/4"
        '
        'SubtitleLabel
        '
        Me.SubtitleLabel.AutoSize = True
        Me.SubtitleLabel.Location = New Point(390, 422)
        Me.SubtitleLabel.Name = "Label4"
        Me.SubtitleLabel.Size = New Size(177, 36)
        Me.SubtitleLabel.TabIndex = 4
        Me.SubtitleLabel.Text = "新增AI问答"
        '
        'WarningLabel
        '
        Me.WarningLabel.AutoSize = True
        Me.WarningLabel.Font = New Font("微软雅黑", 16.0!, FontStyle.Bold, GraphicsUnit.Point, CType(134, Byte))
        Me.WarningLabel.ForeColor = Color.Coral
        Me.WarningLabel.Location = New Point(381, 503)
        Me.WarningLabel.Name = "Label5"
        Me.WarningLabel.Size = New Size(293, 86)
        Me.WarningLabel.TabIndex = 5
        Me.WarningLabel.Text = "V20231004更新"
        '
        'InputBox
        '
        Me.InputBox.Location = New Point(51, 761)
        Me.InputBox.Name = "TextBox1"
        Me.InputBox.Size = New Size(583, 49)
        Me.InputBox.TabIndex = 6
        '
        'InputCaptionLabel
        '
        Me.InputCaptionLabel.AutoSize = True
        Me.InputCaptionLabel.Location = New Point(60, 697)
        Me.InputCaptionLabel.Name = "Label6"
        Me.InputCaptionLabel.Size = New Size(249, 36)
        Me.InputCaptionLabel.TabIndex = 7
        Me.InputCaptionLabel.Text = "填入注册码授权："
        '
        'ConfirmButton
        '
        Me.ConfirmButton.Location = New Point(110, 855)
        Me.ConfirmButton.Name = "Button1"
        Me.ConfirmButton.Size = New Size(457, 82)
        Me.ConfirmButton.TabIndex = 8
        Me.ConfirmButton.Text = "立即激活"
        Me.ConfirmButton.UseVisualStyleBackColor = True
        '
        'StatusLabel
        '
        Me.StatusLabel.AutoSize = True
        Me.StatusLabel.Location = New Point(50, 993)
        Me.StatusLabel.Name = "Label7"
        Me.StatusLabel.Size = New Size(0, 36)
        Me.StatusLabel.TabIndex = 9
        '
        'Form1
        '
        Me.AutoScaleDimensions = New SizeF(18.0!, 36.0!)
        Me.AutoScaleMode = AutoScaleMode.Font
        Me.ClientSize = New Size(724, 1050)
        Me.Controls.Add(Me.StatusLabel)
        Me.Controls.Add(Me.ConfirmButton)
        Me.Controls.Add(Me.InputCaptionLabel)
        Me.Controls.Add(Me.InputBox)
        Me.Controls.Add(Me.WarningLabel)
        Me.Controls.Add(Me.SubtitleLabel)
        Me.Controls.Add(Me.RightHeaderLabel)
        Me.Controls.Add(Me.LeftHeaderLabel)
        Me.Controls.Add(Me.TitleLabel)
        Me.Name = "Form1"
        Me.ShowIcon = False
        Me.Text = "更新日志"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents TitleLabel As Label
    Friend WithEvents LeftHeaderLabel As Label
    Friend WithEvents RightHeaderLabel As Label
    Friend WithEvents SubtitleLabel As Label
    Friend WithEvents WarningLabel As Label
    Friend WithEvents InputBox As TextBox
    Friend WithEvents InputCaptionLabel As Label
    Friend WithEvents ConfirmButton As Button
    Friend WithEvents StatusLabel As Label
End Class
