<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Test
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

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.GetProgressBar = New AntdUI.Progress()
        Me.GetStartButton = New AntdUI.Button()
        Me.SuspendLayout()
        '
        'GetProgressBar
        '
        Me.GetProgressBar.Location = New System.Drawing.Point(56, 127)
        Me.GetProgressBar.Name = StringTable.Lookup(401783462)
        Me.GetProgressBar.Size = New System.Drawing.Size(699, 68)
        Me.GetProgressBar.TabIndex = 0
        Me.GetProgressBar.Text = StringTable.Lookup(401783462)
        '
        'GetStartButton
        '
        Me.GetStartButton.Location = New System.Drawing.Point(333, 250)
        Me.GetStartButton.Name = StringTable.Lookup(401783509)
        Me.GetStartButton.Size = New System.Drawing.Size(189, 83)
        Me.GetStartButton.TabIndex = 1
        Me.GetStartButton.Text = StringTable.Lookup(401783509)
        '
        'Test
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(18.0!, 36.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 450)
        Me.Controls.Add(Me.GetStartButton)
        Me.Controls.Add(Me.GetProgressBar)
        Me.Margin = New System.Windows.Forms.Padding(9)
        Me.Name = StringTable.Lookup(401744469)
        Me.Text = StringTable.Lookup(401744469)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GetProgressBar As AntdUI.Progress
    Friend WithEvents GetStartButton As AntdUI.Button
End Class
