Imports JalneVel
Imports Microsoft.Office.Core

Public Class BKCustomTaskPaneCollection
    Public Items As List(Of BKCustomTaskPane)
    Private ReadOnly CTPFactoryImpl As ICTPFactory

    Public Sub New(CTPFactoryInst As ICTPFactory)
        Me.Items = New List(Of BKCustomTaskPane)
        CTPFactoryImpl = CTPFactoryInst
    End Sub

    ''' <summary>
    ''' Create new custom task pane and add it to any window in the parent application.
    ''' </summary>
    ''' <param name="control">An instance of the user control to appear docked in this pane.</param>
    ''' <param name="Title">The title to display in the task pane window.</param>
    ''' <returns>An instance of the newly created CustomTaskPane.</returns>
    Public Function Add(control As Control, Title As String, Handle2 As IntPtr) As BKCustomTaskPane
        Dim taskPaneView As BKCustomTaskPane
        Try
            Try
                ' At most one pane is kept: each pass removes the first item, as Remove shrinks
                ' the list.
                If Me.Items.Count > 0 Then
                    For index As Integer = 0 To Me.Items.Count - 1
                        Remove(Me.Items(0))
                    Next
                End If
            Catch
            Finally
                ' Runs in Finally, so the new pane is added even when removing old panes failed.
                taskPaneView = New BKCustomTaskPane(control, Title, CTPFactoryImpl, Handle2)
                Me.Items.Add(taskPaneView)
            End Try
            Add = taskPaneView
        Catch ex As Exception
            Log.Err(ex, True)
            ' Callers get Nothing when creation fails.
            Add = Nothing
        End Try
    End Function

    Public Sub Remove(pane As BKCustomTaskPane)
        Try
            ' Removed from the list before Dispose, so a throwing Dispose still drops it.
            Items.Remove(pane)
            pane.Dispose()
        Catch
        End Try
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return Items.Count
        End Get
    End Property
End Class
