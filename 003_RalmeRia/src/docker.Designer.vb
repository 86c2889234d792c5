<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class docker
    Inherits System.Windows.Forms.Form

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(docker))
        SuspendLayout()
        ' 
        ' docker
        ' 
        AutoScaleDimensions = New SizeF(18F, 36F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(981, 1033)
        Icon = CType(resources.GetObject("$this.Icon"), Icon)
        MaximizeBox = False
        Name = "docker"
        StartPosition = FormStartPosition.CenterScreen
        Text = "Docker"
        ResumeLayout(False)
    End Sub
End Class
