''' <summary>
''' The document of one Office host as the example host shows it: the host's application object that
''' the add-in is handed, the add-in's ProgId and ribbon id in that host, and a view of the document
''' that is shown again after each button.
''' </summary>
Public MustInherit Class DocumentView
    Inherits UserControl

    Public MustOverride ReadOnly Property App As Object

    ''' <summary>The ProgId by which the host creates the add-in.</summary>
    Public MustOverride ReadOnly Property ProgId As String

    ''' <summary>The ribbon id that the host asks the add-in's GetCustomUI for.</summary>
    Public MustOverride ReadOnly Property RibbonId As String

    ''' <summary>Shows the document as it is now, with its selection.</summary>
    Public MustOverride Sub ShowDocument()
End Class
