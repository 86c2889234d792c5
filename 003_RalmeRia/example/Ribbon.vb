Imports Microsoft.Office.Core

''' <summary>A ribbon button as the host hands it to the add-in's callbacks.</summary>
Public Class RibbonControl
    Implements IRibbonControl

    Public Sub New(id As String, tag As String)
        Me.Id = id
        Me.Tag = tag
    End Sub

    Public ReadOnly Property Id As String Implements IRibbonControl.Id
    Public ReadOnly Property Tag As String Implements IRibbonControl.Tag
End Class

''' <summary>The loaded ribbon: invalidating it makes the host ask the getters again.</summary>
Public Class RibbonUI
    Implements IRibbonUI

    Private ReadOnly host As HostWindow

    Public Sub New(host As HostWindow)
        Me.host = host
    End Sub

    Public Sub Invalidate() Implements IRibbonUI.Invalidate
        host.BeginInvoke(Sub() host.RefreshRibbon())
    End Sub
End Class
