<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UploadDoc
    Inherits AntdUI.Window

    'Window 重写 Dispose，以清理组件列表。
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
        Me.TitleBar = New AntdUI.WindowBar()
        Me.LabelTitle = New AntdUI.Label()
        Me.LabelDescription = New AntdUI.Label()
        Me.LabelFile = New AntdUI.Label()
        Me.LabelPreview = New AntdUI.Label()
        Me.PreviewBox = New System.Windows.Forms.PictureBox()
        Me.TitleInput = New AntdUI.Input()
        Me.DescriptionInput = New AntdUI.Input()
        Me.PathInput = New AntdUI.Input()
        Me.FilePathInput = New AntdUI.Input()
        Me.LabelSource = New AntdUI.Label()
        Me.SubmitButton = New AntdUI.Button()
        Me.PageButton = New AntdUI.Button()
        Me.CopyButton = New AntdUI.Button()
        Me.HelpLabel = New AntdUI.Label()
        Me.LabelHint = New AntdUI.Label()
        Me.OptionCheckbox = New AntdUI.Checkbox()
        CType(Me.PreviewBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TitleBar
        '
        Me.TitleBar.Location = New System.Drawing.Point(2, 1)
        Me.TitleBar.MaximizeBox = False
        Me.TitleBar.MinimizeBox = False
        Me.TitleBar.Name = "WindowBar1"
        Me.TitleBar.ShowIcon = False
        Me.TitleBar.Size = New System.Drawing.Size(395, 23)
        Me.TitleBar.TabIndex = 0
        Me.TitleBar.Text = "上传文档素材"
        '
        'LabelTitle
        '
        Me.LabelTitle.Location = New System.Drawing.Point(31, 36)
        Me.LabelTitle.Name = "Label1"
        Me.LabelTitle.Size = New System.Drawing.Size(75, 23)
        Me.LabelTitle.TabIndex = 1
        Me.LabelTitle.Text = "标题"
        '
        'LabelDescription
        '
        Me.LabelDescription.Location = New System.Drawing.Point(31, 65)
        Me.LabelDescription.Name = "Label2"
        Me.LabelDescription.Size = New System.Drawing.Size(75, 23)
        Me.LabelDescription.TabIndex = 2
        Me.LabelDescription.Text = "正文内容"
        '
        'LabelFile
        '
        Me.LabelFile.Location = New System.Drawing.Point(31, 140)
        Me.LabelFile.Name = "Label3"
        Me.LabelFile.Size = New System.Drawing.Size(75, 23)
        Me.LabelFile.TabIndex = 3
        Me.LabelFile.Text = "出处"
        '
        'LabelPreview
        '
        Me.LabelPreview.Location = New System.Drawing.Point(31, 173)
        Me.LabelPreview.Name = "Label4"
        Me.LabelPreview.Size = New System.Drawing.Size(75, 23)
        Me.LabelPreview.TabIndex = 4
        Me.LabelPreview.Text = "素材图片"
        '
        'PreviewBox
        '
        Me.PreviewBox.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.PreviewBox.Location = New System.Drawing.Point(97, 173)
        Me.PreviewBox.Name = "PictureBox1"
        Me.PreviewBox.Size = New System.Drawing.Size(194, 108)
        Me.PreviewBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PreviewBox.TabIndex = 5
        Me.PreviewBox.TabStop = False
        '
        'TitleInput
        '
        Me.TitleInput.Location = New System.Drawing.Point(97, 36)
        Me.TitleInput.Name = "InputTitle"
        Me.TitleInput.Radius = 4
        Me.TitleInput.Size = New System.Drawing.Size(194, 23)
        Me.TitleInput.TabIndex = 6
        Me.TitleInput.WaveSize = 0
        '
        'DescriptionInput
        '
        Me.DescriptionInput.Location = New System.Drawing.Point(97, 65)
        Me.DescriptionInput.Multiline = True
        Me.DescriptionInput.Name = "InputContent"
        Me.DescriptionInput.Radius = 4
        Me.DescriptionInput.Size = New System.Drawing.Size(194, 69)
        Me.DescriptionInput.TabIndex = 7
        Me.DescriptionInput.WaveSize = 0
        '
        'PathInput
        '
        Me.PathInput.Location = New System.Drawing.Point(97, 140)
        Me.PathInput.Name = "InputSource"
        Me.PathInput.PlaceholderText = "选填，如《人民日报》"
        Me.PathInput.Radius = 4
        Me.PathInput.Size = New System.Drawing.Size(194, 23)
        Me.PathInput.TabIndex = 8
        Me.PathInput.WaveSize = 0
        '
        'FilePathInput
        '
        Me.FilePathInput.Location = New System.Drawing.Point(97, 293)
        Me.FilePathInput.Name = "InputAttachment"
        Me.FilePathInput.Radius = 4
        Me.FilePathInput.Size = New System.Drawing.Size(194, 23)
        Me.FilePathInput.SuffixFore = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(243, Byte), Integer))
        Me.FilePathInput.SuffixText = "请先选择PPT/WORD素材"
        Me.FilePathInput.TabIndex = 10
        Me.FilePathInput.WaveSize = 0
        '
        'LabelSource
        '
        Me.LabelSource.Location = New System.Drawing.Point(31, 293)
        Me.LabelSource.Name = "Label5"
        Me.LabelSource.Size = New System.Drawing.Size(75, 23)
        Me.LabelSource.TabIndex = 9
        Me.LabelSource.Text = "附件"
        '
        'SubmitButton
        '
        Me.SubmitButton.Location = New System.Drawing.Point(95, 379)
        Me.SubmitButton.Name = "btnCancel"
        Me.SubmitButton.Radius = 4
        Me.SubmitButton.Size = New System.Drawing.Size(194, 40)
        Me.SubmitButton.TabIndex = 11
        Me.SubmitButton.Text = "上传"
        Me.SubmitButton.WaveSize = 0
        '
        'PageButton
        '
        Me.PageButton.Location = New System.Drawing.Point(297, 173)
        Me.PageButton.Name = "btnOk"
        Me.PageButton.Radius = 4
        Me.PageButton.Size = New System.Drawing.Size(75, 23)
        Me.PageButton.TabIndex = 14
        Me.PageButton.Text = "本地导入"
        Me.PageButton.WaveSize = 0
        '
        'CopyButton
        '
        Me.CopyButton.Location = New System.Drawing.Point(297, 293)
        Me.CopyButton.Name = "btnAttachment"
        Me.CopyButton.Radius = 4
        Me.CopyButton.Size = New System.Drawing.Size(75, 23)
        Me.CopyButton.TabIndex = 15
        Me.CopyButton.Text = "选择路径"
        Me.CopyButton.WaveSize = 0
        '
        'HelpLabel
        '
        Me.HelpLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(37, Byte), Integer), CType(CType(132, Byte), Integer), CType(CType(212, Byte), Integer))
        Me.HelpLabel.Location = New System.Drawing.Point(146, 425)
        Me.HelpLabel.Name = "btnImportWPS"
        Me.HelpLabel.Size = New System.Drawing.Size(81, 23)
        Me.HelpLabel.TabIndex = 16
        Me.HelpLabel.Text = "当前WPS素材"
        Me.HelpLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelHint
        '
        Me.LabelHint.Location = New System.Drawing.Point(31, 331)
        Me.LabelHint.Name = "Label7"
        Me.LabelHint.Size = New System.Drawing.Size(59, 23)
        Me.LabelHint.TabIndex = 17
        Me.LabelHint.Text = "私密"
        '
        'OptionCheckbox
        '
        Me.OptionCheckbox.Location = New System.Drawing.Point(97, 329)
        Me.OptionCheckbox.Name = "CheckUploadSm"
        Me.OptionCheckbox.Size = New System.Drawing.Size(23, 23)
        Me.OptionCheckbox.TabIndex = 18
        Me.OptionCheckbox.Text = ""
        '
        'UploadDoc
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(400, 460)
        Me.Controls.Add(Me.OptionCheckbox)
        Me.Controls.Add(Me.LabelHint)
        Me.Controls.Add(Me.HelpLabel)
        Me.Controls.Add(Me.CopyButton)
        Me.Controls.Add(Me.PageButton)
        Me.Controls.Add(Me.SubmitButton)
        Me.Controls.Add(Me.FilePathInput)
        Me.Controls.Add(Me.LabelSource)
        Me.Controls.Add(Me.PathInput)
        Me.Controls.Add(Me.DescriptionInput)
        Me.Controls.Add(Me.TitleInput)
        Me.Controls.Add(Me.PreviewBox)
        Me.Controls.Add(Me.LabelPreview)
        Me.Controls.Add(Me.LabelFile)
        Me.Controls.Add(Me.LabelDescription)
        Me.Controls.Add(Me.LabelTitle)
        Me.Controls.Add(Me.TitleBar)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Mode = AntdUI.TAMode.Light
        Me.Name = "UploadDoc"
        Me.Resizable = False
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "上传文档素材"
        CType(Me.PreviewBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TitleBar As AntdUI.WindowBar
    Friend WithEvents LabelTitle As AntdUI.Label
    Friend WithEvents LabelDescription As AntdUI.Label
    Friend WithEvents LabelFile As AntdUI.Label
    Friend WithEvents LabelPreview As AntdUI.Label
    Friend WithEvents PreviewBox As PictureBox
    Friend WithEvents TitleInput As AntdUI.Input
    Friend WithEvents DescriptionInput As AntdUI.Input
    Friend WithEvents PathInput As AntdUI.Input
    Friend WithEvents FilePathInput As AntdUI.Input
    Friend WithEvents LabelSource As AntdUI.Label
    Friend WithEvents SubmitButton As AntdUI.Button
    Friend WithEvents PageButton As AntdUI.Button
    Friend WithEvents CopyButton As AntdUI.Button
    Friend WithEvents HelpLabel As AntdUI.Label
    Friend WithEvents LabelHint As AntdUI.Label
    Friend WithEvents OptionCheckbox As AntdUI.Checkbox
End Class
