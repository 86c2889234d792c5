Imports System.Runtime.InteropServices

''' <summary>
''' The control that a task pane of the host holds; the host creates it by its ProgId.
''' </summary>
<ComVisible(True)>
<ProgId("RalmeRia.BaseControl")>
Public Class BaseControl
    Inherits UserControl
End Class
