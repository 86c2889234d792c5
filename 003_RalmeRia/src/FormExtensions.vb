Imports System.Runtime.CompilerServices

Friend Module FormExtensions
    ''' <summary>
    ''' Shows form in a task pane of the host titled target; False when the host gave no task pane.
    ''' </summary>
    <Extension>
    Public Function ShowInTaskPane(form As Form, target As String, url As String) As Boolean
        If TaskPanes Is Nothing Then Return False
        form.TopLevel = False
        form.FormBorderStyle = FormBorderStyle.None
        form.Dock = DockStyle.Fill
        form.Tag = url
        Dim pane = TaskPanes.Add(form, target, form.Handle)
        If pane Is Nothing Then Return False
        form.Show()
        pane.Visible = True
        Return True
    End Function
End Module
