''' <summary>
''' A form that keeps a shared list of its open instances and remembers the most recently loaded one
''' as CurrentInstance; each form adds itself on Load and removes itself on FormClosed. SetLocation
''' makes the form a child of a top-level window found by the class name from the string table. The
''' timer closes the form once that window can no longer be found.
''' </summary>
Public Class WebBrowser
    Public Sub New(ByVal url As String)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Public Shared CurrentInstance As WebBrowser
    Public Shared Instances As New ObjectModel.Collection(Of WebBrowser)

    Private Async Sub WebBrowser_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        CurrentInstance = Me
        Instances.Add(Me)
    End Sub

    Private Sub WebBrowser_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        Instances.Remove(Me)
        ' The shared reference is cleared only when it still points at this form, so closing an
        ' older form leaves a newer current one in place.
        If CurrentInstance Is Me Then CurrentInstance = Nothing
    End Sub

    Public Sub SetLocation(width As Double, height As Double, left As Double, top As Double)
        Dim hw As IntPtr = Win32.FindWindow(StringTable.Lookup(401748642), Nothing)
        ' The form is reparented only when the host window was found and this form already has a
        ' window handle.
        If hw <> IntPtr.Zero And Handle <> IntPtr.Zero Then
            Win32.SetParent(Handle, hw)
        End If
    End Sub

    Private Function FindTargetProcess() As Process
        Dim ps() As Process = Process.GetProcesses()
        For Each p As Process In ps
            If p.ProcessName.ToLower.Contains(StringTable.Lookup(401748572)) Then
                Return p
            End If
        Next
        Return Nothing
    End Function
    Private Sub WatchTimer_Tick(sender As Object, e As EventArgs) Handles WatchTimer.Tick
        If Win32.FindWindow(StringTable.Lookup(401748642), Nothing) = IntPtr.Zero Then Close()
    End Sub

End Class
