Imports System.Runtime.InteropServices

''' <summary>
''' What COM clients may call on the add-in's Undo object.
''' </summary>
<ComVisible(True)>
Public Interface IAddInUtilities
    Function RalmeRia_UndoCall() As Object
End Interface
