<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class _Template
    Inherits AntdUI.BaseForm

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
        Me.winBar = New AntdUI.WindowBar()
        Me.SuspendLayout()
        '
        'winBar
        '
        Me.winBar.Location = New System.Drawing.Point(0, 0)
        Me.winBar.MaximizeBox = False
        Me.winBar.MinimizeBox = False
        Me.winBar.Name = "_Template"
        Me.winBar.ShowIcon = False
        Me.winBar.Size = New System.Drawing.Size(600, 40)
        Me.winBar.TabIndex = 0
        Me.winBar.Text = "_Template"
        '
        '_Template
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(600, 400)
        Me.ControlBox = False
        Me.Controls.Add(Me.winBar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "_Template"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "_Template"
        Me.ResumeLayout(False)

End Sub

    Friend WithEvents winBar As AntdUI.WindowBar
End Class
