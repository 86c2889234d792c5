<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
NotInheritable Partial Class SlidePanelForm
		Inherits System.Windows.Forms.Form

		'窗体重写 Dispose，以清理组件列表。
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
		Me.components = New System.ComponentModel.Container()
		Me.SlideTimer = New System.Windows.Forms.Timer(Me.components)
		Me.CaptionLabel = New System.Windows.Forms.Label()
		Me.TopLeftButton = New System.Windows.Forms.Button()
		Me.TopSecondButton = New System.Windows.Forms.Button()
		Me.TopFifthButton = New System.Windows.Forms.Button()
		Me.TopSixthButton = New System.Windows.Forms.Button()
		Me.TopFourthButton = New System.Windows.Forms.Button()
		Me.TopThirdButton = New System.Windows.Forms.Button()
		Me.BottomFourthButton = New System.Windows.Forms.Button()
		Me.BottomThirdButton = New System.Windows.Forms.Button()
		Me.BottomSixthButton = New System.Windows.Forms.Button()
		Me.BottomFifthButton = New System.Windows.Forms.Button()
		Me.BottomSecondButton = New System.Windows.Forms.Button()
		Me.BottomLeftButton = New System.Windows.Forms.Button()
		Me.SuspendLayout()
		'
		'SlideTimer
		'
		Me.SlideTimer.Enabled = True
		'
		'CaptionLabel
		'
		Me.CaptionLabel.AutoSize = True
		Me.CaptionLabel.ForeColor = System.Drawing.SystemColors.ControlDarkDark
		Me.CaptionLabel.Location = New System.Drawing.Point(77, 25)
		Me.CaptionLabel.Name = "label1"
		Me.CaptionLabel.Size = New System.Drawing.Size(101, 15)
		Me.CaptionLabel.TabIndex = 0
		Me.CaptionLabel.Text = "离线辅助快捷工具"
		'
		'TopLeftButton
		'
		Me.TopLeftButton.Location = New System.Drawing.Point(12, 52)
		Me.TopLeftButton.Name = "button5"
		Me.TopLeftButton.Size = New System.Drawing.Size(39, 33)
		Me.TopLeftButton.TabIndex = 1
		Me.TopLeftButton.Text = "补价"
		Me.TopLeftButton.UseVisualStyleBackColor = True
		'
		'TopSecondButton
		'
		Me.TopSecondButton.Location = New System.Drawing.Point(57, 52)
		Me.TopSecondButton.Name = "button4"
		Me.TopSecondButton.Size = New System.Drawing.Size(39, 33)
		Me.TopSecondButton.TabIndex = 2
		Me.TopSecondButton.Text = "设置"
		Me.TopSecondButton.UseVisualStyleBackColor = True
		'
		'TopFifthButton
		'
		Me.TopFifthButton.Location = New System.Drawing.Point(192, 52)
		Me.TopFifthButton.Name = "button9"
		Me.TopFifthButton.Size = New System.Drawing.Size(39, 33)
		Me.TopFifthButton.TabIndex = 3
		Me.TopFifthButton.Text = "仓库"
		Me.TopFifthButton.UseVisualStyleBackColor = True
		'
		'TopSixthButton
		'
		Me.TopSixthButton.Location = New System.Drawing.Point(237, 52)
		Me.TopSixthButton.Name = "button3"
		Me.TopSixthButton.Size = New System.Drawing.Size(39, 33)
		Me.TopSixthButton.TabIndex = 4
		Me.TopSixthButton.Text = "商品"
		Me.TopSixthButton.UseVisualStyleBackColor = True
		'
		'TopFourthButton
		'
		Me.TopFourthButton.Location = New System.Drawing.Point(147, 52)
		Me.TopFourthButton.Name = "button2"
		Me.TopFourthButton.Size = New System.Drawing.Size(39, 33)
		Me.TopFourthButton.TabIndex = 6
		Me.TopFourthButton.Text = "回补"
		Me.TopFourthButton.UseVisualStyleBackColor = True
		'
		'TopThirdButton
		'
		Me.TopThirdButton.Location = New System.Drawing.Point(102, 52)
		Me.TopThirdButton.Name = "button1"
		Me.TopThirdButton.Size = New System.Drawing.Size(39, 33)
		Me.TopThirdButton.TabIndex = 5
		Me.TopThirdButton.Text = "秒补"
		Me.TopThirdButton.UseVisualStyleBackColor = True
		'
		'BottomFourthButton
		'
		Me.BottomFourthButton.Location = New System.Drawing.Point(147, 91)
		Me.BottomFourthButton.Name = "button6"
		Me.BottomFourthButton.Size = New System.Drawing.Size(39, 33)
		Me.BottomFourthButton.TabIndex = 12
		Me.BottomFourthButton.Text = "入库"
		Me.BottomFourthButton.UseVisualStyleBackColor = True
		'
		'BottomThirdButton
		'
		Me.BottomThirdButton.Location = New System.Drawing.Point(102, 91)
		Me.BottomThirdButton.Name = "button7"
		Me.BottomThirdButton.Size = New System.Drawing.Size(39, 33)
		Me.BottomThirdButton.TabIndex = 11
		Me.BottomThirdButton.Text = "以物找物"
		Me.BottomThirdButton.UseVisualStyleBackColor = True
		'
		'BottomSixthButton
		'
		Me.BottomSixthButton.Location = New System.Drawing.Point(237, 91)
		Me.BottomSixthButton.Name = "button8"
		Me.BottomSixthButton.Size = New System.Drawing.Size(39, 33)
		Me.BottomSixthButton.TabIndex = 10
		Me.BottomSixthButton.Text = "刷弹窗"
		Me.BottomSixthButton.UseVisualStyleBackColor = True
		'
		'BottomFifthButton
		'
		Me.BottomFifthButton.Location = New System.Drawing.Point(192, 91)
		Me.BottomFifthButton.Name = "button10"
		Me.BottomFifthButton.Size = New System.Drawing.Size(39, 33)
		Me.BottomFifthButton.TabIndex = 9
		Me.BottomFifthButton.Text = "预热"
		Me.BottomFifthButton.UseVisualStyleBackColor = True
		'
		'BottomSecondButton
		'
		Me.BottomSecondButton.Location = New System.Drawing.Point(57, 91)
		Me.BottomSecondButton.Name = "button11"
		Me.BottomSecondButton.Size = New System.Drawing.Size(39, 33)
		Me.BottomSecondButton.TabIndex = 8
		Me.BottomSecondButton.Text = "多号拍"
		Me.BottomSecondButton.UseVisualStyleBackColor = True
		'
		'BottomLeftButton
		'
		Me.BottomLeftButton.Location = New System.Drawing.Point(12, 91)
		Me.BottomLeftButton.Name = "button12"
		Me.BottomLeftButton.Size = New System.Drawing.Size(39, 33)
		Me.BottomLeftButton.TabIndex = 7
		Me.BottomLeftButton.Text = "单号拍"
		Me.BottomLeftButton.UseVisualStyleBackColor = True
		'
		'SlidePanelForm
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(282, 553)
		Me.Controls.Add(Me.BottomFourthButton)
		Me.Controls.Add(Me.BottomThirdButton)
		Me.Controls.Add(Me.BottomSixthButton)
		Me.Controls.Add(Me.BottomFifthButton)
		Me.Controls.Add(Me.BottomSecondButton)
		Me.Controls.Add(Me.BottomLeftButton)
		Me.Controls.Add(Me.TopFourthButton)
		Me.Controls.Add(Me.TopThirdButton)
		Me.Controls.Add(Me.TopSixthButton)
		Me.Controls.Add(Me.TopFifthButton)
		Me.Controls.Add(Me.TopSecondButton)
		Me.Controls.Add(Me.TopLeftButton)
		Me.Controls.Add(Me.CaptionLabel)
		Me.Location = New System.Drawing.Point(-260, 100)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "侧边按钮"
		Me.Opacity = 0.9R
		Me.ShowIcon = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "Hide"
		Me.TopMost = True
		Me.ResumeLayout(False)
		Me.PerformLayout()

		End Sub
		Friend WithEvents SlideTimer As System.Windows.Forms.Timer
		Friend WithEvents CaptionLabel As System.Windows.Forms.Label
		Friend WithEvents TopLeftButton As System.Windows.Forms.Button
		Friend WithEvents TopSecondButton As System.Windows.Forms.Button
		Friend WithEvents TopFifthButton As System.Windows.Forms.Button
		Friend WithEvents TopSixthButton As System.Windows.Forms.Button
		Friend WithEvents TopFourthButton As System.Windows.Forms.Button
		Friend WithEvents TopThirdButton As System.Windows.Forms.Button
		Friend WithEvents BottomFourthButton As System.Windows.Forms.Button
		Friend WithEvents BottomThirdButton As System.Windows.Forms.Button
		Friend WithEvents BottomSixthButton As System.Windows.Forms.Button
		Friend WithEvents BottomFifthButton As System.Windows.Forms.Button
		Friend WithEvents BottomSecondButton As System.Windows.Forms.Button
		Friend WithEvents BottomLeftButton As System.Windows.Forms.Button
	End Class
