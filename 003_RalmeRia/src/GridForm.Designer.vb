<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GridForm
    Inherits System.Windows.Forms.Form

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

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
    'Windows 窗体设计器可用于修改此过程。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.DataGrid = New System.Windows.Forms.DataGridView()
        Me.SaveButton = New System.Windows.Forms.Button()
        Me.FirstColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SecondColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ThirdColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FourthColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FifthColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SixthColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SeventhColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.EighthColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.NinthColumn = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.TenthColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.DataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataGrid
        '
        Me.DataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.FirstColumn, Me.SecondColumn, Me.ThirdColumn, Me.FourthColumn, Me.FifthColumn, Me.SixthColumn, Me.SeventhColumn, Me.EighthColumn, Me.NinthColumn, Me.TenthColumn})
        Me.DataGrid.Location = New System.Drawing.Point(2, 121)
        Me.DataGrid.Name = "清す"
        Me.DataGrid.RowHeadersWidth = 123
        Me.DataGrid.RowTemplate.Height = 51
        Me.DataGrid.Size = New System.Drawing.Size(2073, 1024)
        Me.DataGrid.TabIndex = 0
        '
        'SaveButton
        '
        Me.SaveButton.Location = New System.Drawing.Point(117, 1227)
        Me.SaveButton.Name = "替换"
        Me.SaveButton.Size = New System.Drawing.Size(565, 169)
        Me.SaveButton.TabIndex = 1
        Me.SaveButton.Text = "替换"
        Me.SaveButton.UseVisualStyleBackColor = True
        '
        'FirstColumn
        '
        Me.FirstColumn.HeaderText = "内容"
        Me.FirstColumn.MinimumWidth = 15
        Me.FirstColumn.Name = "容"
        Me.FirstColumn.Width = 300
        '
        'SecondColumn
        '
        Me.SecondColumn.HeaderText = "规格"
        Me.SecondColumn.MinimumWidth = 15
        Me.SecondColumn.Name = "换"
        Me.SecondColumn.Width = 300
        '
        'ThirdColumn
        '
        Me.ThirdColumn.HeaderText = "英文数量"
        Me.ThirdColumn.MinimumWidth = 15
        Me.ThirdColumn.Name = "数量"
        Me.ThirdColumn.Width = 300
        '
        'FourthColumn
        '
        Me.FourthColumn.HeaderText = "英文颜色"
        Me.FourthColumn.MinimumWidth = 15
        Me.FourthColumn.Name = "色"
        Me.FourthColumn.Width = 300
        '
        'FifthColumn
        '
        Me.FifthColumn.HeaderText = "日文"
        Me.FifthColumn.MinimumWidth = 15
        Me.FifthColumn.Name = "文"
        Me.FifthColumn.Width = 300
        '
        'SixthColumn
        '
        Me.SixthColumn.HeaderText = "日文数量"
        Me.SixthColumn.MinimumWidth = 15
        Me.SixthColumn.Name = "行数"
        Me.SixthColumn.Width = 300
        '
        'TenthColumn
        '
        Me.TenthColumn.HeaderText = "日文颜色"
        Me.TenthColumn.MinimumWidth = 15
        Me.TenthColumn.Name = "口"
        Me.TenthColumn.Width = 300
        '
        'SeventhColumn
        '
        Me.SeventhColumn.HeaderText = "回车"
        Me.SeventhColumn.MinimumWidth = 15
        Me.SeventhColumn.Name = "回車"
        Me.SeventhColumn.Width = 300
        '
        'EighthColumn
        '
        Me.EighthColumn.HeaderText = "逗号"
        Me.EighthColumn.MinimumWidth = 15
        Me.EighthColumn.Name = "逗号"
        Me.EighthColumn.Width = 300
        '
        'NinthColumn
        '
        Me.NinthColumn.HeaderText = "颜色"
        Me.NinthColumn.Items.AddRange(New Object() {"原色", "填充", "全颜色"})
        Me.NinthColumn.MinimumWidth = 15
        Me.NinthColumn.Name = "colour"
        Me.NinthColumn.Width = 300
        '
        'SkuText
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(18.0!, 36.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(2077, 1548)
        Me.Controls.Add(Me.SaveButton)
        Me.Controls.Add(Me.DataGrid)
        Me.Name = "SkuText"
        Me.Text = "SkuText"
        CType(Me.DataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents DataGrid As DataGridView
    Friend WithEvents SaveButton As Button
    Friend WithEvents FirstColumn As DataGridViewTextBoxColumn
    Friend WithEvents SecondColumn As DataGridViewTextBoxColumn
    Friend WithEvents ThirdColumn As DataGridViewTextBoxColumn
    Friend WithEvents FourthColumn As DataGridViewTextBoxColumn
    Friend WithEvents FifthColumn As DataGridViewTextBoxColumn
    Friend WithEvents SixthColumn As DataGridViewTextBoxColumn
    Friend WithEvents SeventhColumn As DataGridViewCheckBoxColumn
    Friend WithEvents EighthColumn As DataGridViewCheckBoxColumn
    Friend WithEvents NinthColumn As DataGridViewComboBoxColumn
    Friend WithEvents TenthColumn As DataGridViewTextBoxColumn
End Class
