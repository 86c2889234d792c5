Imports Extensibility
Imports JalneVel
Imports Microsoft.Office.Core
Imports System.Runtime.InteropServices

''' <summary>
''' The add-in's start in PowerPoint, as class Excel is its start in Excel: PowerPoint creates it by its ProgId and
''' calls OnConnection, CTPFactoryAvailable, GetCustomUI, the ribbon's onLoad and getters, then the
''' buttons' callbacks.
''' </summary>
<ProgId("RalmeRia.PowerPoint")>
Partial Public Class PowerPointAddIn
    Inherits OfficeAddIn
    Implements IRibbonExtensibility
    Implements IDTExtensibility2

    Function GetCustomUI(ByVal RibbonID As String) As String Implements IRibbonExtensibility.GetCustomUI
        Try
            Return ImageResources.get_xmlstrPowerPoint()
        Catch ex As Exception
            Log.Err(ex, True)
        End Try
        Return Nothing
    End Function

    Sub OnConnection(ByVal Application As Object, ByVal ConnectMode As ext_ConnectMode, ByVal AddInInst As Object, ByRef custom As Array) Implements IDTExtensibility2.OnConnection
        Try
            PowerPointApp = CType(Application, Microsoft.Office.Interop.PowerPoint.Application)
            Connected(AddInInst)
        Catch ex As Exception
            Log.Err(ex, True)
        End Try
    End Sub

    Sub OnStartupComplete(ByRef custom As Array) Implements IDTExtensibility2.OnStartupComplete
    End Sub

    Sub OnDisconnection(ByVal RemoveMode As ext_DisconnectMode, ByRef custom As Array) Implements IDTExtensibility2.OnDisconnection
        PowerPointApp = Nothing
    End Sub

    Public Sub OnAddInsUpdate(ByRef custom As Array) Implements IDTExtensibility2.OnAddInsUpdate
    End Sub

    Public Sub OnBeginShutdown(ByRef custom As Array) Implements IDTExtensibility2.OnBeginShutdown
    End Sub

    Sub Button_PPTImageClip(Control As IRibbonControl)
        If ShuoMingShu.OpenHelpForTag(Control) = False Then
            Dim frm As New PPTImageClip
            frm.Show()
        End If
    End Sub

    Sub Button_Prototype(Control As IRibbonControl)
        If ShuoMingShu.OpenHelpForTag(Control) = False Then
            ' One window: a second click brings the open one forward.
            If Prototype.PrototypeWindow Is Nothing Then Prototype.PrototypeWindow = New Prototype
            Prototype.PrototypeWindow.Show()
            Prototype.PrototypeWindow.Activate()
        End If
    End Sub
End Class
