' Exposes a COM-visible add-in class implementing IAddInUtilities; its one interface method
' returns Nothing, and its shared fields hold workbook, path and content state shared across the
' process.
Imports Microsoft.Office.Interop
Imports System.IO.Path

''' <summary>
''' With ClassInterfaceType.None, COM clients reach the class only through the interfaces it
''' implements.
''' </summary>
<System.Runtime.InteropServices.ComVisible(True)>
<System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)>
Public Class Undo
    Implements IAddInUtilities
    Public Shared enableUndo As Boolean = True


    Private Shared SaveName As String
    Private Shared SavePath As String
    Private Shared BkPath As String
    Private Shared Appname As String
    Private Shared Content As String
    Private Shared isOpen As Boolean = False
    Private Shared Sock As Object = Nothing

    Private Shared wkb As Microsoft.Office.Interop.Excel.Workbook = Nothing
    Private Shared wksList As New List(Of Object(,))

    Public Function RalmeRia_UndoCall() Implements IAddInUtilities.RalmeRia_UndoCall
        Return Nothing
    End Function

    Private Shared Size As Long
End Class
