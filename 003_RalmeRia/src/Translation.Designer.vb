<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Translation
    Inherits AntdUI.Window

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
        Me.WindowBar1 = New AntdUI.WindowBar()
        Me.Label2 = New AntdUI.Label()
        Me.Label3 = New AntdUI.Label()
        Me.原语言 = New AntdUI.Select()
        Me.目标语言 = New AntdUI.Select()
        Me.Label1 = New AntdUI.Label()
        Me.Radio1 = New AntdUI.Radio()
        Me.Radio2 = New AntdUI.Radio()
        Me.Label4 = New AntdUI.Label()
        Me.Button1 = New AntdUI.Button()
        Me.Progress1 = New AntdUI.Progress()
        Me.SuspendLayout()
        '
        'WindowBar1
        '
        Me.WindowBar1.Location = New System.Drawing.Point(0, 0)
        Me.WindowBar1.MaximizeBox = False
        Me.WindowBar1.MinimizeBox = False
        Me.WindowBar1.Name = "WindowBar1"
        Me.WindowBar1.ShowIcon = False
        Me.WindowBar1.Size = New System.Drawing.Size(300, 30)
        Me.WindowBar1.TabIndex = 0
        Me.WindowBar1.Text = "语言选择"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(43, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(75, 23)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "原语言"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(173, 40)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(75, 23)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "目标语言"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '原语言
        '
        Me.原语言.Location = New System.Drawing.Point(30, 60)
        Me.原语言.Name = "原语言"
        Me.原语言.Radius = 4
        Me.原语言.Size = New System.Drawing.Size(100, 30)
        Me.原语言.TabIndex = 3
        Me.原语言.Text = "原语言"
        '
        '目标语言
        '
        Me.目标语言.Location = New System.Drawing.Point(160, 60)
        Me.目标语言.Name = "目标语言"
        Me.目标语言.Radius = 4
        Me.目标语言.Size = New System.Drawing.Size(100, 30)
        Me.目标语言.TabIndex = 4
        Me.目标语言.Text = "目标语言"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(130, 62)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(31, 23)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "->"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Radio1
        '
        Me.Radio1.Location = New System.Drawing.Point(173, 102)
        Me.Radio1.Name = "Radio1"
        Me.Radio1.Size = New System.Drawing.Size(75, 23)
        Me.Radio1.TabIndex = 14
        Me.Radio1.Text = "增量插入"
        '
        'Radio2
        '
        Me.Radio2.Location = New System.Drawing.Point(92, 102)
        Me.Radio2.Name = "Radio2"
        Me.Radio2.Size = New System.Drawing.Size(75, 23)
        Me.Radio2.TabIndex = 13
        Me.Radio2.Text = "全文插入"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(30, 102)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(55, 23)
        Me.Label4.TabIndex = 15
        Me.Label4.Text = "插入方式"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(46, 139)
        Me.Button1.Name = "Button1"
        Me.Button1.Radius = 2
        Me.Button1.Size = New System.Drawing.Size(200, 40)
        Me.Button1.TabIndex = 16
        Me.Button1.Text = "翻译"
        Me.Button1.WaveSize = 0
        '
        'Progress1
        '
        Me.Progress1.ContainerControl = Me
        Me.Progress1.Location = New System.Drawing.Point(44, 137)
        Me.Progress1.Name = "Progress1"
        Me.Progress1.Radius = 2
        Me.Progress1.Shape = AntdUI.TShapeProgress.Round
        Me.Progress1.Size = New System.Drawing.Size(211, 44)
        Me.Progress1.TabIndex = 17
        Me.Progress1.Text = "翻译中，请稍候..."
        Me.Progress1.TextUnit = ""
        Me.Progress1.UseSystemText = True
        Me.Progress1.ValueRatio = 5!
        '
        'Translation
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(300, 200)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Radio1)
        Me.Controls.Add(Me.Radio2)
        Me.Controls.Add(Me.原语言)
        Me.Controls.Add(Me.目标语言)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.WindowBar1)
        Me.Controls.Add(Me.Progress1)
        Me.Margin = New System.Windows.Forms.Padding(9)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(300, 200)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(300, 200)
        Me.Name = "Translation"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Translation"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents WindowBar1 As AntdUI.WindowBar
    Friend WithEvents Label2 As AntdUI.Label
    Friend WithEvents Label3 As AntdUI.Label
    Friend WithEvents 原语言 As AntdUI.Select
    Friend WithEvents 目标语言 As AntdUI.Select
    Friend WithEvents Label1 As AntdUI.Label
    Friend WithEvents Radio1 As AntdUI.Radio
    Friend WithEvents Radio2 As AntdUI.Radio
    Friend WithEvents Label4 As AntdUI.Label
    Friend WithEvents Button1 As AntdUI.Button
    Friend WithEvents Progress1 As AntdUI.Progress
End Class
