<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PageExportForm
    Inherits System.Windows.Forms.Form

    'Form 覆寫 Dispose 以清除元件清單。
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

    '為 Windows Form 設計工具的必要項
    Private components As System.ComponentModel.IContainer

    '注意: 以下為 Windows Form 設計工具所需的程序
    '可以使用 Windows Form 設計工具進行修改。
    '請不要使用程式碼編輯器進行修改。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.FolderLabel = New System.Windows.Forms.Label
        Me.FolderTextBox = New System.Windows.Forms.TextBox
        Me.BrowseButton = New System.Windows.Forms.Button
        Me.PagesLabel = New System.Windows.Forms.Label
        Me.AllPagesRadio = New System.Windows.Forms.RadioButton
        Me.SelectedPagesRadio = New System.Windows.Forms.RadioButton
        Me.PagesTextBox = New System.Windows.Forms.TextBox
        Me.ResolutionLabel = New System.Windows.Forms.Label
        Me.ResolutionTextBox = New System.Windows.Forms.TextBox
        Me.SizeLabel = New System.Windows.Forms.Label
        Me.SizeTextBox = New System.Windows.Forms.TextBox
        Me.ExportButton = New System.Windows.Forms.Button
        Me.FolderDialog = New System.Windows.Forms.FolderBrowserDialog
        Me.FormatLabel = New System.Windows.Forms.Label
        Me.FormatComboBox = New System.Windows.Forms.ComboBox
        Me.SuspendLayout()
        '
        'FolderLabel
        '
        Me.FolderLabel.AutoSize = True
        Me.FolderLabel.Location = New System.Drawing.Point(53, 75)
        Me.FolderLabel.Name = "Label1"
        Me.FolderLabel.Size = New System.Drawing.Size(159, 36)
        Me.FolderLabel.TabIndex = 0
        Me.FolderLabel.Text = "保存位置"
        '
        'FolderTextBox
        '
        Me.FolderTextBox.Enabled = False
        Me.FolderTextBox.Location = New System.Drawing.Point(228, 72)
        Me.FolderTextBox.Name = "TextBox1"
        Me.FolderTextBox.Size = New System.Drawing.Size(328, 49)
        Me.FolderTextBox.TabIndex = 1
        '
        'BrowseButton
        '
        Me.BrowseButton.Location = New System.Drawing.Point(575, 72)
        Me.BrowseButton.Name = "Button1"
        Me.BrowseButton.Size = New System.Drawing.Size(133, 49)
        Me.BrowseButton.TabIndex = 2
        Me.BrowseButton.Text = "修改"
        Me.BrowseButton.UseVisualStyleBackColor = True
        '
        'PagesLabel
        '
        Me.PagesLabel.AutoSize = True
        Me.PagesLabel.Location = New System.Drawing.Point(49, 184)
        Me.PagesLabel.Name = "Label2"
        Me.PagesLabel.Size = New System.Drawing.Size(159, 36)
        Me.PagesLabel.TabIndex = 3
        Me.PagesLabel.Text = "文件保存"
        '
        'AllPagesRadio
        '
        Me.AllPagesRadio.AutoSize = True
        Me.AllPagesRadio.Checked = True
        Me.AllPagesRadio.Location = New System.Drawing.Point(228, 184)
        Me.AllPagesRadio.Name = "RadioButton1"
        Me.AllPagesRadio.Size = New System.Drawing.Size(131, 40)
        Me.AllPagesRadio.TabIndex = 4
        Me.AllPagesRadio.TabStop = True
        Me.AllPagesRadio.Text = "自动创建"
        Me.AllPagesRadio.UseVisualStyleBackColor = True
        '
        'SelectedPagesRadio
        '
        Me.SelectedPagesRadio.AutoSize = True
        Me.SelectedPagesRadio.Location = New System.Drawing.Point(228, 251)
        Me.SelectedPagesRadio.Name = "RadioButton2"
        Me.SelectedPagesRadio.Size = New System.Drawing.Size(131, 40)
        Me.SelectedPagesRadio.TabIndex = 5
        Me.SelectedPagesRadio.Text = "单独保存"
        Me.SelectedPagesRadio.UseVisualStyleBackColor = True
        '
        'PagesTextBox
        '
        Me.PagesTextBox.Location = New System.Drawing.Point(365, 250)
        Me.PagesTextBox.Name = "TextBox2"
        Me.PagesTextBox.Size = New System.Drawing.Size(328, 49)
        Me.PagesTextBox.TabIndex = 6
        '
        'ResolutionLabel
        '
        Me.ResolutionLabel.AutoSize = True
        Me.ResolutionLabel.Location = New System.Drawing.Point(85, 348)
        Me.ResolutionLabel.Name = "Label3"
        Me.ResolutionLabel.Size = New System.Drawing.Size(123, 36)
        Me.ResolutionLabel.TabIndex = 7
        Me.ResolutionLabel.Text = "分辨率"
        '
        'ResolutionTextBox
        '
        Me.ResolutionTextBox.Location = New System.Drawing.Point(228, 345)
        Me.ResolutionTextBox.Name = "TextBox3"
        Me.ResolutionTextBox.Size = New System.Drawing.Size(197, 49)
        Me.ResolutionTextBox.TabIndex = 8
        Me.ResolutionTextBox.Text = "150"
        '
        'SizeLabel
        '
        Me.SizeLabel.AutoSize = True
        Me.SizeLabel.Location = New System.Drawing.Point(49, 452)
        Me.SizeLabel.Name = "Label4"
        Me.SizeLabel.Size = New System.Drawing.Size(159, 36)
        Me.SizeLabel.TabIndex = 9
        Me.SizeLabel.Text = "图像宽度"
        '
        'SizeTextBox
        '
        Me.SizeTextBox.Location = New System.Drawing.Point(228, 449)
        Me.SizeTextBox.Name = "TextBox4"
        Me.SizeTextBox.Size = New System.Drawing.Size(197, 49)
        Me.SizeTextBox.TabIndex = 10
        Me.SizeTextBox.Text = "1280"
        '
        'ExportButton
        '
        Me.ExportButton.Location = New System.Drawing.Point(59, 633)
        Me.ExportButton.Name = "btnOK"
        Me.ExportButton.Size = New System.Drawing.Size(370, 90)
        Me.ExportButton.TabIndex = 11
        Me.ExportButton.Text = "执行"
        Me.ExportButton.UseVisualStyleBackColor = True
        '
        'FormatLabel
        '
        Me.FormatLabel.AutoSize = True
        Me.FormatLabel.Location = New System.Drawing.Point(53, 530)
        Me.FormatLabel.Name = "Label5"
        Me.FormatLabel.Size = New System.Drawing.Size(159, 36)
        Me.FormatLabel.TabIndex = 12
        Me.FormatLabel.Text = "图像宽度"
        '
        'FormatComboBox
        '
        Me.FormatComboBox.FormattingEnabled = True
        Me.FormatComboBox.Items.AddRange(New Object() {"jpg", "png", "gif", "bmp"})
        Me.FormatComboBox.Location = New System.Drawing.Point(228, 530)
        Me.FormatComboBox.Name = "cb_ImageTypes"
        Me.FormatComboBox.Size = New System.Drawing.Size(201, 44)
        Me.FormatComboBox.TabIndex = 13
        '
        'PageExportForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(18.0!, 36.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(782, 887)
        Me.Controls.Add(Me.FormatComboBox)
        Me.Controls.Add(Me.FormatLabel)
        Me.Controls.Add(Me.ExportButton)
        Me.Controls.Add(Me.SizeTextBox)
        Me.Controls.Add(Me.SizeLabel)
        Me.Controls.Add(Me.ResolutionTextBox)
        Me.Controls.Add(Me.ResolutionLabel)
        Me.Controls.Add(Me.PagesTextBox)
        Me.Controls.Add(Me.SelectedPagesRadio)
        Me.Controls.Add(Me.AllPagesRadio)
        Me.Controls.Add(Me.PagesLabel)
        Me.Controls.Add(Me.BrowseButton)
        Me.Controls.Add(Me.FolderTextBox)
        Me.Controls.Add(Me.FolderLabel)
        Me.Name = "frmDocToImage"
        Me.ShowIcon = False
        Me.Text = "页面转图片"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FolderLabel As System.Windows.Forms.Label
    Friend WithEvents FolderTextBox As System.Windows.Forms.TextBox
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents PagesLabel As System.Windows.Forms.Label
    Friend WithEvents AllPagesRadio As System.Windows.Forms.RadioButton
    Friend WithEvents SelectedPagesRadio As System.Windows.Forms.RadioButton
    Friend WithEvents PagesTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ResolutionLabel As System.Windows.Forms.Label
    Friend WithEvents ResolutionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SizeLabel As System.Windows.Forms.Label
    Friend WithEvents SizeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ExportButton As System.Windows.Forms.Button
    Friend WithEvents FolderDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents FormatLabel As System.Windows.Forms.Label
    Friend WithEvents FormatComboBox As System.Windows.Forms.ComboBox
End Class
