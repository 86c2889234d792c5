<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Prototype
    Inherits AntdUI.Window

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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Input1 = New AntdUI.Input()
        Me.Label1 = New AntdUI.Label()
        Me.Input2 = New AntdUI.Input()
        Me.Button1 = New AntdUI.Button()
        Me.Label2 = New AntdUI.Label()
        Me.Radio1 = New AntdUI.Radio()
        Me.Radio2 = New AntdUI.Radio()
        Me.Button2 = New AntdUI.Button()
        Me.Progress1 = New AntdUI.Progress()
        Me.WindowBar1 = New AntdUI.WindowBar()
        Me.SuspendLayout()
        '
        'ListView1
        '
        Me.ListView1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ListView1.HideSelection = False
        Me.ListView1.Location = New System.Drawing.Point(24, 199)
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(548, 135)
        Me.ListView1.TabIndex = 2
        Me.ListView1.UseCompatibleStateImageBehavior = False
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'Input1
        '
        Me.Input1.Location = New System.Drawing.Point(105, 46)
        Me.Input1.Name = "Input1"
        Me.Input1.Radius = 2
        Me.Input1.Size = New System.Drawing.Size(376, 33)
        Me.Input1.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(24, 129)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 23)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "PPT"
        '
        'Input2
        '
        Me.Input2.Location = New System.Drawing.Point(105, 123)
        Me.Input2.Name = "Input2"
        Me.Input2.Radius = 2
        Me.Input2.Size = New System.Drawing.Size(376, 33)
        Me.Input2.TabIndex = 8
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(487, 123)
        Me.Button1.Name = "Button1"
        Me.Button1.Radius = 2
        Me.Button1.Size = New System.Drawing.Size(75, 33)
        Me.Button1.TabIndex = 9
        Me.Button1.Text = "浏览"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(24, 170)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(60, 23)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "页面"
        '
        'Radio1
        '
        Me.Radio1.Checked = True
        Me.Radio1.Location = New System.Drawing.Point(24, 49)
        Me.Radio1.Name = "Radio1"
        Me.Radio1.Size = New System.Drawing.Size(75, 23)
        Me.Radio1.TabIndex = 11
        Me.Radio1.Text = "批量"
        '
        'Radio2
        '
        Me.Radio2.Location = New System.Drawing.Point(24, 82)
        Me.Radio2.Name = "Radio2"
        Me.Radio2.Size = New System.Drawing.Size(75, 23)
        Me.Radio2.TabIndex = 12
        Me.Radio2.Text = "单份"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(176, 356)
        Me.Button2.Margin = New System.Windows.Forms.Padding(0)
        Me.Button2.Name = "Button2"
        Me.Button2.Radius = 2
        Me.Button2.Size = New System.Drawing.Size(200, 30)
        Me.Button2.TabIndex = 14
        Me.Button2.Text = "生成"
        Me.Button2.WaveSize = 0
        '
        'Progress1
        '
        Me.Progress1.Back = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.Progress1.ContainerControl = Me
        Me.Progress1.Location = New System.Drawing.Point(174, 354)
        Me.Progress1.Name = "Progress1"
        Me.Progress1.Radius = 2
        Me.Progress1.Shape = AntdUI.TShapeProgress.Round
        Me.Progress1.Size = New System.Drawing.Size(211, 34)
        Me.Progress1.TabIndex = 15
        Me.Progress1.Text = ""
        Me.Progress1.TextUnit = ""
        Me.Progress1.UseSystemText = True
        Me.Progress1.ValueRatio = 5.0!
        '
        'WindowBar1
        '
        Me.WindowBar1.Location = New System.Drawing.Point(0, 0)
        Me.WindowBar1.MaximizeBox = False
        Me.WindowBar1.MinimizeBox = False
        Me.WindowBar1.Name = "WindowBar1"
        Me.WindowBar1.ShowIcon = False
        Me.WindowBar1.Size = New System.Drawing.Size(600, 30)
        Me.WindowBar1.TabIndex = 1
        Me.WindowBar1.Text = "拆分页面"
        '
        'Prototype
        '
        Me.AllowDrop = True
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(600, 400)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Progress1)
        Me.Controls.Add(Me.Radio2)
        Me.Controls.Add(Me.Radio1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Input2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Input1)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.WindowBar1)
        Me.Margin = New System.Windows.Forms.Padding(9)
        Me.MaximumSize = New System.Drawing.Size(600, 400)
        Me.MinimumSize = New System.Drawing.Size(600, 400)
        Me.Name = "Prototype"
        Me.Resizable = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Prototype"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ListView1 As ListView
    Friend WithEvents ImageList1 As ImageList
    Friend WithEvents Input1 As AntdUI.Input
    Friend WithEvents Label1 As AntdUI.Label
    Friend WithEvents Input2 As AntdUI.Input
    Friend WithEvents Button1 As AntdUI.Button
    Friend WithEvents Label2 As AntdUI.Label
    Friend WithEvents Radio1 As AntdUI.Radio
    Friend WithEvents Radio2 As AntdUI.Radio
    Friend WithEvents Button2 As AntdUI.Button
    Friend WithEvents Progress1 As AntdUI.Progress
    Friend WithEvents WindowBar1 As AntdUI.WindowBar
End Class
