<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SettingsForm
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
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

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SettingsForm))
        Me.MainTabs = New System.Windows.Forms.TabControl()
        Me.PathsTab = New System.Windows.Forms.TabPage()
        Me.FontGroup = New System.Windows.Forms.GroupBox()
        Me.TitleBox = New System.Windows.Forms.TextBox()
        Me.BodyBox = New System.Windows.Forms.TextBox()
        Me.FooterBox = New System.Windows.Forms.TextBox()
        Me.tbxWord = New System.Windows.Forms.TextBox()
        Me.FontHintLabel = New System.Windows.Forms.Label()
        Me.FontNameLabel = New System.Windows.Forms.Label()
        Me.FontSizeLabel = New System.Windows.Forms.Label()
        Me.FontStyleLabel = New System.Windows.Forms.Label()
        Me.FontColorLabel = New System.Windows.Forms.Label()
        Me.PathGroup = New System.Windows.Forms.GroupBox()
        Me.PathBox = New System.Windows.Forms.TextBox()
        Me.PathLabel = New System.Windows.Forms.Label()
        Me.GridGroup = New System.Windows.Forms.GroupBox()
        Me.ExportButton = New System.Windows.Forms.Button()
        Me.GridView = New System.Windows.Forms.DataGridView()
        Me.NameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DescriptionColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TypeColumn = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.GroupColumn = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.WidthColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.HeightColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VisibleColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ReadOnlyColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.FontColumn = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.SortColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CheckLabelTwo = New System.Windows.Forms.Label()
        Me.PrintCheck = New System.Windows.Forms.CheckBox()
        Me.PrintLabel = New System.Windows.Forms.Label()
        Me.ExportCheck = New System.Windows.Forms.CheckBox()
        Me.LabelThree = New System.Windows.Forms.Label()
        Me.LabelFour = New System.Windows.Forms.Label()
        Me.ThirdCheck = New System.Windows.Forms.CheckBox()
        Me.CheckLabelOne = New System.Windows.Forms.Label()
        Me.FlagCheckOne = New System.Windows.Forms.CheckBox()
        Me.OptionsTab = New System.Windows.Forms.TabPage()
        Me.ModeTwoRadio = New System.Windows.Forms.RadioButton()
        Me.ModeLabel = New System.Windows.Forms.Label()
        Me.ModeOneRadio = New System.Windows.Forms.RadioButton()
        Me.FontDialog = New System.Windows.Forms.FontDialog()
        Me.MainTabs.SuspendLayout()
        Me.PathsTab.SuspendLayout()
        Me.FontGroup.SuspendLayout()
        Me.PathGroup.SuspendLayout()
        Me.GridGroup.SuspendLayout()
        CType(Me.GridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.OptionsTab.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainTabs
        '
        Me.MainTabs.Controls.Add(Me.PathsTab)
        Me.MainTabs.Controls.Add(Me.OptionsTab)
        Me.MainTabs.Cursor = System.Windows.Forms.Cursors.Default
        Me.MainTabs.Location = New System.Drawing.Point(-5, 26)
        Me.MainTabs.Name = "MainTabs"
        Me.MainTabs.SelectedIndex = 0
        Me.MainTabs.Size = New System.Drawing.Size(1373, 1720)
        Me.MainTabs.TabIndex = 0
        '
        'PathsTab
        '
        Me.PathsTab.BackColor = System.Drawing.SystemColors.Control
        Me.PathsTab.Controls.Add(Me.FontGroup)
        Me.PathsTab.Controls.Add(Me.PathGroup)
        Me.PathsTab.Controls.Add(Me.GridGroup)
        Me.PathsTab.Location = New System.Drawing.Point(12, 58)
        Me.PathsTab.Name = "PathsTab"
        Me.PathsTab.Padding = New System.Windows.Forms.Padding(3)
        Me.PathsTab.Size = New System.Drawing.Size(1349, 1650)
        Me.PathsTab.TabIndex = 0
        Me.PathsTab.Text = "软件相关"
        '
        'FontGroup
        '
        Me.FontGroup.Controls.Add(Me.TitleBox)
        Me.FontGroup.Controls.Add(Me.BodyBox)
        Me.FontGroup.Controls.Add(Me.FooterBox)
        Me.FontGroup.Controls.Add(Me.tbxWord)
        Me.FontGroup.Controls.Add(Me.FontHintLabel)
        Me.FontGroup.Controls.Add(Me.FontNameLabel)
        Me.FontGroup.Controls.Add(Me.FontSizeLabel)
        Me.FontGroup.Controls.Add(Me.FontStyleLabel)
        Me.FontGroup.Controls.Add(Me.FontColorLabel)
        Me.FontGroup.Location = New System.Drawing.Point(22, 1139)
        Me.FontGroup.Name = "FontGroup"
        Me.FontGroup.Size = New System.Drawing.Size(1282, 469)
        Me.FontGroup.TabIndex = 11
        Me.FontGroup.TabStop = False
        Me.FontGroup.Text = "默认路径"
        '
        'TitleBox
        '
        Me.TitleBox.Location = New System.Drawing.Point(108, 349)
        Me.TitleBox.Name = "TitleBox"
        Me.TitleBox.Size = New System.Drawing.Size(242, 49)
        Me.TitleBox.TabIndex = 14
        '
        'BodyBox
        '
        Me.BodyBox.Location = New System.Drawing.Point(108, 278)
        Me.BodyBox.Name = "BodyBox"
        Me.BodyBox.Size = New System.Drawing.Size(242, 49)
        Me.BodyBox.TabIndex = 13
        '
        'FooterBox
        '
        Me.FooterBox.Location = New System.Drawing.Point(108, 207)
        Me.FooterBox.Name = "FooterBox"
        Me.FooterBox.Size = New System.Drawing.Size(242, 49)
        Me.FooterBox.TabIndex = 12
        '
        'tbxWord
        '
        Me.tbxWord.Location = New System.Drawing.Point(108, 136)
        Me.tbxWord.Name = "tbxWord"
        Me.tbxWord.Size = New System.Drawing.Size(242, 49)
        Me.tbxWord.TabIndex = 11
        '
        'FontHintLabel
        '
        Me.FontHintLabel.AutoSize = True
        Me.FontHintLabel.Font = New System.Drawing.Font("宋体", 7.0!)
        Me.FontHintLabel.Location = New System.Drawing.Point(29, 79)
        Me.FontHintLabel.Name = "FontHintLabel"
        Me.FontHintLabel.Size = New System.Drawing.Size(964, 28)
        Me.FontHintLabel.TabIndex = 10
        Me.FontHintLabel.Text = "注：““规则跟随””和““指路模块””是可以根据需求另外设置的，通用、行政处罚、民事案件系列的““规则跟随””和““指路模块””在默认路径下"
        '
        'FontNameLabel
        '
        Me.FontNameLabel.AutoSize = True
        Me.FontNameLabel.Location = New System.Drawing.Point(35, 355)
        Me.FontNameLabel.Name = "FontNameLabel"
        Me.FontNameLabel.Size = New System.Drawing.Size(51, 36)
        Me.FontNameLabel.TabIndex = 6
        Me.FontNameLabel.Text = "规则跟随"
        '
        'FontSizeLabel
        '
        Me.FontSizeLabel.AutoSize = True
        Me.FontSizeLabel.Location = New System.Drawing.Point(35, 284)
        Me.FontSizeLabel.Name = "FontSizeLabel"
        Me.FontSizeLabel.Size = New System.Drawing.Size(51, 36)
        Me.FontSizeLabel.TabIndex = 4
        Me.FontSizeLabel.Text = "指路模块"
        '
        'FontStyleLabel
        '
        Me.FontStyleLabel.AutoSize = True
        Me.FontStyleLabel.Location = New System.Drawing.Point(35, 213)
        Me.FontStyleLabel.Name = "FontStyleLabel"
        Me.FontStyleLabel.Size = New System.Drawing.Size(51, 36)
        Me.FontStyleLabel.TabIndex = 2
        Me.FontStyleLabel.Text = "Excel"
        '
        'FontColorLabel
        '
        Me.FontColorLabel.AutoSize = True
        Me.FontColorLabel.Location = New System.Drawing.Point(35, 142)
        Me.FontColorLabel.Name = "FontColorLabel"
        Me.FontColorLabel.Size = New System.Drawing.Size(51, 36)
        Me.FontColorLabel.TabIndex = 0
        Me.FontColorLabel.Text = "Word"
        '
        'PathGroup
        '
        Me.PathGroup.Controls.Add(Me.PathBox)
        Me.PathGroup.Controls.Add(Me.PathLabel)
        Me.PathGroup.Location = New System.Drawing.Point(22, 894)
        Me.PathGroup.Name = "PathGroup"
        Me.PathGroup.Size = New System.Drawing.Size(1282, 200)
        Me.PathGroup.TabIndex = 1
        Me.PathGroup.TabStop = False
        Me.PathGroup.Text = "个人信息"
        '
        'PathBox
        '
        Me.PathBox.Location = New System.Drawing.Point(34, 122)
        Me.PathBox.Name = "PathBox"
        Me.PathBox.Size = New System.Drawing.Size(553, 49)
        Me.PathBox.TabIndex = 12
        '
        'PathLabel
        '
        Me.PathLabel.AutoSize = True
        Me.PathLabel.Font = New System.Drawing.Font("宋体", 7.0!)
        Me.PathLabel.Location = New System.Drawing.Point(29, 69)
        Me.PathLabel.Name = "PathLabel"
        Me.PathLabel.Size = New System.Drawing.Size(894, 28)
        Me.PathLabel.TabIndex = 11
        Me.PathLabel.Text = "注：本数据只在云盘的话务工作内容统计中有效。正式的统计在统计系统问卷处搜集。"
        '
        'GridGroup
        '
        Me.GridGroup.Controls.Add(Me.ExportButton)
        Me.GridGroup.Controls.Add(Me.GridView)
        Me.GridGroup.Controls.Add(Me.CheckLabelTwo)
        Me.GridGroup.Controls.Add(Me.PrintCheck)
        Me.GridGroup.Controls.Add(Me.PrintLabel)
        Me.GridGroup.Controls.Add(Me.ExportCheck)
        Me.GridGroup.Controls.Add(Me.LabelThree)
        Me.GridGroup.Controls.Add(Me.LabelFour)
        Me.GridGroup.Controls.Add(Me.ThirdCheck)
        Me.GridGroup.Controls.Add(Me.CheckLabelOne)
        Me.GridGroup.Controls.Add(Me.FlagCheckOne)
        Me.GridGroup.Location = New System.Drawing.Point(22, 20)
        Me.GridGroup.Name = "GridGroup"
        Me.GridGroup.Size = New System.Drawing.Size(1282, 845)
        Me.GridGroup.TabIndex = 0
        Me.GridGroup.TabStop = False
        Me.GridGroup.Text = "工作内容"
        '
        'ExportButton
        '
        Me.ExportButton.Location = New System.Drawing.Point(31, 557)
        Me.ExportButton.Name = "ExportButton"
        Me.ExportButton.Size = New System.Drawing.Size(274, 83)
        Me.ExportButton.TabIndex = 65
        Me.ExportButton.Text = "保存更改"
        Me.ExportButton.UseVisualStyleBackColor = True
        '
        'GridView
        '
        Me.GridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.NameColumn, Me.DescriptionColumn, Me.TypeColumn, Me.GroupColumn, Me.WidthColumn, Me.HeightColumn, Me.VisibleColumn, Me.ReadOnlyColumn, Me.FontColumn, Me.SortColumn})
        Me.GridView.Location = New System.Drawing.Point(6, 48)
        Me.GridView.Name = "GridView"
        Me.GridView.RowHeadersVisible = False
        Me.GridView.RowHeadersWidth = 123
        Me.GridView.RowTemplate.Height = 51
        Me.GridView.Size = New System.Drawing.Size(1270, 481)
        Me.GridView.TabIndex = 64
        '
        'NameColumn
        '
        Me.NameColumn.HeaderText = "显示名称"
        Me.NameColumn.MinimumWidth = 15
        Me.NameColumn.Name = "NameColumn"
        Me.NameColumn.Width = 150
        '
        'DescriptionColumn
        '
        Me.DescriptionColumn.HeaderText = "自定义工作内容"
        Me.DescriptionColumn.MinimumWidth = 15
        Me.DescriptionColumn.Name = "DescriptionColumn"
        Me.DescriptionColumn.Width = 500
        '
        'TypeColumn
        '
        Me.TypeColumn.HeaderText = "正文字体"
        Me.TypeColumn.MinimumWidth = 15
        Me.TypeColumn.Name = "TypeColumn"
        Me.TypeColumn.Width = 300
        '
        'GroupColumn
        '
        Me.GroupColumn.HeaderText = "表格内字体"
        Me.GroupColumn.MinimumWidth = 15
        Me.GroupColumn.Name = "GroupColumn"
        Me.GroupColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.GroupColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.GroupColumn.Width = 200
        '
        'WidthColumn
        '
        Me.WidthColumn.HeaderText = "字号（号）"
        Me.WidthColumn.MinimumWidth = 15
        Me.WidthColumn.Name = "WidthColumn"
        Me.WidthColumn.Width = 150
        '
        'HeightColumn
        '
        Me.HeightColumn.HeaderText = "段前间距（行）"
        Me.HeightColumn.MinimumWidth = 15
        Me.HeightColumn.Name = "HeightColumn"
        Me.HeightColumn.Width = 150
        '
        'VisibleColumn
        '
        Me.VisibleColumn.HeaderText = "表格超出页边距"
        Me.VisibleColumn.MinimumWidth = 15
        Me.VisibleColumn.Name = "VisibleColumn"
        Me.VisibleColumn.Width = 300
        '
        'ReadOnlyColumn
        '
        Me.ReadOnlyColumn.HeaderText = "固定表格行距"
        Me.ReadOnlyColumn.MinimumWidth = 15
        Me.ReadOnlyColumn.Name = "ReadOnlyColumn"
        Me.ReadOnlyColumn.Width = 300
        '
        'FontColumn
        '
        Me.FontColumn.HeaderText = "启用该工作内容"
        Me.FontColumn.Items.AddRange(New Object() {"是", "否", "ai插入暂存文件", "在其他路径但兼容计算机"})
        Me.FontColumn.MinimumWidth = 15
        Me.FontColumn.Name = "FontColumn"
        Me.FontColumn.Width = 150
        '
        'SortColumn
        '
        Me.SortColumn.HeaderText = "路径"
        Me.SortColumn.MinimumWidth = 15
        Me.SortColumn.Name = "SortColumn"
        Me.SortColumn.Width = 200
        '
        'CheckLabelTwo
        '
        Me.CheckLabelTwo.AutoSize = True
        Me.CheckLabelTwo.Location = New System.Drawing.Point(756, 774)
        Me.CheckLabelTwo.Name = "CheckLabelTwo"
        Me.CheckLabelTwo.Size = New System.Drawing.Size(105, 36)
        Me.CheckLabelTwo.TabIndex = 63
        Me.CheckLabelTwo.Text = "新插文字"
        '
        'PrintCheck
        '
        Me.PrintCheck.AutoSize = True
        Me.PrintCheck.Location = New System.Drawing.Point(708, 769)
        Me.PrintCheck.Name = "PrintCheck"
        Me.PrintCheck.Size = New System.Drawing.Size(42, 41)
        Me.PrintCheck.TabIndex = 62
        Me.PrintCheck.UseVisualStyleBackColor = True
        '
        'PrintLabel
        '
        Me.PrintLabel.AutoSize = True
        Me.PrintLabel.Location = New System.Drawing.Point(462, 774)
        Me.PrintLabel.Name = "PrintLabel"
        Me.PrintLabel.Size = New System.Drawing.Size(159, 36)
        Me.PrintLabel.TabIndex = 61
        Me.PrintLabel.Text = "删除行末空格"
        '
        'ExportCheck
        '
        Me.ExportCheck.AutoSize = True
        Me.ExportCheck.Location = New System.Drawing.Point(414, 769)
        Me.ExportCheck.Name = "ExportCheck"
        Me.ExportCheck.Size = New System.Drawing.Size(42, 41)
        Me.ExportCheck.TabIndex = 60
        Me.ExportCheck.UseVisualStyleBackColor = True
        '
        'LabelThree
        '
        Me.LabelThree.AutoSize = True
        Me.LabelThree.Location = New System.Drawing.Point(240, 774)
        Me.LabelThree.Name = "LabelThree"
        Me.LabelThree.Size = New System.Drawing.Size(123, 36)
        Me.LabelThree.TabIndex = 59
        Me.LabelThree.Text = "新插文字"
        '
        'LabelFour
        '
        Me.LabelFour.AutoSize = True
        Me.LabelFour.Location = New System.Drawing.Point(26, 769)
        Me.LabelFour.Name = "LabelFour"
        Me.LabelFour.Size = New System.Drawing.Size(159, 36)
        Me.LabelFour.TabIndex = 58
        Me.LabelFour.Text = "删除行末空格"
        '
        'ThirdCheck
        '
        Me.ThirdCheck.AutoSize = True
        Me.ThirdCheck.Location = New System.Drawing.Point(192, 769)
        Me.ThirdCheck.Name = "ThirdCheck"
        Me.ThirdCheck.Size = New System.Drawing.Size(42, 41)
        Me.ThirdCheck.TabIndex = 57
        Me.ThirdCheck.UseVisualStyleBackColor = True
        '
        'CheckLabelOne
        '
        Me.CheckLabelOne.AutoSize = True
        Me.CheckLabelOne.Location = New System.Drawing.Point(25, 688)
        Me.CheckLabelOne.Name = "CheckLabelOne"
        Me.CheckLabelOne.Size = New System.Drawing.Size(159, 36)
        Me.CheckLabelOne.TabIndex = 56
        Me.CheckLabelOne.Text = "保存为副本"
        '
        'FlagCheckOne
        '
        Me.FlagCheckOne.AutoSize = True
        Me.FlagCheckOne.Location = New System.Drawing.Point(191, 688)
        Me.FlagCheckOne.Name = "FlagCheckOne"
        Me.FlagCheckOne.Size = New System.Drawing.Size(42, 41)
        Me.FlagCheckOne.TabIndex = 55
        Me.FlagCheckOne.UseVisualStyleBackColor = True
        '
        'OptionsTab
        '
        Me.OptionsTab.BackColor = System.Drawing.SystemColors.Control
        Me.OptionsTab.Controls.Add(Me.ModeTwoRadio)
        Me.OptionsTab.Controls.Add(Me.ModeLabel)
        Me.OptionsTab.Controls.Add(Me.ModeOneRadio)
        Me.OptionsTab.Location = New System.Drawing.Point(12, 58)
        Me.OptionsTab.Name = "OptionsTab"
        Me.OptionsTab.Padding = New System.Windows.Forms.Padding(3)
        Me.OptionsTab.Size = New System.Drawing.Size(1349, 1650)
        Me.OptionsTab.TabIndex = 2
        Me.OptionsTab.Text = "设置文件"
        '
        'ModeTwoRadio
        '
        Me.ModeTwoRadio.AutoSize = True
        Me.ModeTwoRadio.Location = New System.Drawing.Point(526, 65)
        Me.ModeTwoRadio.Name = "ModeTwoRadio"
        Me.ModeTwoRadio.Size = New System.Drawing.Size(131, 40)
        Me.ModeTwoRadio.TabIndex = 2
        Me.ModeTwoRadio.TabStop = True
        Me.ModeTwoRadio.Text = "简单模式"
        Me.ModeTwoRadio.UseVisualStyleBackColor = True
        '
        'ModeLabel
        '
        Me.ModeLabel.AutoSize = True
        Me.ModeLabel.Location = New System.Drawing.Point(44, 65)
        Me.ModeLabel.Name = "ModeLabel"
        Me.ModeLabel.Size = New System.Drawing.Size(231, 36)
        Me.ModeLabel.TabIndex = 1
        Me.ModeLabel.Text = "AI高级设置模式"
        '
        'ModeOneRadio
        '
        Me.ModeOneRadio.AutoSize = True
        Me.ModeOneRadio.Location = New System.Drawing.Point(334, 65)
        Me.ModeOneRadio.Name = "ModeOneRadio"
        Me.ModeOneRadio.Size = New System.Drawing.Size(131, 40)
        Me.ModeOneRadio.TabIndex = 0
        Me.ModeOneRadio.TabStop = True
        Me.ModeOneRadio.Text = "自选模式"
        Me.ModeOneRadio.UseVisualStyleBackColor = True
        '
        'FontDialog
        '
        '
        'SettingsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(18.0!, 36.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(1373, 1749)
        Me.Controls.Add(Me.MainTabs)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SettingsForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "偏好设置"
        Me.TopMost = True
        Me.MainTabs.ResumeLayout(False)
        Me.PathsTab.ResumeLayout(False)
        Me.FontGroup.ResumeLayout(False)
        Me.FontGroup.PerformLayout()
        Me.PathGroup.ResumeLayout(False)
        Me.PathGroup.PerformLayout()
        Me.GridGroup.ResumeLayout(False)
        Me.GridGroup.PerformLayout()
        CType(Me.GridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.OptionsTab.ResumeLayout(False)
        Me.OptionsTab.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents MainTabs As TabControl
    Friend WithEvents PathsTab As TabPage
    Friend WithEvents GridGroup As GroupBox
    Friend WithEvents FontDialog As FontDialog
    Friend WithEvents PathGroup As GroupBox
    Friend WithEvents PathLabel As Label
    Friend WithEvents PathBox As TextBox
    Friend WithEvents FontGroup As GroupBox
    Friend WithEvents FontHintLabel As Label
    Friend WithEvents FontNameLabel As Label
    Friend WithEvents FontSizeLabel As Label
    Friend WithEvents FontStyleLabel As Label
    Friend WithEvents FontColorLabel As Label
    Friend WithEvents TitleBox As TextBox
    Friend WithEvents BodyBox As TextBox
    Friend WithEvents FooterBox As TextBox
    Friend WithEvents tbxWord As TextBox
    Friend WithEvents OptionsTab As TabPage
    Friend WithEvents ModeTwoRadio As RadioButton
    Friend WithEvents ModeLabel As Label
    Friend WithEvents ModeOneRadio As RadioButton
    Friend WithEvents CheckLabelOne As Label
    Friend WithEvents FlagCheckOne As CheckBox
    Friend WithEvents CheckLabelTwo As Label
    Friend WithEvents PrintCheck As CheckBox
    Friend WithEvents PrintLabel As Label
    Friend WithEvents ExportCheck As CheckBox
    Friend WithEvents LabelThree As Label
    Friend WithEvents LabelFour As Label
    Friend WithEvents ThirdCheck As CheckBox
    Friend WithEvents GridView As DataGridView
    Friend WithEvents ExportButton As Button
    Friend WithEvents NameColumn As DataGridViewTextBoxColumn
    Friend WithEvents DescriptionColumn As DataGridViewTextBoxColumn
    Friend WithEvents TypeColumn As DataGridViewComboBoxColumn
    Friend WithEvents GroupColumn As DataGridViewComboBoxColumn
    Friend WithEvents WidthColumn As DataGridViewTextBoxColumn
    Friend WithEvents HeightColumn As DataGridViewTextBoxColumn
    Friend WithEvents VisibleColumn As DataGridViewCheckBoxColumn
    Friend WithEvents ReadOnlyColumn As DataGridViewCheckBoxColumn
    Friend WithEvents FontColumn As DataGridViewComboBoxColumn
    Friend WithEvents SortColumn As DataGridViewTextBoxColumn
End Class
