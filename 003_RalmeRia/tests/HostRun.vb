''' <summary>Runs the example host's window on an STA thread of its own, as the example starts it.</summary>
Public NotInheritable Class HostRun
    Implements IDisposable

    Public Host As HostWindow
    Private ReadOnly thread As Threading.Thread

    Public Sub New()
        Dim ready As New Threading.ManualResetEvent(False)
        thread = New Threading.Thread(Sub()
                                          Host = New HostWindow()
                                          AddHandler Host.Shown, Sub() ready.Set()
                                          Application.Run(Host)
                                      End Sub)
        thread.SetApartmentState(Threading.ApartmentState.STA)
        thread.Start()
        Assert.True(ready.WaitOne(60000), "the host did not start")
    End Sub

    ''' <summary>Runs action on the window's thread and gives back its result.</summary>
    Public Function Run(Of T)(action As Func(Of T)) As T
        Return CType(Host.Invoke(action), T)
    End Function

    ''' <summary>Selects address on the active sheet and clicks the ribbon button id.</summary>
    Public Sub Click(id As String, Optional address As String = "A1")
        Run(Function()
                Host.App.ActiveSheet.Range(address).Select()
                Host.ButtonClicked(Host.Controls.OfType(Of FlowLayoutPanel)().SelectMany(Function(p) p.Controls.OfType(Of Button)()).First(Function(b) CStr(b.Tag) = id), EventArgs.Empty)
                Return True
            End Function)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Host.IsDisposed Then Host.Invoke(Sub() Host.Close())
        thread.Join(10000)
    End Sub
End Class
