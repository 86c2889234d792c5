''' <summary>
''' One shared, non-modal busy notice. It lives on a thread of its own, so any thread may show,
''' change or close it without waiting for the UI.
''' </summary>
Friend NotInheritable Class Loading
    Private Shared ReadOnly gate As New Object
    Private Shared form As Form
    Private Shared label As Label

    ''' <summary>Shows the notice with msg, or changes the message of the one shown.</summary>
    Public Shared Sub ShowLoading(msg As String)
        SyncLock gate
            If form IsNot Nothing AndAlso Not form.IsDisposed Then
                Dim shownLabel = label
                form.BeginInvoke(Sub() shownLabel.Text = msg)
                Return
            End If
            label = New Label With {.Text = msg, .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter}
            form = New Form With {.FormBorderStyle = FormBorderStyle.None, .ShowInTaskbar = False, .TopMost = True,
                .StartPosition = FormStartPosition.CenterScreen, .Size = New Size(300, 70), .BackColor = Color.White}
            form.Controls.Add(label)
            Dim shown As New Threading.ManualResetEvent(False)
            Dim current = form
            AddHandler current.Shown, Sub() shown.Set()
            Dim t As New Threading.Thread(Sub() Application.Run(current))
            t.IsBackground = True
            t.SetApartmentState(Threading.ApartmentState.STA)
            t.Start()
            shown.WaitOne(5000)
        End SyncLock
    End Sub

    ''' <summary>Closes the notice if one is shown.</summary>
    Public Shared Sub CloseLoading()
        SyncLock gate
            Dim current = form
            If current IsNot Nothing AndAlso Not current.IsDisposed Then current.BeginInvoke(Sub() current.Close())
            form = Nothing
        End SyncLock
    End Sub

    Public Shared Sub Show(msg As String)
        ShowLoading(msg)
    End Sub

    Public Shared Sub Close()
        CloseLoading()
    End Sub

    Public Shared Sub Tip(msg As String)
        ShowLoading(msg)
    End Sub

    Public Shared Sub Hide()
        CloseLoading()
    End Sub

    Public Shared Sub Text(msg As String)
        ShowLoading(msg)
    End Sub

    Public Shared Sub Dispose()
        CloseLoading()
    End Sub
End Class
