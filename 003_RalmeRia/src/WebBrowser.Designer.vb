<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class WebBrowser
    Inherits System.Windows.Forms.Form

    Private components As Global.System.ComponentModel.IContainer
    Friend WithEvents WatchTimer As Timer
    Friend WithEvents InfoTextBox As TextBox

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    <Global.System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New Global.System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WebBrowser))
        Me.WatchTimer = New System.Windows.Forms.Timer(Me.components)
        Me.InfoTextBox = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'WatchTimer
        '
        Me.WatchTimer.Enabled = True
        '
        'InfoTextBox
        '
        Me.InfoTextBox.Location = New System.Drawing.Point(232, 252)
        Me.InfoTextBox.Margin = New System.Windows.Forms.Padding(7, 7, 7, 7)
        Me.InfoTextBox.Name = StringTable.Lookup(401793944)
        Me.InfoTextBox.Size = New System.Drawing.Size(591, 49)
        Me.InfoTextBox.TabIndex = 0
        Me.InfoTextBox.Text = StringTable.Lookup(401748610)
        '
        'WebBrowser
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(18.0!, 36.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1107, 802)
        Me.ControlBox = False
        Me.Controls.Add(Me.InfoTextBox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject(StringTable.Lookup(401791311)), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(200, 200)
        Me.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.Name = StringTable.Lookup(401748659)
        Me.ShowIcon = False
        Me.Text = StringTable.Lookup(401788174)
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
