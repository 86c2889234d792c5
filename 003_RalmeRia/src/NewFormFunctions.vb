' Shared helpers that update AntdUI progress bars and buttons during long work: one update is safe
' to call from any thread, the other switches a button between its busy and idle states.
Imports JalneVel
Public Class NewFormFunctions
    Enum ButtonState
        EndWork
        Working
    End Enum
    ''' <summary>
    ''' A call off the UI thread re-invokes this method through Invoke and blocks until the UI
    ''' thread has set the value. The update is skipped if the bar is on no form or the form is
    ''' disposed.
    ''' </summary>
    Friend Shared Sub SetProgressValue(progress As AntdUI.Progress, value As Double)
        Dim parentform = progress.FindForm
        If Not parentform Is Nothing Then
            If Not parentform.IsDisposed Then
                If progress.InvokeRequired Then
                    progress.Invoke(New Action(Of AntdUI.Progress, Double)(AddressOf SetProgressValue), progress, value)
                Else
                    progress.Value = value
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True only for Working, so the result can serve as a busy flag. An empty text keeps
    ''' the caption. This method does not marshal, so call it on the button's UI thread.
    ''' </summary>
    Friend Shared Function SetButtonState(button As AntdUI.Button, state As ButtonState, text As String) As Boolean
        If text <> String.Empty Then
            button.Text = text
        End If
        If state = ButtonState.Working Then
            button.Enabled = False
            Return True
        ElseIf state = ButtonState.EndWork Then
            button.Enabled = True
            Return False
        End If
        Return False
    End Function
End Class
