''' <summary>
''' What the web pages' scripts may call when the host is Excel: the common calls of ScriptObject.
''' </summary>
Public Class ScriptObjectExcel
    Inherits ScriptObject
End Class
