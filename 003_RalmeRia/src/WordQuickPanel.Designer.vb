<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WordQuickPanel
    Inherits AntdUI.BaseForm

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
        Dim ListViewItem1 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("aaafqwedq1讲页码2讲页码_")
        Dim ListViewItem2 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("aaaf1")
        Dim ListViewItem3 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("测试")
        Dim ListViewItem4 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("测ad试")
        Me.ResultListView = New System.Windows.Forms.ListView()
        Me.ResultColumn = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.SuspendLayout()
        '
        'ResultListView
        '
        Me.ResultListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ResultColumn})
        Me.ResultListView.HideSelection = False
        Me.ResultListView.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem1, ListViewItem2, ListViewItem3, ListViewItem4})
        Me.ResultListView.Location = New System.Drawing.Point(6, 0)
        Me.ResultListView.MultiSelect = False
        Me.ResultListView.Name = "ListView1"
        Me.ResultListView.Size = New System.Drawing.Size(270, 247)
        Me.ResultListView.TabIndex = 0
        Me.ResultListView.UseCompatibleStateImageBehavior = False
        '
        'WordQuickPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(279, 250)
        Me.Controls.Add(Me.ResultListView)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "WordQuickPanel"
        Me.Text = "WordQuickPanel"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ResultListView As System.Windows.Forms.ListView
    Friend WithEvents ResultColumn As System.Windows.Forms.ColumnHeader
End Class
