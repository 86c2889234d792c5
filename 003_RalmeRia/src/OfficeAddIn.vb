' Carries the work that every Office host's add-in shares, in an abstract class that each host's
' add-in builds on. Connected keeps the host's COMAddIn once and starts a background licence
' check. CTPFactoryAvailable fills TaskPanes, which ShowInTaskPane needs, and the ribbon's onLoad
' keeps the IRibbonUI in RibbonUi, which RefreshRibbon and Button_setting invalidate. The ribbon's
' getters answer from the shared Auth state. Each button first offers its help and acts only when
' that returns False.
Imports JalneVel
Imports Microsoft.Office.Core

''' <summary>
''' What the add-in does alike in each Office host (Excel, Word, PowerPoint): the task panes, the ribbon's
''' onLoad and getters, the licence task, and the buttons that every host's ribbon has.
''' </summary>
Public MustInherit Class OfficeAddIn
    Implements ICustomTaskPaneConsumer

    ''' <summary>What OnConnection does in every host once the host's application is kept.</summary>
    Protected Sub Connected(AddInInst As Object)
        ' Set only on the first connection. Assigning Me to COMAddIn.Object exposes this
        ' instance to callers that reach the add-in through the host's COMAddIns collection.
        If Module1.ComAddIn Is Nothing Then
            Module1.ComAddIn = CType(AddInInst, Microsoft.Office.Core.COMAddIn)
            Module1.ComAddIn.Object = Me

        End If
        ' The check runs on a thread-pool task so that the connection returns without waiting for
        ' it. The result is late-bound: element 1 is logged only when element 0 is False and a
        ' property of element 1 is above zero.
        Task.Run(Sub()
                     Dim auth As Object = JalneVel.Auth.getAuth(String.Empty)
                     If auth(0) = False And CallByName(auth(1), StringTable.Lookup(401771160), CallType.Get) > 0 Then
                         Log.Err(auth(1), True)
                     End If
                 End Sub)
    End Sub

    ''' <summary>
    ''' An exception is logged and Nothing is returned, so the button is shown without an image and
    ''' the ribbon keeps loading.
    ''' </summary>
    Function GetImage(control As IRibbonControl) As Object
        Trace.WriteLine(control.Id)
        Try
            Return FontIcon.getImages(control.Id, StringTable.Lookup(401783210))
        Catch ex As Exception
            Log.Err(ex, True)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' RibbonUi must be set before RefreshRibbon or Button_setting runs, because both call
    ''' Invalidate on it.
    ''' </summary>
    Sub onLoad(ribbon As IRibbonUI)
        Trace.WriteLine(StringTable.Lookup(401771427))
        Try
            RibbonUi = ribbon
        Catch ex As Exception
            Log.Err(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' A label that fails to load falls back to one fixed text from the string table, so the button
    ''' still has a caption.
    ''' </summary>
    Function GetLabel(control As IRibbonControl) As Object
        Try
            Return JalneVel.Auth.GetLabel(control.Id)
        Catch ex As Exception
            Log.Err(ex, True)
        End Try
        Return StringTable.Lookup(401782825)
    End Function

    ''' <summary>
    ''' If building the collection throws, TaskPanes keeps its earlier value, and while that is
    ''' Nothing, ShowInTaskPane returns False.
    ''' </summary>
    Public Sub CTPFactoryAvailable(ByVal CTPFactoryInst As Microsoft.Office.Core.ICTPFactory) Implements Microsoft.Office.Core.ICustomTaskPaneConsumer.CTPFactoryAvailable
        Try
            TaskPanes = New BKCustomTaskPaneCollection(CTPFactoryInst)
        Catch ex As Exception
            Log.Err(ex, True)
        End Try
    End Sub

    Function GetVisible(Control As IRibbonControl) As Object
        If JalneVel.Auth.Hide.Contains(Control.Id) Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' TryGetValue gets a literal 0 as its out argument, so only its Boolean result is used. A
    ''' granted id returns its entry in Auths, and a missing id or an error returns False.
    ''' </summary>
    Function ShowControl(control As IRibbonControl) As Object
        Try
            If JalneVel.Auth.Auths.TryGetValue(control.Id, 0) = True Then
                Return JalneVel.Auth.Auths(control.Id)
            Else
                Return False
            End If
        Catch ex As Exception
            Log.Err(ex, True)
        End Try
        Return False

    End Function

    Sub RefreshRibbon(ByVal Tag As String)
        RibbonUi.Invalidate()
    End Sub

    ''' <summary>
    ''' AndAlso calls InvokeHostWithFlag only when no help was opened, and the page opens only when
    ''' that call returns True.
    ''' </summary>
    Sub Button_Resource(Control As IRibbonControl)
        If ShuoMingShu.OpenHelpForTag(Control) = False AndAlso InvokeHostWithFlag(Control.Id, False) = True Then
            OpenWebPage(StringTable.Lookup(401769626))
        End If
    End Sub
    Sub Button_Resource_Upload(Control As IRibbonControl)
        If ShuoMingShu.OpenHelpForTag(Control) = False AndAlso InvokeHostWithFlag(Control.Id, False) = True Then
            Dim frm As New UploadDoc
            frm.Show()
        End If

    End Sub


    Sub Button_VBAS(Control As IRibbonControl)
        If ShuoMingShu.OpenHelpForTag(Control) = False AndAlso InvokeHostWithFlag(Control.Id, False) = True Then
            OpenWebPage(StringTable.Lookup(401769645))
        End If
    End Sub

    Sub Button_LingganHome(Control As IRibbonControl)
        If ShuoMingShu.OpenHelpForTag(Control) = False AndAlso InvokeHostWithFlag(Control.Id, False) = True Then
            OpenWebPage(StringTable.Lookup(401769520))
        End If
    End Sub
    ''' <summary>
    ''' The address is the control's Tag, which comes from the button's tag attribute in the ribbon
    ''' XML.
    ''' </summary>
    Sub Button_nav(Control As IRibbonControl)
        If ShuoMingShu.OpenHelpForTag(Control) = False Then
            OpenWebPage(Control.Tag)
        End If
    End Sub

    Sub Button_user(Control As IRibbonControl)
        If ShuoMingShu.OpenHelpForTag(Control) = False Then
            OpenWebPage(StringTable.Lookup(401769945))
        End If
    End Sub

    ''' <summary>
    ''' Invalidate runs after the modal dialog closes, so the ribbon asks its getters again, images
    ''' included.
    ''' </summary>
    Sub Button_setting(Control As IRibbonControl)
        If ShuoMingShu.OpenHelpForTag(Control) = False Then
            Dim dlg As New BKIconFonts
            dlg.ShowDialog()
            RibbonUi.Invalidate()
        End If
    End Sub

    Sub Button_Activation(Control As IRibbonControl)
        If ShuoMingShu.OpenHelpForTag(Control) = False Then
            Dim frm As New ActivationForm
            frm.Show()
        End If
    End Sub
End Class
