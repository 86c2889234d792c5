' Wraps an Office CustomTaskPane made through the host's ICTPFactory, hosting a caller's WinForms
' control inside the pane's BaseControl content. Title, Handle2 and Control are kept locally,
' while DockPosition and Visible go straight to the underlying pane. Its VisibleStateChange is
' re-raised as VisibleChanged with the wrapper as sender, and Dispose hides the pane before
' disposing the hosted control and its container.
Imports JalneVel
Imports Microsoft.Office.Core

''' <summary>
''' Wrap CustomTaskPane
''' </summary>
''' <remarks>
''' Có mỗi App CustomTaskPane on/off lại, nhưng mỗi on/off nó auto hiện control mới
''' </remarks>
Partial Public Class BKCustomTaskPane


    Private MText As String
    Public Property Handle2 As IntPtr


    ''' <summary>
    ''' Setting Title only changes the stored text; the pane keeps the title it was created with.
    ''' </summary>
    Public Property Title As String
        Get
            Return MText
        End Get
        Set(value As String)
            MText = value
        End Set
    End Property

    Public Event VisibleChanged As EventHandler

    Public Property DockPosition As MsoCTPDockPosition
        Get
            Return CustomTaskPaneImpl.DockPosition
        End Get
        Set(value As MsoCTPDockPosition)
            CustomTaskPaneImpl.DockPosition = value
        End Set
    End Property

    Public Property Visible As Boolean
        Get
            Return CustomTaskPaneImpl.Visible
        End Get
        Set(value As Boolean)
            CustomTaskPaneImpl.Visible = value
        End Set
    End Property

    Public ReadOnly Property Control As Control
        Get
            Return MControl
        End Get
    End Property

    Private MControl As Control
    Private ReadOnly CustomTaskPaneImpl As CustomTaskPane
    Private MContentControl As BaseControl

    ''' <summary>
    ''' Has the host's factory make a pane holding a BaseControl, and puts control into it.
    ''' </summary>
    Public Sub New(control As Control, title As String, factory As ICTPFactory, handle2 As IntPtr)
        MControl = control
        MText = title
        Me.Handle2 = handle2
        ' The factory builds the content by BaseControl's full type name, which is what lets the
        ' next line cast it to BaseControl.
        CustomTaskPaneImpl = factory.CreateCTP(GetType(BaseControl).FullName, title)
        MContentControl = CType(CustomTaskPaneImpl.ContentControl, BaseControl)
        ' Fill makes the hosted control resize with the pane.
        control.Dock = DockStyle.Fill
        MContentControl.Controls.Add(control)
        AddHandler CustomTaskPaneImpl.VisibleStateChange, AddressOf OnVisibleStateChange
    End Sub

    Public Sub Dispose()
        Try
            ' Hiding is tried on its own and its failure ignored, so the controls below are still
            ' disposed.
            CustomTaskPaneImpl.Visible = False
        Catch
        End Try
        Try

            MControl.Dispose()
            MControl = Nothing
            MContentControl.Dispose()
            MContentControl = Nothing
        Catch ex As Exception
            Log.Err(ex, True)
        End Try
        GC.Collect()
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub

    Private Sub OnVisibleStateChange(pane As CustomTaskPane)
        RaiseEvent VisibleChanged(Me, New EventArgs())
    End Sub

End Class
