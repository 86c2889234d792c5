<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TableBuilderForm
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal e As Boolean)
        Try
            If e AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(e)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.FirstOptionCheck = New System.Windows.Forms.CheckBox()
        Me.SecondOptionCheck = New System.Windows.Forms.CheckBox()
        Me.ThirdOptionCheck = New System.Windows.Forms.CheckBox()
        Me.FourthOptionCheck = New System.Windows.Forms.CheckBox()
        Me.FirstCountTextBox = New System.Windows.Forms.TextBox()
        Me.FirstSizeTextBox = New System.Windows.Forms.TextBox()
        Me.TimesLabel = New System.Windows.Forms.Label()
        Me.FirstCountLabel = New System.Windows.Forms.Label()
        Me.SecondCountLabel = New System.Windows.Forms.Label()
        Me.SecondTimesLabel = New System.Windows.Forms.Label()
        Me.SecondSizeTextBox = New System.Windows.Forms.TextBox()
        Me.SecondCountTextBox = New System.Windows.Forms.TextBox()
        Me.OptionsLabel = New System.Windows.Forms.Label()
        Me.ItemsLabel = New System.Windows.Forms.Label()
        Me.ItemCountTextBox = New System.Windows.Forms.TextBox()
        Me.ItemCountLabel = New System.Windows.Forms.Label()
        Me.CountTimesLabel = New System.Windows.Forms.Label()
        Me.FirstTableSizeTextBox = New System.Windows.Forms.TextBox()
        Me.SecondTableSizeTextBox = New System.Windows.Forms.TextBox()
        Me.GenerateButton = New System.Windows.Forms.Button()
        Me.StatusLabel = New System.Windows.Forms.Label()
        Me.HintLabel = New System.Windows.Forms.Label()
        Me.InstructionLabel = New System.Windows.Forms.Label()
        Me.ItemsPerTableTextBox = New System.Windows.Forms.TextBox()
        Me.ItemsPerTableLabel = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'FirstOptionCheck
        '
        Me.FirstOptionCheck.AutoSize = True
        Me.FirstOptionCheck.Checked = True
        Me.FirstOptionCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.FirstOptionCheck.Location = New System.Drawing.Point(229, 161)
        Me.FirstOptionCheck.Name = StringTable.Lookup(401793596)
        Me.FirstOptionCheck.Size = New System.Drawing.Size(97, 41)
        Me.FirstOptionCheck.TabIndex = 0
        Me.FirstOptionCheck.Text = StringTable.Lookup(401793580)
        Me.FirstOptionCheck.UseVisualStyleBackColor = True
        '
        'SecondOptionCheck
        '
        Me.SecondOptionCheck.AutoSize = True
        Me.SecondOptionCheck.Location = New System.Drawing.Point(338, 161)
        Me.SecondOptionCheck.Name = StringTable.Lookup(401794007)
        Me.SecondOptionCheck.Size = New System.Drawing.Size(97, 41)
        Me.SecondOptionCheck.TabIndex = 1
        Me.SecondOptionCheck.Text = StringTable.Lookup(401793991)
        Me.SecondOptionCheck.UseVisualStyleBackColor = True
        '
        'ThirdOptionCheck
        '
        Me.ThirdOptionCheck.AutoSize = True
        Me.ThirdOptionCheck.Location = New System.Drawing.Point(447, 161)
        Me.ThirdOptionCheck.Name = StringTable.Lookup(401793998)
        Me.ThirdOptionCheck.Size = New System.Drawing.Size(97, 41)
        Me.ThirdOptionCheck.TabIndex = 2
        Me.ThirdOptionCheck.Text = StringTable.Lookup(401794046)
        Me.ThirdOptionCheck.UseVisualStyleBackColor = True
        '
        'FourthOptionCheck
        '
        Me.FourthOptionCheck.AutoSize = True
        Me.FourthOptionCheck.Enabled = False
        Me.FourthOptionCheck.Location = New System.Drawing.Point(556, 161)
        Me.FourthOptionCheck.Name = StringTable.Lookup(401794017)
        Me.FourthOptionCheck.Size = New System.Drawing.Size(97, 41)
        Me.FourthOptionCheck.TabIndex = 3
        Me.FourthOptionCheck.Text = StringTable.Lookup(401793937)
        Me.FourthOptionCheck.UseVisualStyleBackColor = True
        '
        'FirstCountTextBox
        '
        Me.FirstCountTextBox.Location = New System.Drawing.Point(229, 311)
        Me.FirstCountTextBox.Name = StringTable.Lookup(401793944)
        Me.FirstCountTextBox.Size = New System.Drawing.Size(100, 49)
        Me.FirstCountTextBox.TabIndex = 4
        Me.FirstCountTextBox.Text = StringTable.Lookup(401793929)
        '
        'FirstSizeTextBox
        '
        Me.FirstSizeTextBox.Location = New System.Drawing.Point(398, 311)
        Me.FirstSizeTextBox.Name = StringTable.Lookup(401793969)
        Me.FirstSizeTextBox.Size = New System.Drawing.Size(100, 49)
        Me.FirstSizeTextBox.TabIndex = 5
        Me.FirstSizeTextBox.Text = StringTable.Lookup(401793958)
        '
        'TimesLabel
        '
        Me.TimesLabel.AutoSize = True
        Me.TimesLabel.Location = New System.Drawing.Point(347, 324)
        Me.TimesLabel.Name = StringTable.Lookup(401783040)
        Me.TimesLabel.Size = New System.Drawing.Size(33, 36)
        Me.TimesLabel.TabIndex = 6
        Me.TimesLabel.Text = StringTable.Lookup(401793961)
        '
        'FirstCountLabel
        '
        Me.FirstCountLabel.AutoSize = True
        Me.FirstCountLabel.Location = New System.Drawing.Point(85, 314)
        Me.FirstCountLabel.Name = StringTable.Lookup(401783525)
        Me.FirstCountLabel.Size = New System.Drawing.Size(105, 36)
        Me.FirstCountLabel.TabIndex = 7
        Me.FirstCountLabel.Text = StringTable.Lookup(401793873)
        '
        'SecondCountLabel
        '
        Me.SecondCountLabel.AutoSize = True
        Me.SecondCountLabel.Location = New System.Drawing.Point(85, 400)
        Me.SecondCountLabel.Name = StringTable.Lookup(401783433)
        Me.SecondCountLabel.Size = New System.Drawing.Size(105, 36)
        Me.SecondCountLabel.TabIndex = 11
        Me.SecondCountLabel.Text = StringTable.Lookup(401793860)
        '
        'SecondTimesLabel
        '
        Me.SecondTimesLabel.AutoSize = True
        Me.SecondTimesLabel.Location = New System.Drawing.Point(345, 410)
        Me.SecondTimesLabel.Name = StringTable.Lookup(401793867)
        Me.SecondTimesLabel.Size = New System.Drawing.Size(33, 36)
        Me.SecondTimesLabel.TabIndex = 10
        Me.SecondTimesLabel.Text = StringTable.Lookup(401793961)
        '
        'SecondSizeTextBox
        '
        Me.SecondSizeTextBox.Location = New System.Drawing.Point(398, 397)
        Me.SecondSizeTextBox.Name = StringTable.Lookup(401793918)
        Me.SecondSizeTextBox.Size = New System.Drawing.Size(100, 49)
        Me.SecondSizeTextBox.TabIndex = 9
        Me.SecondSizeTextBox.Text = StringTable.Lookup(401793958)
        '
        'SecondCountTextBox
        '
        Me.SecondCountTextBox.Location = New System.Drawing.Point(229, 397)
        Me.SecondCountTextBox.Name = StringTable.Lookup(401793903)
        Me.SecondCountTextBox.Size = New System.Drawing.Size(100, 49)
        Me.SecondCountTextBox.TabIndex = 8
        Me.SecondCountTextBox.Text = StringTable.Lookup(401793929)
        '
        'OptionsLabel
        '
        Me.OptionsLabel.AutoSize = True
        Me.OptionsLabel.Location = New System.Drawing.Point(47, 161)
        Me.OptionsLabel.Name = StringTable.Lookup(401793820)
        Me.OptionsLabel.Size = New System.Drawing.Size(159, 36)
        Me.OptionsLabel.TabIndex = 12
        Me.OptionsLabel.Text = StringTable.Lookup(401793795)
        '
        'ItemsLabel
        '
        Me.ItemsLabel.AutoSize = True
        Me.ItemsLabel.Location = New System.Drawing.Point(47, 555)
        Me.ItemsLabel.Name = StringTable.Lookup(401793840)
        Me.ItemsLabel.Size = New System.Drawing.Size(159, 36)
        Me.ItemsLabel.TabIndex = 13
        Me.ItemsLabel.Text = StringTable.Lookup(401793831)
        '
        'ItemCountTextBox
        '
        Me.ItemCountTextBox.Location = New System.Drawing.Point(229, 552)
        Me.ItemCountTextBox.Name = StringTable.Lookup(401800404)
        Me.ItemCountTextBox.Size = New System.Drawing.Size(269, 49)
        Me.ItemCountTextBox.TabIndex = 14
        Me.ItemCountTextBox.Text = StringTable.Lookup(401800389)
        '
        'ItemCountLabel
        '
        Me.ItemCountLabel.AutoSize = True
        Me.ItemCountLabel.Location = New System.Drawing.Point(85, 476)
        Me.ItemCountLabel.Name = StringTable.Lookup(401800396)
        Me.ItemCountLabel.Size = New System.Drawing.Size(105, 36)
        Me.ItemCountLabel.TabIndex = 18
        Me.ItemCountLabel.Text = StringTable.Lookup(401800435)
        '
        'CountTimesLabel
        '
        Me.CountTimesLabel.AutoSize = True
        Me.CountTimesLabel.Location = New System.Drawing.Point(345, 486)
        Me.CountTimesLabel.Name = StringTable.Lookup(401800422)
        Me.CountTimesLabel.Size = New System.Drawing.Size(33, 36)
        Me.CountTimesLabel.TabIndex = 17
        Me.CountTimesLabel.Text = StringTable.Lookup(401793961)
        '
        'FirstTableSizeTextBox
        '
        Me.FirstTableSizeTextBox.Enabled = False
        Me.FirstTableSizeTextBox.Location = New System.Drawing.Point(398, 473)
        Me.FirstTableSizeTextBox.Name = StringTable.Lookup(401800341)
        Me.FirstTableSizeTextBox.Size = New System.Drawing.Size(100, 49)
        Me.FirstTableSizeTextBox.TabIndex = 16
        Me.FirstTableSizeTextBox.Text = StringTable.Lookup(401793958)
        '
        'SecondTableSizeTextBox
        '
        Me.SecondTableSizeTextBox.Enabled = False
        Me.SecondTableSizeTextBox.Location = New System.Drawing.Point(229, 473)
        Me.SecondTableSizeTextBox.Name = StringTable.Lookup(401800346)
        Me.SecondTableSizeTextBox.Size = New System.Drawing.Size(100, 49)
        Me.SecondTableSizeTextBox.TabIndex = 15
        Me.SecondTableSizeTextBox.Text = StringTable.Lookup(401793929)
        '
        'GenerateButton
        '
        Me.GenerateButton.Location = New System.Drawing.Point(229, 745)
        Me.GenerateButton.Name = StringTable.Lookup(401783509)
        Me.GenerateButton.Size = New System.Drawing.Size(269, 90)
        Me.GenerateButton.TabIndex = 19
        Me.GenerateButton.Text = StringTable.Lookup(401800331)
        Me.GenerateButton.UseVisualStyleBackColor = True
        '
        'StatusLabel
        '
        Me.StatusLabel.AutoSize = True
        Me.StatusLabel.Location = New System.Drawing.Point(300, 825)
        Me.StatusLabel.Name = StringTable.Lookup(401800376)
        Me.StatusLabel.Size = New System.Drawing.Size(0, 36)
        Me.StatusLabel.TabIndex = 20
        '
        'HintLabel
        '
        Me.HintLabel.AutoSize = True
        Me.HintLabel.Location = New System.Drawing.Point(47, 250)
        Me.HintLabel.Name = StringTable.Lookup(401800367)
        Me.HintLabel.Size = New System.Drawing.Size(0, 36)
        Me.HintLabel.TabIndex = 21
        '
        'InstructionLabel
        '
        Me.InstructionLabel.AutoSize = True
        Me.InstructionLabel.Location = New System.Drawing.Point(67, 237)
        Me.InstructionLabel.Name = StringTable.Lookup(401800285)
        Me.InstructionLabel.Size = New System.Drawing.Size(123, 36)
        Me.InstructionLabel.TabIndex = 22
        Me.InstructionLabel.Text = StringTable.Lookup(401800259)
        '
        'ItemsPerTableTextBox
        '
        Me.ItemsPerTableTextBox.Location = New System.Drawing.Point(229, 638)
        Me.ItemsPerTableTextBox.Name = StringTable.Lookup(401800310)
        Me.ItemsPerTableTextBox.Size = New System.Drawing.Size(269, 49)
        Me.ItemsPerTableTextBox.TabIndex = 24
        Me.ItemsPerTableTextBox.Text = StringTable.Lookup(401800295)
        '
        'ItemsPerTableLabel
        '
        Me.ItemsPerTableLabel.AutoSize = True
        Me.ItemsPerTableLabel.Location = New System.Drawing.Point(47, 641)
        Me.ItemsPerTableLabel.Name = StringTable.Lookup(401800303)
        Me.ItemsPerTableLabel.Size = New System.Drawing.Size(159, 36)
        Me.ItemsPerTableLabel.TabIndex = 23
        Me.ItemsPerTableLabel.Text = StringTable.Lookup(401800221)
        '
        'TableBuilderForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(18.0!, 36.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(698, 881)
        Me.Controls.Add(Me.ItemsPerTableTextBox)
        Me.Controls.Add(Me.ItemsPerTableLabel)
        Me.Controls.Add(Me.InstructionLabel)
        Me.Controls.Add(Me.HintLabel)
        Me.Controls.Add(Me.StatusLabel)
        Me.Controls.Add(Me.GenerateButton)
        Me.Controls.Add(Me.ItemCountLabel)
        Me.Controls.Add(Me.CountTimesLabel)
        Me.Controls.Add(Me.FirstTableSizeTextBox)
        Me.Controls.Add(Me.SecondTableSizeTextBox)
        Me.Controls.Add(Me.ItemCountTextBox)
        Me.Controls.Add(Me.ItemsLabel)
        Me.Controls.Add(Me.OptionsLabel)
        Me.Controls.Add(Me.SecondCountLabel)
        Me.Controls.Add(Me.SecondTimesLabel)
        Me.Controls.Add(Me.SecondSizeTextBox)
        Me.Controls.Add(Me.SecondCountTextBox)
        Me.Controls.Add(Me.FirstCountLabel)
        Me.Controls.Add(Me.TimesLabel)
        Me.Controls.Add(Me.FirstSizeTextBox)
        Me.Controls.Add(Me.FirstCountTextBox)
        Me.Controls.Add(Me.FourthOptionCheck)
        Me.Controls.Add(Me.ThirdOptionCheck)
        Me.Controls.Add(Me.SecondOptionCheck)
        Me.Controls.Add(Me.FirstOptionCheck)
        Me.Name = StringTable.Lookup(401800194)
        Me.ShowIcon = False
        Me.Text = StringTable.Lookup(401800240)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents FirstOptionCheck As CheckBox
    Friend WithEvents SecondOptionCheck As CheckBox
    Friend WithEvents ThirdOptionCheck As CheckBox
    Friend WithEvents FourthOptionCheck As CheckBox
    Friend WithEvents FirstCountTextBox As TextBox
    Friend WithEvents FirstSizeTextBox As TextBox
    Friend WithEvents TimesLabel As Label
    Friend WithEvents FirstCountLabel As Label
    Friend WithEvents SecondCountLabel As Label
    Friend WithEvents SecondTimesLabel As Label
    Friend WithEvents SecondSizeTextBox As TextBox
    Friend WithEvents SecondCountTextBox As TextBox
    Friend WithEvents OptionsLabel As Label
    Friend WithEvents ItemsLabel As Label
    Friend WithEvents ItemCountTextBox As TextBox
    Friend WithEvents ItemCountLabel As Label
    Friend WithEvents CountTimesLabel As Label
    Friend WithEvents FirstTableSizeTextBox As TextBox
    Friend WithEvents SecondTableSizeTextBox As TextBox
    Friend WithEvents GenerateButton As Button
    Friend WithEvents StatusLabel As Label
    Friend WithEvents HintLabel As Label
    Friend WithEvents InstructionLabel As Label
    Friend WithEvents ItemsPerTableTextBox As TextBox
    Friend WithEvents ItemsPerTableLabel As Label
End Class
