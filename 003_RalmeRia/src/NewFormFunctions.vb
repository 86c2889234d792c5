Imports JalneVel
Public Class NewFormFunctions
    Enum ButtonState
        EndWork
        Working
    End Enum
    ''' <summary>
    ''' Does nothing once the form is gone. Calls from other threads are marshalled to the UI thread
    ''' and wait there.
    ''' </summary>
    Friend Shared Sub SetProgressValue(e As AntdUI.Progress, h As Double)
        Dim parentform = e.FindForm
        If Not parentform Is Nothing Then
            If Not parentform.IsDisposed Then
                If e.InvokeRequired Then
                    e.Invoke(New Action(Of AntdUI.Progress, Double)(AddressOf SetProgressValue), e, h)
                Else
                    e.Value = h
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True only for Working. An empty text keeps the current caption.
    ''' </summary>
    Friend Shared Function SetButtonState(e As AntdUI.Button, h As ButtonState, i As String) As Boolean
        If i <> String.Empty Then
            e.Text = i
        End If
        If h = ButtonState.Working Then
            e.Enabled = False
            Return True
        ElseIf h = ButtonState.EndWork Then
            e.Enabled = True
            Return False
        End If
        Return False
    End Function
End Class
