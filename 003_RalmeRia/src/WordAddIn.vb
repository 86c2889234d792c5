Imports Extensibility
Imports JalneVel
Imports Microsoft.Office.Core
Imports System.Runtime.InteropServices

''' <summary>
''' The add-in's start in Word, as class Excel is its start in Excel: Word creates it by its ProgId and
''' calls OnConnection, CTPFactoryAvailable, GetCustomUI, the ribbon's onLoad and getters, then the
''' buttons' callbacks.
''' </summary>
<ProgId("RalmeRia.Word")>
Partial Public Class WordAddIn
    Inherits OfficeAddIn
    Implements IRibbonExtensibility
    Implements IDTExtensibility2

    Function GetCustomUI(ByVal RibbonID As String) As String Implements IRibbonExtensibility.GetCustomUI
        Try
            Return ImageResources.get_xmlstrWord()
        Catch ex As Exception
            Log.Err(ex, True)
        End Try
        Return Nothing
    End Function

    Sub OnConnection(ByVal Application As Object, ByVal ConnectMode As ext_ConnectMode, ByVal AddInInst As Object, ByRef custom As Array) Implements IDTExtensibility2.OnConnection
        Try
            WordApp = CType(Application, Microsoft.Office.Interop.Word.Application)
            CurrentUndoRecord = WordApp.UndoRecord
            Connected(AddInInst)
        Catch ex As Exception
            Log.Err(ex, True)
        End Try
    End Sub

    Sub OnStartupComplete(ByRef custom As Array) Implements IDTExtensibility2.OnStartupComplete
    End Sub

    Sub OnDisconnection(ByVal RemoveMode As ext_DisconnectMode, ByRef custom As Array) Implements IDTExtensibility2.OnDisconnection
        WordApp = Nothing
        CurrentUndoRecord = Nothing
    End Sub

    Public Sub OnAddInsUpdate(ByRef custom As Array) Implements IDTExtensibility2.OnAddInsUpdate
    End Sub

    Public Sub OnBeginShutdown(ByRef custom As Array) Implements IDTExtensibility2.OnBeginShutdown
    End Sub
End Class
