Imports System.IO
Imports JalneVel
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.PowerPoint

''' <summary>
''' Drives the running PowerPoint instance held in PowerPointApp for script callers: copying and
''' pasting through the selection and clipboard, typing text into the current slide, and placing
''' downloaded pictures or videos or a URL-carrying rectangle onto the slide shown in the active
''' window. The two media inserters share a flow: await DownloadFile, stop with a toast when no temp
''' file name comes back, add the shape, shrink it to the slide, center it, close the loading
''' indicator, then delete the cached file. ExecuteVBAText adds caller-supplied VBA as a standard
''' module, runs a named macro and then removes the module. Most failures are reported through
''' toasts or Log.Err instead of being rethrown.
''' </summary>
Public Class ScriptObjectPPT
    Inherits ScriptObject

    ''' <summary>
    ''' 复制选择的文字或图形
    ''' </summary>
    ''' <param name="type"></param>
    Public Sub CopySelect(Optional type As String = "")
        Dim selection As Selection = PowerPointApp.ActiveWindow.Selection
        Try
            ' A text selection copies just its text range, while a shape selection is handled
            ' shape by shape below.
            If selection.Type = PpSelectionType.ppSelectionText Then
                selection.TextRange.Copy()
            ElseIf selection.Type = PpSelectionType.ppSelectionShapes Then
                ' Each Copy replaces the clipboard contents, so with several shapes selected only
                ' the last picture or text copied remains; shapes of other types are skipped.
                For Each shape As Shape In selection.ShapeRange()
                    If (shape.Type = MsoShapeType.msoPicture) Then
                        shape.Copy()
                    ElseIf (shape.Type = MsoShapeType.msoTextBox) Or (shape.Type = MsoShapeType.msoAutoShape) Then
                        shape.TextFrame.TextRange.Copy()
                    End If
                Next
            Else
                ShowMessage("请选择文字或图形")
            End If
        Catch ex As System.Exception
            ShowMessage("复制图形文字失败," & ex.Message)
        End Try
    End Sub

    ''' <summary>
    '''  粘贴
    ''' </summary>
    Public Sub Pasate()
        ' Casting to Object makes CommandBars late-bound, and ExecuteMso runs PowerPoint's
        ' built-in Paste command on the active window.
        CObj(PowerPointApp).CommandBars.ExecuteMso("Paste")
    End Sub

    ''' <summary>
    ''' 在当前幻灯片中输入文字
    ''' </summary>
    ''' <param name="text"></param>
    Public Sub TypeText(text As String)
        '修正插入文字到空文字框无效的问题
        On Error Resume Next
        ' Under On Error Resume Next a failing statement is skipped and the next one runs, so no
        ' error reaches the caller.
        Dim slide As Slide = PowerPointApp.ActiveWindow.View.Slide
        Dim selection As Selection = PowerPointApp.ActiveWindow.Selection

        ' With nothing selected, a new 400 by 400 point textbox is placed at (100, 100), and
        ' AutoSize then fits the box to the text.
        If selection.Type = PpSelectionType.ppSelectionNone Then
            Dim shape As Shape = slide.Shapes.AddTextbox(MsoTextOrientation.msoTextOrientationHorizontal, 100, 100, 400, 400)
            shape.TextFrame.AutoSize = True
            shape.TextFrame.TextRange.Text = text
        Else
            ' Only the first selected shape is checked; a text selection still has a ShapeRange,
            ' which is the shape holding that text.
            If (selection.ShapeRange(1).Type <> MsoShapeType.msoAutoShape) And (selection.ShapeRange(1).Type <> MsoShapeType.msoPlaceholder) And (selection.ShapeRange(1).Type <> MsoShapeType.msoTextBox) Then
                ShowToast("无效的操作：无法在非文字输入框中添加图片以外的内容", "")
            Else
                ' Text goes in at the caret, or over the selected text; a selected shape gets it as its whole text.
                If selection.Type = PpSelectionType.ppSelectionText Then selection.TextRange.Text = text Else selection.ShapeRange(1).TextFrame.TextRange.Text = text
            End If
        End If
    End Sub

    ''' <summary>
    ''' 插入图片到当前幻灯片
    ''' </summary>
    ''' <param name="url"></param>
    ''' <param name="ref"></param>
    ''' <param name="cookie"></param>
    Public Async Sub InsertImage(url As String, ref As String, cookie As String)
        Try
            Dim down As ScriptObject.DownloadResult = Await DownloadFile(url, ref, cookie)
            Dim imageCacheFile As String
            ' An empty TempFileName signals a failed download, and this exit comes before the
            ' inner Try, so its Finally does not run.
            If down.TempFileName = String.Empty Then
                ShowToast("下载网络图片失败", "")
                Exit Sub
            End If
            imageCacheFile = down.TempFileName
            Dim imageCacheType = down.TempFileType
            Dim Slide As Slide = PowerPointApp.ActiveWindow.View.Slide
            Dim slideWidth As Single = PowerPointApp.ActivePresentation.PageSetup.SlideWidth
            Dim slideHeight As Single = PowerPointApp.ActivePresentation.PageSetup.SlideHeight
            Dim myImage As Microsoft.Office.Interop.PowerPoint.Shape

            Try


                '将webp转为png
                If imageCacheType = "webp" Or Right(down.TempFileName, 4) = "webp" Then
                    ' From here imageCacheFile names the converted PNG, and that is the path
                    ' deleted at the end.
                    imageCacheFile = JalneVel.BKFile.Webp2Png(imageCacheFile)
                End If
                myImage = Slide.Shapes.AddPicture(imageCacheFile, MsoTriState.msoFalse, MsoTriState.msoTrue, 100, 100, -2134, -2134)
                ' 调整图片大小以适应幻灯片，并保持宽高比
                If myImage.Width > slideWidth Then myImage.Width = slideWidth
                ' Width and height are each clamped to the slide on their own; for example, a
                ' 1200-wide picture on a 960 by 540 slide gets Width 960, and then Height is
                ' checked against 540.
                If myImage.Height > slideHeight Then myImage.Height = slideHeight
                '  设置图片位置在Slide中间
                myImage.Left = (slideWidth - myImage.Width) / 2
                ' Centering example: a 400 by 300 picture on a 960 by 540 slide gets Left
                ' (960-400)/2 = 280 and Top (540-300)/2 = 120.
                myImage.Top = (slideHeight - myImage.Height) / 2
                toast("插入图片成功啦")
            Catch ex As Exception
                Log.Err(ex, True)
                ShowToast("插入图片失败：" & imageCacheFile, "")
            Finally
                Loading.CloseLoading()
            End Try
            ' This runs after the inner Try, so the cache file is removed whether or not
            ' AddPicture succeeded.
            If File.Exists(imageCacheFile) Then File.Delete(imageCacheFile)

        Catch ex As Exception
            ' The outer handler catches exceptions from the download await and from the file
            ' deletion.
            Loading.CloseLoading()
            Log.Err(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' 插入视频到当前幻灯片
    ''' </summary>
    ''' <param name="url"></param>
    ''' <param name="ref"></param>
    ''' <param name="cookie"></param>
    Public Async Sub InsertVideo(url As String, ref As String, cookie As String)
        ' The await sits outside any Try, so an exception thrown by DownloadFile is not caught in
        ' this method.
        Dim down As ScriptObject.DownloadResult = Await DownloadFile(url, ref, cookie)
        Dim videoCacheFile As String
        If down.TempFileName = String.Empty Then
            ShowToast("下载网络视频失败：" & down.TempFileType, "")
            Exit Sub
        End If
        videoCacheFile = down.TempFileName
        Dim Slide As Slide = PowerPointApp.ActiveWindow.View.Slide
        Dim slideWidth As Single = PowerPointApp.ActivePresentation.PageSetup.SlideWidth
        Dim slideHeight As Single = PowerPointApp.ActivePresentation.PageSetup.SlideHeight
        Dim myVideo As Microsoft.Office.Interop.PowerPoint.Shape

        Try
            myVideo = Slide.Shapes.AddMediaObject2(videoCacheFile, MsoTriState.msoFalse, MsoTriState.msoTrue, 100, 100, -2134, -2134)
            ' 调整视频窗口大小以适应幻灯片，并保持宽高比
            If myVideo.Width > slideWidth Then myVideo.Width = slideWidth
            ' The same per-dimension clamp and centering arithmetic as in InsertImage is used
            ' here.
            If myVideo.Height > slideHeight Then myVideo.Height = slideHeight
            '  设置视频窗口位置在Slide中间
            myVideo.Left = (slideWidth - myVideo.Width) / 2
            myVideo.Top = (slideHeight - myVideo.Height) / 2
            toast("插入视频成功啦")
        Catch ex As Exception
            Log.Err(ex, True)
            ShowToast("插入视频失败：" & videoCacheFile, "")
        Finally
            Loading.CloseLoading()
        End Try

        If File.Exists(videoCacheFile) Then File.Delete(videoCacheFile)
    End Sub

    ''' <summary>
    ''' 执行VBA代码
    ''' </summary>
    ''' <param name="vbaText"></param>
    ''' <param name="excIndex"></param>
    Public Sub ExecuteVBAText(vbaText As String, excIndex As String)
        Try
            ' Removing any existing FlyoutMacros module keeps the Add and rename below from
            ' clashing, and it also clears a module left behind when an earlier Run failed.
            For Each m In PowerPointApp.VBE.ActiveVBProject.VBComponents
                If m.Name = "FlyoutMacros" Then PowerPointApp.VBE.ActiveVBProject.VBComponents.Remove(m)
            Next

            Dim projCom As Microsoft.Vbe.Interop.VBComponent = PowerPointApp.VBE.ActiveVBProject.VBComponents.Add(Microsoft.Vbe.Interop.vbext_ComponentType.vbext_ct_StdModule)
            projCom.Name = "FlyoutMacros"
            projCom.CodeModule.AddFromString(vbaText)
            ' excIndex is passed to Run as the macro name, so that macro must be reachable in the
            ' project, usually defined in vbaText.
            PowerPointApp.Run(excIndex)
            JalneVel.CToast.Success("代码执行成功啦")
            ' The module is removed only after a successful run, because an exception skips this
            ' line.
            PowerPointApp.VBE.ActiveVBProject.VBComponents.Remove(projCom)
        Catch ex As Exception
            Log.Err(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' 插入Web自动化浏览器
    ''' </summary>
    ''' <param name="url"></param>
    Public Sub InsertWebBrowser(width As Integer, height As Integer, url As String)
        Try
            '添加并设置Web控件
            Dim tempPath = JalneVel.BKFile.CreateTempDir() & "webBrowser.png"
            ' The placeholder picture is written only when the file is missing, so an existing
            ' file at that path is reused.
            If Not File.Exists(tempPath) Then
                Using bp = New Bitmap(ImageResources.Automation())
                    bp.Save(tempPath)
                End Using
            End If
            ' 创建初始Shape
            Dim slide As Slide = PowerPointApp.ActiveWindow.View.Slide
            ' The rectangle is placed at (100, 100) with the caller's width and height in points.
            Dim rect As Shape = slide.Shapes.AddShape(MsoAutoShapeType.msoShapeRectangle, 100, 100, width, height)
            ' 设置占位屏幕尺寸及外观
            rect.Name = ""
            rect.Fill.ForeColor.RGB = RGB(220, 220, 220)
            ' A font size of 1 keeps the URL text nearly invisible over the picture fill.
            rect.TextFrame.TextRange.Font.Size = 1
            rect.TextFrame.VerticalAnchor = MsoVerticalAnchor.msoAnchorTop
            rect.TextFrame.HorizontalAnchor = MsoHorizontalAnchor.msoAnchorNone
            rect.Fill.UserPicture(tempPath)
            rect.Line.Visible = MsoTriState.msoFalse
            ' The URL is stored as the rectangle's own text, so the shape carries it inside the
            ' presentation.
            rect.TextFrame.TextRange.Text = url

            JalneVel.CToast.Success("插入WebView成功啦")
        Catch ex As Exception
            Log.Err(ex, True)
        End Try
    End Sub

End Class
