<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the example host's window on the one UI thread that every host of the test run shares, as
''' Office has one, and clicks its ribbon as a user would.
''' </summary>
Public NotInheritable Class HostRun
    Implements IDisposable

    Public Host As HostWindow
    ' As Office's own window, a window, shown once and hidden, stays on that thread for the whole run.
    Private Shared ReadOnly ui As Form = StartUiThread()
    ''' <summary>The address of the web services' stand-in, started for the whole run on a free port.</summary>
    Public Shared ReadOnly Services As String = StartServer(Function(port) New WebServices.Server(port))
    Private Shared ReadOnly licence As String = StartServer(Function(port) New LicenceServer.Server(port))

    ''' <summary>Starts a stand-in server on a port that nothing listens on now and gives its address.</summary>
    Private Shared Function StartServer(start As Func(Of Integer, Object)) As String
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Dim port = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
        start(port)
        Return $"http://127.0.0.1:{port}/"
    End Function

    ''' <summary>Starts a local HTTP server on a free port that hands each request to answer, until it is closed.</summary>
    Friend Shared Function Listen(answer As Action(Of Net.HttpListenerContext)) As Net.HttpListener
        Dim listener As Net.HttpListener = Nothing
        StartServer(Function(port)
                        listener = New Net.HttpListener()
                        listener.Prefixes.Add($"http://127.0.0.1:{port}/")
                        listener.Start()
                        Return listener
                    End Function)
        Threading.ThreadPool.QueueUserWorkItem(
            Sub(state)
                Try
                    While True
                        answer(listener.GetContext())
                    End While
                Catch ex As Exception
                    ' Closed.
                End Try
            End Sub)
        Return listener
    End Function

    Private Shared Function StartUiThread() As Form
        Dim control As Form = Nothing
        Dim ready As New Threading.ManualResetEvent(False)
        Dim thread As New Threading.Thread(Sub()
                                               control = New Form With {.ShowInTaskbar = False, .Opacity = 0}
                                               control.Show()
                                               control.Hide()
                                               ready.Set()
                                               Application.Run()
                                           End Sub) With {.IsBackground = True}
        thread.SetApartmentState(Threading.ApartmentState.STA)
        thread.Start()
        ready.WaitOne()
        Return control
    End Function

    ''' <summary>Starts the example host of host (Excel, Word or PowerPoint) and waits until it is shown.</summary>
    Public Sub New(Optional host As String = "Excel")
        ' Every server that the add-in reaches is a stand-in on this machine, whatever ran before.
        For Each setting In New Dictionary(Of String, String) From {{"AUTH", licence}, {"DISTRICT", Services & "v3/config/district"},
                {"FONT", Services & "api/"}, {"OCR", Services & "ocr/VatInvoice"}, {"UPLOAD", Services & "upload/thumb"}, {"HOST", Services}, {"TRANSLATE", Services & "translate"}}
            JalneVel.Ini.Sets("API_SERVER", setting.Key, setting.Value, "", True)
        Next
        Dim ready As New Threading.ManualResetEvent(False)
        ui.Invoke(Sub()
                      Me.Host = New HostWindow(host)
                      AddHandler Me.Host.Shown, Sub() ready.Set()
                      Me.Host.Show()
                  End Sub)
        Assert.True(ready.WaitOne(60000), "the host did not start")
    End Sub

    ''' <summary>Runs action on the window's thread and gives back its result.</summary>
    Public Function Run(Of T)(action As Func(Of T)) As T
        Return CType(Host.Invoke(action), T)
    End Function

    ''' <summary>The active sheet's cell at address, read on the window's thread.</summary>
    Public Function Cell(address As String) As Microsoft.Office.Interop.Excel.Range
        Return Run(Function() CType(Host.App.ActiveSheet.Range(address), Microsoft.Office.Interop.Excel.Range))
    End Function

    ''' <summary>Selects address on the active sheet and clicks the ribbon button id, answering its dialogs.</summary>
    Public Sub Click(id As String, address As String, ParamArray answers As Object())
        Run(Function()
                Host.App.ActiveSheet.Range(address).Select()
                Return True
            End Function)
        Press(id, answers)
    End Sub

    ''' <summary>Clicks the ribbon button id, answering its dialogs.</summary>
    Public Sub Press(id As String, ParamArray answers As Object())
        Answering(Sub() Host.ButtonClicked(RibbonButton(id), EventArgs.Empty), answers)
    End Sub

    ''' <summary>The ribbon's button id.</summary>
    Public Function RibbonButton(id As String) As Button
        Return Host.Controls.OfType(Of FlowLayoutPanel)().First().Controls.OfType(Of Button)().First(Function(b) CStr(b.Tag) = id)
    End Function

    ''' <summary>
    ''' Runs action on the window's thread. The modal dialogs it opens get the answers in order: a text is
    ''' typed into the dialog's box and accepted, a DialogResult name ("Yes", "Cancel", …) presses that
    ''' button, a function of the dialog is called until it gives True.
    ''' </summary>
    Public Sub Answering(action As Action, ParamArray answers As Object())
        Run(Function()
                Dim queue As New Queue(Of Object)(answers)
                Dim failure As Exception = Nothing
                Dim timer As New Timer With {.Interval = 100}
                AddHandler timer.Tick, Sub()
                                           Dim dialog = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal AndAlso f.Visible)
                                           If dialog Is Nothing OrElse queue.Count = 0 Then Return
                                           Try
                                               Dim answer = TryCast(queue.Peek(), [Delegate])
                                               If answer Is Nothing Then
                                                   Me.Answer(dialog, CStr(queue.Dequeue()))
                                               ElseIf CBool(answer.DynamicInvoke(dialog)) Then
                                                   queue.Dequeue()
                                               End If
                                           Catch ex As Exception
                                               ' An answer that does not fit closes the dialog, so the test fails instead of hanging.
                                               failure = ex
                                               queue.Clear()
                                               dialog.Close()
                                           End Try
                                       End Sub
                timer.Start()
                Try
                    action()
                Finally
                    timer.Dispose()
                End Try
                If failure IsNot Nothing Then Throw failure
                Return True
            End Function)
    End Sub

    ''' <summary>Waits up to 10 s for condition, asked on the window's thread.</summary>
    Public Function Until(condition As Func(Of Boolean)) As Boolean
        For i = 1 To 100
            If Run(condition) Then Return True
            Threading.Thread.Sleep(100)
        Next
        Return False
    End Function

    ''' <summary>Whether a notice saying text is shown (or shows within 3 s).</summary>
    Public Shared Function Told(text As String) As Boolean
        For i = 1 To 30
            If Application.OpenForms.Cast(Of Form)().ToList().Any(Function(f) f.Name = "CToast" AndAlso f.Controls(0).Text.Contains(text)) Then Return True
            Threading.Thread.Sleep(100)
        Next
        Return False
    End Function

    ''' <summary>The control that form's designer holds as name.</summary>
    Public Shared Function Find(Of T As Control)(form As Control, name As String) As T
        Return CType(form.GetType().GetProperty(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance).GetValue(form), T)
    End Function

    Private Sub Answer(dialog As Form, text As String)
        Dim all As New List(Of Control)
        Dim walk As Action(Of Control) = Sub(c)
                                             all.Add(c)
                                             For Each child As Control In c.Controls
                                                 walk(child)
                                             Next
                                         End Sub
        walk(dialog)
        If [Enum].GetNames(GetType(DialogResult)).Contains(text) Then
            all.OfType(Of Button)().First(Function(b) b.DialogResult.ToString() = text OrElse b.Text = text).PerformClick()
        Else
            all.First(Function(c) TypeOf c Is TextBox OrElse TypeOf c Is ComboBox AndAlso CType(c, ComboBox).DropDownStyle = ComboBoxStyle.DropDown).Text = text
            dialog.AcceptButton.PerformClick()
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closing Excel closes the add-in's windows with it.
        If Not Host.IsDisposed Then Host.Invoke(Sub()
                                                    For Each form In Application.OpenForms.Cast(Of Form)().ToList()
                                                        If form IsNot Host AndAlso form IsNot ui AndAlso Not form.InvokeRequired Then form.Close()
                                                    Next
                                                    Host.Close()
                                                End Sub)
        JalneVel.Auth.Auths.Clear()
    End Sub
End Class
