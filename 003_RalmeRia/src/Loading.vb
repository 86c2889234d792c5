''' <summary>
''' One shared, non-modal busy notice, on the thread of the job that shows it. The job keeps that
''' thread busy, so each change is painted at once. (Mono's Windows Forms does not take a second
''' message loop beside the host's well.)
''' </summary>
Friend NotInheritable Class Loading
    Private Shared form As Form
    Private Shared label As Label

    ''' <summary>Shows the notice with msg, or changes the message of the one shown.</summary>
    Public Shared Sub ShowLoading(msg As String)
        If form Is Nothing OrElse form.IsDisposed Then
            label = New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter}
            form = New Form With {.FormBorderStyle = FormBorderStyle.None, .ShowInTaskbar = False, .TopMost = True,
                .StartPosition = FormStartPosition.CenterScreen, .Size = New Size(300, 70), .BackColor = Color.White}
            form.Controls.Add(label)
            form.Show()
        End If
        label.Text = msg
        form.Refresh()
    End Sub

    ''' <summary>Closes the notice if one is shown.</summary>
    Public Shared Sub CloseLoading()
        If form IsNot Nothing AndAlso Not form.IsDisposed Then form.Close()
        form = Nothing
    End Sub
End Class
