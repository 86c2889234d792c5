<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class SuperReplace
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
        Me.GetDataTable = New AntdUI.Table()
        Me.GetTitleBar = New AntdUI.WindowBar()
        Me.GetConfirmButton = New AntdUI.Button()
        Me.GetCancelButton = New AntdUI.Button()
        Me.SuspendLayout()
        '
        'GetDataTable
        '
        Me.GetDataTable.Location = New System.Drawing.Point(10, 40)
        Me.GetDataTable.Name = StringTable.Lookup(401744160)
        Me.GetDataTable.Size = New System.Drawing.Size(380, 200)
        Me.GetDataTable.TabIndex = 0
        Me.GetDataTable.Text = StringTable.Lookup(401744160)
        '
        'GetTitleBar
        '
        Me.GetTitleBar.IsMax = False
        Me.GetTitleBar.Location = New System.Drawing.Point(0, 0)
        Me.GetTitleBar.MaximizeBox = False
        Me.GetTitleBar.MinimizeBox = False
        Me.GetTitleBar.Name = StringTable.Lookup(401783140)
        Me.GetTitleBar.ShowIcon = False
        Me.GetTitleBar.Size = New System.Drawing.Size(400, 30)
        Me.GetTitleBar.SubText = ""
        Me.GetTitleBar.TabIndex = 1
        Me.GetTitleBar.Text = StringTable.Lookup(401744599)
        '
        'GetConfirmButton
        '
        Me.GetConfirmButton.Location = New System.Drawing.Point(72, 246)
        Me.GetConfirmButton.Name = StringTable.Lookup(401783509)
        Me.GetConfirmButton.Radius = 2
        Me.GetConfirmButton.Size = New System.Drawing.Size(75, 40)
        Me.GetConfirmButton.TabIndex = 2
        Me.GetConfirmButton.Text = StringTable.Lookup(401744580)
        Me.GetConfirmButton.Type = AntdUI.TTypeMini.Primary
        '
        'GetCancelButton
        '
        Me.GetCancelButton.Location = New System.Drawing.Point(239, 246)
        Me.GetCancelButton.Name = StringTable.Lookup(401747031)
        Me.GetCancelButton.Radius = 2
        Me.GetCancelButton.Size = New System.Drawing.Size(75, 40)
        Me.GetCancelButton.TabIndex = 3
        Me.GetCancelButton.Text = StringTable.Lookup(401744625)
        Me.GetCancelButton.Type = AntdUI.TTypeMini.Info
        '
        'SuperReplace
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.ClientSize = New System.Drawing.Size(400, 300)
        Me.Controls.Add(Me.GetCancelButton)
        Me.Controls.Add(Me.GetConfirmButton)
        Me.Controls.Add(Me.GetTitleBar)
        Me.Controls.Add(Me.GetDataTable)
        Me.Name = StringTable.Lookup(401744614)
        Me.Resizable = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = StringTable.Lookup(401744599)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GetDataTable As AntdUI.Table
    Friend WithEvents GetTitleBar As AntdUI.WindowBar
    Friend WithEvents GetConfirmButton As AntdUI.Button
    Friend WithEvents GetCancelButton As AntdUI.Button
End Class
