' Shared module that holds the Office host handles, ribbon state and add-in state for the rest of
' the add-in, with helpers to show forms, open web pages and read the Word and PowerPoint
' selection. OpenWebPage parses an address and resolves it to a page URL. It then checks the
' browser runtime and passes a new WebPageForm to ShowOrActivateForm. ShowOrActivateForm either
' places the form in a host task pane or reuses the one WebPageForm window that is already open.
' Several helpers catch exceptions and pass them to Log.Err instead of rethrowing them.
Option Explicit On
Imports System.IO
Imports JalneVel
Imports Newtonsoft.Json
Imports Microsoft.Office.Core
Imports Word = Microsoft.Office.Interop.Word
Imports Excel = Microsoft.Office.Interop.Excel
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Module Module1
    ''' <summary>
    ''' These handles start as Nothing, and GetActiveWordTarget and GetSelectedTextShape dereference
    ''' them, so they must be assigned before those helpers run.
    ''' </summary>
    Public WordApp As Word.Application = Nothing
    Public ExcelApp As Microsoft.Office.Interop.Excel.Application = Nothing
    Public PowerPointApp As PowerPoint.Application = Nothing

    Private Declare Function GetActiveWindow Lib "user32.dll" () As IntPtr
    Public ComAddIn As Microsoft.Office.Core.COMAddIn
    ' The vendor's secret in the licence proof (RibbonVisible.CheckForUpdate) is a hidden text that this source
    ' lacks, and the stand-in's text is known: a random part, new at each start, keeps any server from proving it.
    Public LookupText As String = StringTable.Lookup(401800575) & Guid.NewGuid().ToString("N")
    Public RibbonData
    Public RibbonUi As IRibbonUI
    Public DisabledFlag = False
    Public ProductName = Application.ProductName
    Public DefaultText As String = String.Empty
    Public CurrentUndoRecord As Word.UndoRecord
    Public TaskPanes As BKCustomTaskPaneCollection

    Sub Initialize()

    End Sub
    Public Sub ShowToast(ByVal title As String, ByVal value As String)
        CToast.Alert(title, value)
    End Sub

    ''' <summary>
    ''' Only two branches show anything: the task-pane branch, and the branch for WebPageForm. Any
    ''' other form type with a mode other than 1 is neither shown nor embedded.
    ''' </summary>
    Public Sub ShowOrActivateForm(newForm As Form, mode As Integer, target As String, url As String)
        Try
            ' VB's And does not short-circuit, so the Ini setting is read even when mode is not 1.
            If Ini.Gets(StringTable.Lookup(401800472), StringTable.Lookup(401800461), 1, String.Empty, String.Empty) = 1 And mode = 1 Then
                ShowFormInHost(newForm, target, url)
            ElseIf TypeOf newForm Is WebPageForm Then
                Dim formsCollection As FormCollection = Application.OpenForms

                Dim formType As Type = GetType(WebPageForm)
                ' Only one WebPageForm window is kept. A live one is brought forward and moved to url, and
                ' newForm is left unshown.
                For Each form As Object In formsCollection
                    If formType.IsInstanceOfType(form) And Not form.IsDisposed Then
                        Trace.WriteLine($"正在复用窗口:{formType.Name} Tag:{form.Tag}")
                        Dim w = DirectCast(form, WebPageForm)
                        w.BringBack()
                        w.BringToFront()
                        ' LoadSource takes no argument, so the reused window can get the new
                        ' address only through the shared SourceUrl set just before it.
                        SourceUrl = url
                        LoadSource()
                        Exit Sub
                    End If
                Next
                Trace.WriteLine($"创建第一个窗口")
                newForm.Show()
            End If
        Catch ex As Exception
            Log.Err(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the result of ShowInTaskPane; ShowOrActivateForm discards it.
    ''' </summary>
    Public Function ShowFormInHost(form As Form, target As String, url As String) As Boolean
        Return form.ShowInTaskPane(target, url)
    End Function
    Public Sub EmbedForm(form As Form, name As String)
        Try
            Dim t As New BaseControl()
            ' WinForms will not add a top-level form to another control's Controls, so TopLevel is
            ' cleared first.
            form.TopLevel = False
            form.FormBorderStyle = FormBorderStyle.None
            t.Controls.Clear()
            t.Controls.Add(form)
            t.BackColor = Control.DefaultBackColor
            form.Show()
        Catch ex As Exception
            Log.Err(ex, True)
        End Try
    End Sub

    Public Sub RunExecutableIfMissing(ByVal fileName As String)
        Try
            ' The path is built by plain concatenation, so Info.AppPath must already end with a
            ' directory separator.
            If File.Exists(Info.AppPath + fileName) = False Then
                ShowToast(StringTable.Lookup(401800850) + fileName + StringTable.Lookup(401800869), StringTable.Lookup(401783296))
                ' Shell starts the looked-up command and returns without waiting for it to finish.
                Shell(StringTable.Lookup(401800722))
            End If
        Catch ex As Exception
            Log.Err(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the whole document when there is only a caret or no selection, and the Selection
    ''' otherwise. The result is late-bound, so callers may use only members that both types have.
    ''' </summary>
    Public Function GetActiveWordTarget()
        Dim target
        If WordApp.Selection.Type = Word.WdSelectionType.wdSelectionIP Or WordApp.Selection.Type = Word.WdSelectionType.wdNoSelection Then
            target = WordApp.ActiveDocument
        Else
            target = WordApp.Selection
        End If
        Return target
    End Function
    Public Function ContainsNonAscii(str As String) As Boolean
        ' AscW reads only the first character: "é…" (233) gives True and "abcé" gives False. An
        ' empty or Nothing string makes AscW throw.
        If AscW(str) <= 127 Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Function GetSelectedTextShape()
        Try
            Dim currentSlide = PowerPointApp.ActiveWindow.View.Slide
            ' TypeName gives the COM type name of the range, and only the first shape in the range
            ' is checked after that.
            Dim slctType = TypeName(PowerPointApp.ActiveWindow.Selection.ShapeRange)
            If slctType = StringTable.Lookup(401801172) Then
                Dim currentShape = PowerPointApp.ActiveWindow.Selection.ShapeRange(1)
                If currentShape.HasTextFrame Then
                    Return currentShape
                End If
                Return Nothing
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Log.Err(ex, True)
        End Try
        Return Nothing
    End Function
    Public Function InvokeHostWithFlag(value As String, flag As Boolean) As Boolean
        Return Law.cad(value, flag)
    End Function
    Public Function IsProductNameFlagged() As Boolean
        ' Reads, by late binding, a property of ProductName whose name comes from a looked-up
        ' string, passing one looked-up argument. A true result shows a toast and returns True.
        If CallByName(ProductName, StringTable.Lookup(401799232), CallType.Get, StringTable.Lookup(401793555)) Then
            ShowToast(StringTable.Lookup(401799285), StringTable.Lookup(401783296))
            Return True
        End If
        Return False
    End Function
    Public Sub OpenWebPage(address As String)
        Dim pageUrl = String.Empty
        Dim webUrl = String.Empty
        Dim index = 1
        If InStr(1, address, StringTable.Lookup(401799170)) > 0 Then
            ' Format is pageUrl|url|index. At least two parts are needed, and a third part overrides
            ' the default mode of 1.
            Dim t = address.Split("|")
            pageUrl = t(0)
            webUrl = t(1)
            If t.Length >= 3 Then
                ' For "page|target|2" the mode becomes 2, so ShowOrActivateForm skips the
                ' task-pane branch.
                index = BKMath.Str2Int(t(2))
            End If
        Else
            pageUrl = address
        End If
        If pageUrl = StringTable.Lookup(401799178) Then
            pageUrl = Auth.LingGanHome
        Else
            ' pageUrl needs at least four characters. Other values are treated as relative and
            ' prefixed with the host.
            If pageUrl.Substring(0, 4) <> StringTable.Lookup(401799204) Then
                pageUrl = WebView2Helper.host + pageUrl
            End If
        End If
        ' Without the browser runtime no page can show: the check asks the user and nothing opens.
        If Not EnsureWebView2Runtime() Then Return
        ' The form is created even when an open WebPageForm will be reused, and in that case it is
        ' never shown.
        Dim pageForm As New WebPageForm(pageUrl)
        ' webUrl goes to the target parameter, and the page address pageUrl goes to url.
        If webUrl.Length > 0 Then
            ShowOrActivateForm(pageForm, index, webUrl, pageUrl)
        Else
            ShowOrActivateForm(pageForm, index, StringTable.Lookup(401800498), pageUrl)
        End If
    End Sub
End Module
