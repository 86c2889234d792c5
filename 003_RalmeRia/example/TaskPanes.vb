Imports Microsoft.Office.Core

''' <summary>Makes task panes on the right of the host window, each holding the control of a ProgId.</summary>
Public Class TaskPaneFactory
    Implements ICTPFactory

    ''' <summary>
    ''' Kept so that each pane can be handed to the host's AddPane.
    ''' </summary>
    Private ReadOnly host As HostWindow

    Public Sub New(host As HostWindow)
        Me.host = host
    End Sub

    Public Function CreateCTP(progId As String, title As String) As CustomTaskPane Implements ICTPFactory.CreateCTP
        ' The ProgId is created through COM, so its class must be a Control; the cast fails
        ' otherwise.
        Return New TaskPane(host, CType(CreateObject(progId), Control), title)
    End Function
End Class

''' <summary>A task pane: a titled panel docked on the right of the host window.</summary>
Public Class TaskPane
    Implements CustomTaskPane

    ''' <summary>
    ''' The pane starts hidden and appears only when Visible is set to True.
    ''' </summary>
    Private ReadOnly panel As New Panel With {.Dock = DockStyle.Right, .Width = 420, .Visible = False}

    Public Sub New(host As HostWindow, content As Control, title As String)
        ContentControl = content
        content.Dock = DockStyle.Fill
        panel.Controls.Add(content)
        ' The title is added after the content, so it docks first and takes the top strip while
        ' the content fills the rest.
        panel.Controls.Add(New Label With {.Text = title, .Dock = DockStyle.Top, .Height = 24, .BackColor = Color.Gainsboro})
        host.AddPane(panel)
    End Sub

    Public ReadOnly Property ContentControl As Object Implements CustomTaskPane.ContentControl

    Public Property Visible As Boolean Implements CustomTaskPane.Visible
        Get
            Return panel.Visible
        End Get
        Set(value As Boolean)
            ' Returning early when the value is unchanged means VisibleStateChange is raised only
            ' when the pane is actually shown or hidden.
            If panel.Visible = value Then Return
            panel.Visible = value
            RaiseEvent VisibleStateChange(Me)
        End Set
    End Property

    Public Property DockPosition As MsoCTPDockPosition Implements CustomTaskPane.DockPosition

    Public Event VisibleStateChange As CustomTaskPaneVisibleStateChangeHandler Implements CustomTaskPane.VisibleStateChange
End Class
