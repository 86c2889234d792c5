' Lets the user pick a template presentation, previews its slides as thumbnails, and fills the
' shapes of one template slide with images exported from the active presentation. On load the form
' puts the selected slide numbers of the active window into Input1, reads the saved template path
' from an ini file, and builds the preview on a background task. PPTPreview exports each template
' slide to a temporary PNG, loads it into ImageList1 and adds a ListView item, with every control
' update going through Invoke. SelectedIndex is set by the preview and by ListView selection, and
' a value of -1 makes Button2 refuse to run. ListType is switched by the radio buttons and decides
' which source slides Button2 exports.
Imports Microsoft.Office.Interop.PowerPoint
Imports System.IO
Imports System.Runtime.InteropServices
Imports JalneVel

Public Class Prototype
    Public Shared PrototypeWindow As Prototype
    Dim PPTPath$
    ''' <summary>
    ''' Zero-based position in ListView1. Button2 adds 1 because PowerPoint slide collections are
    ''' 1-based.
    ''' </summary>
    Dim SelectedIndex% = 0
    Dim PPTFile As Presentation
    Dim ExportFiles As New List(Of String)
    Dim TempExportDir$
    Dim PrototypeList As New List(Of Integer)
    ''' <summary>
    ''' A value of 0 exports only the slide numbers typed in Input1. A value of 1 exports every
    ''' slide of the active presentation.
    ''' </summary>
    Dim ListType% = 0
    ''' <summary>
    ''' Set to True on load and False on closing.
    ''' </summary>
    Public Shared PrototypeShow As Boolean = False

    Private Sub Prototype_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        PrototypeShow = True
        Dim sel As Selection = PowerPointApp.ActiveWindow.Selection
        Try
            ' Only a slide selection is read. With shapes or text selected, Input1 keeps its
            ' designer value.
            If sel.Type = PpSelectionType.ppSelectionSlides Then  '选中幻灯片才处理
                For Each el As Slide In sel.SlideRange
                    PrototypeList.Add(el.SlideIndex)
                Next
                ' For example, selecting slides 2, 3 and 5 gives "2,3,5", which Button2 later
                ' splits on commas.
                Input1.Text = String.Join($",", PrototypeList)
            End If
        Finally
            ' Released in Finally so the COM reference is dropped even if reading SlideRange
            ' throws.
            If Marshal.IsComObject(sel) Then Marshal.ReleaseComObject(sel)
        End Try
        PPTPath = Ini.Gets("PowerPoint", "PPTPath", Info.AppPath & "\Prototype.ini", "", "")
        Input2.Text = PPTPath
        ' Runs off the UI thread, which is why PPTPreview wraps every control access in Invoke.
        Task.Run(Sub() PPTPreview())
        sel = Nothing
    End Sub

    ''' <summary>
    ''' An empty override skips the base implementation, so Paint handlers attached to the form are
    ''' not raised.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
    End Sub

    Protected Overrides Sub WndProc(ByRef m As Message)
        MyBase.WndProc(m)
        If m.Msg = &H84 Then ' WM_NCHITTEST
            ' Answering WM_NCHITTEST with HTCAPTION makes the client area behave like a title bar,
            ' so the form can be dragged from anywhere.
            m.Result = 2
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim openFileDialog As New OpenFileDialog()
        openFileDialog.Title = "请选择PPT模板文件"
        openFileDialog.Filter = "PPT(*.pptx;*.ppt)|*.pptx;*.ppt"
        openFileDialog.InitialDirectory = Info.AppPath ' 设置初始目录

        If openFileDialog.ShowDialog() = DialogResult.OK Then
            PPTPath = openFileDialog.FileName
            Input2.Text = PPTPath
            ' Stored under the same section and key that Prototype_Load reads, so the template is
            ' remembered next time.
            Ini.Sets("PowerPoint", "PPTPath", PPTPath, String.Empty, True)
            PPTPreview()
        End If
    End Sub

    ''' <summary>
    ''' Detaches the image list before disposing it, then leaves a fresh one that PPTPreview
    ''' attaches again.
    ''' </summary>
    Private Sub ClearListView()
        ListView1.Items.Clear()
        ListView1.LargeImageList = Nothing
        ListView1.SmallImageList = Nothing
        ImageList1.Images.Clear()
        ImageList1.Dispose()
        ImageList1 = New ImageList
    End Sub

    Private Sub PPTPreview()
        Invoke(Sub() ClearListView())
        If Not File.Exists(PPTPath) Then
            ' A value of -1 blocks Button2 until a valid template is chosen.
            SelectedIndex = -1
            Exit Sub
        End If
        ' The arguments open the file read-only, with a title, and without a window, so the user
        ' never sees the template.
        PPTFile = PowerPointApp.Presentations.Open(PPTPath, Microsoft.Office.Core.MsoTriState.msoCTrue, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoFalse)
        If PPTFile.Slides.Count > 0 Then
            TempExportDir = BKFile.CreateTempDir
            Invoke(Sub()
                       ImageList1.ImageSize = New Size(256, 144)
                       ListView1.View = System.Windows.Forms.View.LargeIcon
                       ListView1.LargeImageList = ImageList1
                   End Sub)
            For Each op As Slide In PPTFile.Slides
                Dim currentDate As DateTime = DateTime.UtcNow
                Dim dateString = currentDate.ToString("yyyyMMddHHmmss")
                ' The name is unique only to the second. Each file is read and deleted before the
                ' next slide is exported, so a repeated name does not collide.
                Dim newFilePath As String = TempExportDir & "\p-" & dateString & ".png"
                op.Export(newFilePath, "png", 0, 0)
                ' Copying into memory lets the FileStream close before the file is deleted below.
                Using imgstream = New MemoryStream()
                    Using ImageStream = New FileStream(newFilePath, FileMode.Open, FileAccess.Read)
                        ImageStream.CopyTo(imgstream)
                    End Using
                    imgstream.Position = 0
                    Invoke(Sub()
                               ' The image key and the item's image key match. For example, slide
                               ' 3 gives key "p3" and caption "页3".
                               ImageList1.Images.Add("p" & op.SlideNumber, Image.FromStream(imgstream))
                               ListView1.Items.Add(New ListViewItem("页" & op.SlideNumber, "p" & op.SlideNumber))
                           End Sub)
                End Using
                File.Delete(newFilePath)
            Next
            ' Defaults the template to the first slide, so Button2 works without an explicit
            ' click.
            Invoke(Sub()
                       ListView1.Items(0).Checked = True
                       ListView1.Items(0).Selected = True
                       SelectedIndex = 0
                   End Sub)
        Else
            SelectedIndex = -1
            ShowToast("该文件为空！", "提示")
            PPTFile.Close()
            Exit Sub
        End If
        PPTFile.Close()
        PPTFile = Nothing
    End Sub

    ''' <summary>
    ''' Exports the source slides to PNGs, copies the chosen template slide to the end of the active
    ''' presentation, then fills the copied slide's shapes with those images, advancing the progress
    ''' bar in stages.
    ''' </summary>
    Private Async Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim objPresentation As Presentation = PowerPointApp.ActivePresentation
        Dim TempDir As String = BKFile.CreateTempDir()
        Dim ImageFiles As New List(Of String)
        If SelectedIndex = -1 Then
            ShowToast("请先选择PPT模板文件！", "提示")
            Exit Sub
        End If
        NewFormFunctions.SetProgressValue(Progress1, 0)
        Dim ImageIndex As Integer = 0

        If ListType = 0 Then
            '批量生成PNG文件
            Dim imagepath$ = Input1.Text.Trim
            If imagepath = String.Empty Then
                ShowToast("请先填写页面地址！", "提示")
                Exit Sub
            End If
            ' A full-width comma is normalised, so "1，3" parses the same as "1,3".
            imagepath = imagepath.Replace("，"c, ","c)
            For Each va As String In imagepath.Split(","c)
                Dim num% = BKMath.Str2Int(va)
                ' Out-of-range numbers are skipped but still advance the progress. For example,
                ' "2,9,4" with 5 slides exports d2 and d4 only.
                If num > 0 And num <= objPresentation.Slides.Count Then
                    Dim newFilePath As String = TempDir & $"\d{num}.png"
                    objPresentation.Slides(num).Export(newFilePath, "png", 0, 0)
                    ImageFiles.Add(newFilePath)
                End If
                ImageIndex += 1
                ' Export progress is capped at 0.9. The remaining steps report 0.95, 0.98 and 1.
                Await Task.Run(Sub() NewFormFunctions.SetProgressValue(Progress1, ImageIndex / imagepath.Split(","c).Length * 0.9))
            Next
        Else
            '一份文件填满所有页面
            Dim SlideCount% = BKMath.Str2Int(objPresentation.Slides.Range.Count)
            ' The slides are 1-based, so this covers slides 1..SlideCount.
            For v As Integer = 1 To SlideCount
                Dim newFilePath As String = TempDir & $"\d{v}.png"
                objPresentation.Slides(v).Export(newFilePath, "png", 0, 0)
                ImageFiles.Add(newFilePath)
                ImageIndex += 1
                Await Task.Run(Sub() NewFormFunctions.SetProgressValue(Progress1, ImageIndex / SlideCount * 0.9))
            Next
        End If
        If ImageFiles.Count < 1 Then
            ShowToast("获取图片失败！", "提示")
            Exit Sub
        End If
        ' Shapes inside groups are flattened into single names, so a group's members are filled
        ' one by one.
        Dim index_t% = 0, shapeNames = New List(Of String)
        PPTFile = PowerPointApp.Presentations.Open(PPTPath, Microsoft.Office.Core.MsoTriState.msoCTrue, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoFalse)
        Dim op As Slide = PPTFile.Slides(SelectedIndex + 1)
        For Each ol As Shape In op.Shapes
            If ol.Type = Microsoft.Office.Core.MsoShapeType.msoGroup Then
                For Each sl As Shape In ol.GroupItems
                    index_t += 1
                    shapeNames.Add(sl.Name)
                Next
            Else
                index_t += 1
                shapeNames.Add(ol.Name)
            End If
        Next
        Await Task.Run(Sub() NewFormFunctions.SetProgressValue(Progress1, 0.95))
        Dim NewPage As Slide
        Try
            ' Paste appends at the end, which is why the last slide is taken as the new page.
            op.Copy()
            objPresentation.Slides.Paste
            NewPage = objPresentation.Slides(objPresentation.Slides.Count)
        Catch ex As Exception
            Log.Err(ex, False)
            ShowToast("插入页面失败！", "提示")
            PPTFile.Close()
            Exit Sub
        End Try
        NewPage.Design = op.Design
        ' The template can be closed here because shapeNames already holds everything needed from
        ' it.
        PPTFile.Close()
        Try
            ' Navigation failures are ignored. The Finally block still selects the new page.
            PowerPointApp.ActiveWindow.View.GotoSlide(NewPage.SlideIndex)
        Catch
        Finally
            NewPage.Select()
        End Try
        Await Task.Run(Sub() NewFormFunctions.SetProgressValue(Progress1, 0.98))
        Dim index As Integer = 0
        For Each item As String In shapeNames
            Dim t = index
            ' For a name like "Picture 3", the number picks the image: t = 3 - 1 = 2, which with 2
            ' images wraps to image 0. Other names use the running index, and "Picture 0" is
            ' skipped.
            If Strings.Left(item, 7) = "Picture" Then
                t = BKMath.Str2Int(item.Replace("Picture ", String.Empty)) - 1
                If t < 0 Then
                    Continue For
                End If
            End If
            ' Mod wraps the index, so images repeat when there are fewer images than shapes.
            NewPage.Shapes(item).Fill.UserPicture(ImageFiles.Item(t Mod ImageFiles.Count))
            index += 1
        Next

        Await Task.Run(Sub() NewFormFunctions.SetProgressValue(Progress1, 1))
        ' The exported PNGs are only needed for UserPicture, so they are removed once every shape
        ' is filled.
        For Each sTemp In ImageFiles
            If File.Exists(sTemp) Then
                File.Delete(sTemp)
                Console.WriteLine($"Deleted image: {sTemp}")
            End If
        Next
        ImageFiles = Nothing
        shapeNames = Nothing
        objPresentation = Nothing
        PPTFile = Nothing
        NewPage = Nothing
        op = Nothing
    End Sub

    ''' <summary>
    ''' Undoes the shared state set up on load.
    ''' </summary>
    Private Sub Prototype_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ClearListView()
        PrototypeShow = False
        PrototypeWindow = Nothing
    End Sub

    Private Sub Radio1_CheckedChanged(sender As Object, e As AntdUI.BoolEventArgs) Handles Radio1.CheckedChanged
        ' BoolEventArgs fires for unchecking too, so only the newly checked radio changes
        ' ListType.
        If e.Value = True Then
            Input1.Enabled = True
            ListType = 0
        End If
    End Sub

    Private Sub Radio2_CheckedChanged(sender As Object, e As AntdUI.BoolEventArgs) Handles Radio2.CheckedChanged
        If e.Value = True Then
            Input1.Enabled = False
            ListType = 1
        End If
    End Sub
    ''' <summary>
    ''' The event also fires on deselection. With nothing selected, SelectedIndex becomes -1 and
    ''' Button2 refuses to run.
    ''' </summary>
    Private Sub ListView1_ItemSelectionChanged(sender As Object, e As ListViewItemSelectionChangedEventArgs) Handles ListView1.ItemSelectionChanged
        If ListView1.SelectedIndices.Count > 0 Then
            SelectedIndex = ListView1.SelectedIndices(0)
        Else
            SelectedIndex = -1
        End If
    End Sub
End Class
