<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PPTImageClip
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
        Me.WindowBar1 = New AntdUI.WindowBar()
        Me.Label1 = New AntdUI.Label()
        Me.InputNumberW = New AntdUI.InputNumber()
        Me.InputNumberH = New AntdUI.InputNumber()
        Me.Button1 = New AntdUI.Button()
        Me.Progress1 = New AntdUI.Progress()
        Me.SuspendLayout()
        '
        'WindowBar1
        '
        Me.WindowBar1.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.WindowBar1.Location = New System.Drawing.Point(0, 0)
        Me.WindowBar1.MaximizeBox = False
        Me.WindowBar1.MinimizeBox = False
        Me.WindowBar1.Name = "WindowBar1"
        Me.WindowBar1.ShowIcon = False
        Me.WindowBar1.Size = New System.Drawing.Size(400, 30)
        Me.WindowBar1.TabIndex = 0
        Me.WindowBar1.Text = "图片裁剪"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(13, 46)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(312, 23)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "指定横纵方向裁剪份数，将按照份数进行平均裁剪"
        '
        'InputNumberW
        '
        Me.InputNumberW.Location = New System.Drawing.Point(100, 80)
        Me.InputNumberW.Minimum = 1D
        Me.InputNumberW.Name = "InputNumberW"
        Me.InputNumberW.PrefixText = "横向"
        Me.InputNumberW.Radius = 2
        Me.InputNumberW.Size = New System.Drawing.Size(200, 40)
        Me.InputNumberW.TabIndex = 2
        Me.InputNumberW.Text = "1"
        Me.InputNumberW.Value = 2D
        '
        'InputNumberH
        '
        Me.InputNumberH.Location = New System.Drawing.Point(100, 130)
        Me.InputNumberH.Minimum = 1D
        Me.InputNumberH.Name = "InputNumberH"
        Me.InputNumberH.PrefixText = "纵向"
        Me.InputNumberH.Radius = 2
        Me.InputNumberH.Size = New System.Drawing.Size(200, 40)
        Me.InputNumberH.TabIndex = 3
        Me.InputNumberH.Text = "1"
        Me.InputNumberH.Value = 2D
        '
        'Button1
        '
        Me.Button1.BackActive = System.Drawing.Color.FromArgb(CType(CType(22, Byte), Integer), CType(CType(119, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Button1.BorderWidth = 1.0!
        Me.Button1.Location = New System.Drawing.Point(100, 190)
        Me.Button1.Margin = New System.Windows.Forms.Padding(0)
        Me.Button1.Name = "Button1"
        Me.Button1.Radius = 2
        Me.Button1.Size = New System.Drawing.Size(200, 40)
        Me.Button1.TabIndex = 4
        Me.Button1.Text = "开始执行"
        Me.Button1.WaveSize = 0
        '
        'Progress1
        '
        Me.Progress1.Back = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.Progress1.ContainerControl = Me
        Me.Progress1.Location = New System.Drawing.Point(98, 188)
        Me.Progress1.Name = "Progress1"
        Me.Progress1.Radius = 2
        Me.Progress1.Shape = AntdUI.TShapeProgress.Round
        Me.Progress1.Size = New System.Drawing.Size(212, 44)
        Me.Progress1.TabIndex = 13
        Me.Progress1.Text = "Progress1"
        Me.Progress1.TextUnit = String.Empty
        Me.Progress1.UseSystemText = True
        Me.Progress1.ValueRatio = 5.0!
        '
        'PPTImageSplitSize
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(400, 270)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.InputNumberH)
        Me.Controls.Add(Me.InputNumberW)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.WindowBar1)
        Me.Controls.Add(Me.Progress1)
        Me.MaximumSize = New System.Drawing.Size(400, 270)
        Me.MinimumSize = New System.Drawing.Size(400, 270)
        Me.Name = "PPTImageSplitSize"
        Me.Resizable = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "PPTImageSplitSize"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents WindowBar1 As AntdUI.WindowBar
    Friend WithEvents Label1 As AntdUI.Label
    Friend WithEvents InputNumberW As AntdUI.InputNumber
    Friend WithEvents InputNumberH As AntdUI.InputNumber
    Friend WithEvents Button1 As AntdUI.Button
    Friend WithEvents Progress1 As AntdUI.Progress
End Class
