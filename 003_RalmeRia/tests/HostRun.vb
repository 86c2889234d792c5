<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the example host's window on an STA thread of its own, as the example starts it, and clicks
''' its ribbon as a user would.
''' </summary>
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

    ''' <summary>The active sheet's cell at address, read on the window's thread.</summary>
    Public Function Cell(address As String) As Microsoft.Office.Interop.Excel.Range
        Return Run(Function() CType(Host.App.ActiveSheet.Range(address), Microsoft.Office.Interop.Excel.Range))
    End Function

    ''' <summary>
    ''' Selects address on the active sheet and clicks the ribbon button id. The dialogs it opens get
    ''' the answers in order: a text is typed into the dialog's box and accepted, a DialogResult name
    ''' ("Yes", "Cancel", …) presses that button.
    ''' </summary>
    Public Sub Click(id As String, address As String, ParamArray answers As String())
        Run(Function()
                Dim queue As New Queue(Of String)(answers)
                Dim timer As New Timer With {.Interval = 100}
                AddHandler timer.Tick, Sub()
                                           Dim dialog = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Modal)
                                           If dialog IsNot Nothing AndAlso queue.Count > 0 Then Answer(dialog, queue.Dequeue())
                                       End Sub
                timer.Start()
                Host.App.ActiveSheet.Range(address).Select()
                Host.ButtonClicked(Host.Controls.OfType(Of FlowLayoutPanel)().SelectMany(Function(p) p.Controls.OfType(Of Button)()).First(Function(b) CStr(b.Tag) = id), EventArgs.Empty)
                timer.Dispose()
                Return True
            End Function)
    End Sub

    Private Shared Sub Answer(dialog As Form, text As String)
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
        If Not Host.IsDisposed Then Host.Invoke(Sub() Host.Close())
        thread.Join(10000)
        JalneVel.Auth.Auths.Clear()
    End Sub
End Class
