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

    ''' <summary>
    ''' The RibbonID argument is ignored, so Word gets the same resource XML for every ribbon it
    ''' asks about. If reading the resource throws, the error is logged and Nothing is returned, so
    ''' no custom ribbon is built from this add-in.
    ''' </summary>
    Function GetCustomUI(ByVal RibbonID As String) As String Implements IRibbonExtensibility.GetCustomUI
        Try
            Return ImageResources.get_xmlstrWord()
        Catch ex As Exception
            Log.Err(ex, True)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' WordApp is set first because the next line reads UndoRecord from it. Connected runs last, so
    ''' the COMAddIn object and the background auth check start only after both casts succeed. Any
    ''' exception skips Connected and is only logged.
    ''' </summary>
    Sub OnConnection(ByVal Application As Object, ByVal ConnectMode As ext_ConnectMode, ByVal AddInInst As Object, ByRef custom As Array) Implements IDTExtensibility2.OnConnection
        Try
            WordApp = CType(Application, Microsoft.Office.Interop.Word.Application)
            CurrentUndoRecord = WordApp.UndoRecord
            Connected(AddInInst)
        Catch ex As Exception
            Log.Err(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' This method and the two empty ones below exist only because IDTExtensibility2 requires them;
    ''' nothing happens at these points.
    ''' </summary>
    Sub OnStartupComplete(ByRef custom As Array) Implements IDTExtensibility2.OnStartupComplete
    End Sub

    ''' <summary>
    ''' Both references set in OnConnection are cleared together. Module1.ComAddIn is left as it is,
    ''' so a later connection in the same process keeps the first COMAddIn, because Connected
    ''' assigns it only when it is Nothing.
    ''' </summary>
    Sub OnDisconnection(ByVal RemoveMode As ext_DisconnectMode, ByRef custom As Array) Implements IDTExtensibility2.OnDisconnection
        WordApp = Nothing
        CurrentUndoRecord = Nothing
    End Sub

    Public Sub OnAddInsUpdate(ByRef custom As Array) Implements IDTExtensibility2.OnAddInsUpdate
    End Sub

    Public Sub OnBeginShutdown(ByRef custom As Array) Implements IDTExtensibility2.OnBeginShutdown
    End Sub

    ''' <summary>
    ''' Every Word button follows the same rule: the control goes to OpenHelpForTag first, and the
    ''' feature runs only when that returns False.
    ''' </summary>
    Sub Button_Word2ImagePdf(Control As IRibbonControl)
        If ShuoMingShu.OpenHelpForTag(Control) = False Then WordFunctions.Word2ImagePdf()
    End Sub

    Sub Button_StartWriting(Control As IRibbonControl)
        If ShuoMingShu.OpenHelpForTag(Control) = False Then ZhiNengXieZuo.StartWriting()
    End Sub

    ''' <summary>
    ''' This is the only Word button here behind a licence check. It checks the fixed id 翻译 rather
    ''' than Control.Id. AndAlso skips that check whenever help was opened instead.
    ''' </summary>
    Sub Button_Translation(Control As IRibbonControl)
        ' The window's own load checks the same licence id.
        If ShuoMingShu.OpenHelpForTag(Control) = False AndAlso InvokeHostWithFlag("翻译", False) = True Then
            Dim frm As New Translation
            frm.Show()
        End If
    End Sub

    ''' <summary>
    ''' Each click creates a new window, so repeated clicks leave several open at once. The
    ''' PowerPoint Prototype button works differently and reuses one shared window.
    ''' </summary>
    Sub Button_Speech(Control As IRibbonControl)
        If ShuoMingShu.OpenHelpForTag(Control) = False Then
            Dim frm As New Speech
            frm.Show()
        End If
    End Sub

    Sub Button_TableBuilderForm(Control As IRibbonControl)
        If ShuoMingShu.OpenHelpForTag(Control) = False Then
            Dim frm As New TableBuilderForm
            frm.Show()
        End If
    End Sub

    Sub Button_PageExportForm(Control As IRibbonControl)
        If ShuoMingShu.OpenHelpForTag(Control) = False Then
            Dim frm As New PageExportForm
            frm.Show()
        End If
    End Sub

    Sub Button_SuperReplace(Control As IRibbonControl)
        If ShuoMingShu.OpenHelpForTag(Control) = False Then
            Dim frm As New SuperReplace
            frm.Show()
        End If
    End Sub

    Sub Button_SlidePanelForm(Control As IRibbonControl)
        If ShuoMingShu.OpenHelpForTag(Control) = False Then
            Dim frm As New SlidePanelForm
            frm.Show()
        End If
    End Sub

    Sub Button_SettingsForm(Control As IRibbonControl)
        If ShuoMingShu.OpenHelpForTag(Control) = False Then
            Dim frm As New SettingsForm
            frm.Show()
        End If
    End Sub

    Sub Button_frmSportSet(Control As IRibbonControl)
        If ShuoMingShu.OpenHelpForTag(Control) = False Then
            Dim frm As New frmSportSet
            frm.Show()
        End If
    End Sub
End Class
