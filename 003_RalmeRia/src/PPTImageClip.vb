' Splits the single picture selected on the active PowerPoint slide into a grid of equal tiles,
' puts each tile where that part of the picture was, and then deletes the original. The button
' handler checks the input and the selection, gets the picture's pixels through
' GetImageInByteArray, cuts each cell with ImageClip, inserts it as a new picture, and updates the
' progress bar. A flag keeps a second click from starting another run while one is in progress.
' The form can also be dragged from anywhere on its surface.
Imports System.IO
Imports System.Windows.Forms
Imports AntdUI
Imports JalneVel
Public Class PPTImageClip
    ' 独占锁
    Private LockFlag As Boolean = False
    Public Sub New()
        ' 此调用是设计器所必需的。
        InitializeComponent()
    End Sub
    Private Async Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' 判断独占锁
        If LockFlag Then Exit Sub
        ' 获取目标行数与列数
        Dim targetRows As Integer = BKMath.Str2Int(InputNumberH.Value)
        Dim targetCols As Integer = BKMath.Str2Int(InputNumberW.Value)
        ' 能否转换数字
        If targetCols < 1 Or targetRows < 1 Then
            ShowToast("请输入有效的数字。", "提示")
            Exit Sub
        End If
        ' 判断是否无需裁剪
        If targetCols = 1 And targetRows = 1 Then
            CToast.Success("按照此操作结果，即便是把一个图片留在原地不动也是满足条件的。")
            Exit Sub
        End If
        ' 给予独占锁
        LockFlag = NewFormFunctions.SetButtonState(Button1, NewFormFunctions.ButtonState.Working, "图片裁剪中")
        Try
            ' 获取当前幻灯片
            Dim slide As Microsoft.Office.Interop.PowerPoint.Slide = PowerPointApp.ActiveWindow.View.Slide
            ' Only a selection of exactly one shape is handled; anything else shows the two-step
            ' hint.
            If PowerPointApp.ActiveWindow.Selection.ShapeRange.Count = 1 Then
                ' 获取选中的形状
                Dim img As Microsoft.Office.Interop.PowerPoint.Shape = PowerPointApp.ActiveWindow.Selection.ShapeRange.Item(1)
                If img.Type = Microsoft.Office.Core.MsoShapeType.msoPicture Then
                    ' 获取原图尺寸
                    Dim originalWidth As Single = img.Width
                    Dim originalHeight As Single = img.Height
                    ' 获取原图位置
                    Dim OriginalLeft As Single = img.Left
                    Dim OriginalTop As Single = img.Top
                    ' The picture is exported through PowerPoint to get its pixels; a failed
                    ' export gives Nothing here.
                    Dim imageBytes As Byte() = Me.GetImageInByteArray(img)
                    ' 判空
                    If imageBytes Is Nothing Then
                        ShowToast("无法成功处理张图片，请检查是否是以下原因之一：图片来源于随机数生成、是被成组的图片。", "提示")
                        Exit Sub
                    End If
                    ' 读取目标图片
                    Dim originalImage As Image
                    If imageBytes IsNot Nothing AndAlso imageBytes.Length > 0 Then
                        ' A copy, as an image read from a stream needs the stream open for its whole life.
                        Using Ms As New MemoryStream(imageBytes, 0, imageBytes.Length, True, True), streamImage As Image = Image.FromStream(Ms, True, True)
                            originalImage = New Bitmap(streamImage)
                        End Using
                    Else
                        ShowToast("无法成功处理张图片，请检查是否是以下原因之一：图片来源于随机数生成、是被成组的图片。", "提示")
                        Exit Sub
                    End If
                    ' 计算拆分单元尺寸
                    Dim singleW As Single = originalWidth / targetCols
                    Dim singleH As Single = originalHeight / targetRows
                    ' 拆分原图并生成新的图片
                    Dim processIndex As Integer = 1
                    For i As Integer = 0 To targetRows - 1
                        For j As Integer = 0 To targetCols - 1
                            ' 裁剪图片
                            Dim tile As Image = Me.ImageClip(originalImage, New Rectangle(j * (originalImage.Width / targetCols), i * (originalImage.Height / targetRows), originalImage.Width / targetCols, originalImage.Height / targetRows))
                            ' 保存为临时文件
                            Dim tilePath As String = Path.GetTempFileName()
                            ' GetTempFileName creates an empty file, and Save replaces its content
                            ' with the PNG.
                            tile.Save(tilePath, System.Drawing.Imaging.ImageFormat.Png)
                            ' 创建新的 Shape 并插入图片
                            slide.Shapes.AddPicture(tilePath, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoCTrue, OriginalLeft + (j * singleW), OriginalTop + (i * singleH), singleW, singleH)
                            ' The slide keeps its own copy of the picture, so the tile and its file can go.
                            tile.Dispose()
                            File.Delete(tilePath)
                            ' 更新进度条
                            Await Task.Run(Sub()
                                               NewFormFunctions.SetProgressValue(Progress1, (processIndex / (targetCols * targetRows)))
                                               processIndex += 1
                                           End Sub)
                        Next
                    Next
                    originalImage.Dispose()
                    ' 删除已有的图片
                    img.Delete()
                Else
                    ShowToast("两个步骤：1.点选要等分拆分的图片。2.让PowerPoint窗口获得焦点。", "提示")
                End If
            Else
                ShowToast("两个步骤：1.点选要等分拆分的图片。2.让PowerPoint窗口获得焦点。", "提示")
            End If
        Catch ex As Exception
            Log.Err(ex, True)
        Finally
            ' 收回独占锁
            LockFlag = NewFormFunctions.SetButtonState(Button1, NewFormFunctions.ButtonState.EndWork, "开始执行")
        End Try
    End Sub

    ''' <summary>
    ''' 获取深拷贝后的图片的bytes
    ''' </summary>
    ''' <param name="originalImg"></param>
    ''' <returns></returns>
    Private Function GetImageInByteArray(originalImg As Microsoft.Office.Interop.PowerPoint.Shape) As Byte()
        ' Any failure while exporting, reading or deleting returns Nothing, which the caller
        ' reports with a hint.
        Try
            ' 使用不冲突的临时文件名称
            Dim tempMediaDistPath As String = BKFile.CreateSystemTempFile("Img.png", "")
            ' 导出图片到临时路径
            originalImg.Export(tempMediaDistPath, Microsoft.Office.Interop.PowerPoint.PpShapeFormat.ppShapeFormatPNG, 0, 0, Microsoft.Office.Interop.PowerPoint.PpExportMode.ppRelativeToSlide)
            ' 读取临时文件中的字节
            Dim tempBytes As Byte() = IO.File.ReadAllBytes(tempMediaDistPath)
            ' 删除临时文件
            IO.File.Delete(tempMediaDistPath)
            ' 返回字节数组
            Return tempBytes
        Catch
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' 执行裁剪
    ''' </summary>
    ''' <param name="originalImage"></param>
    ''' <param name="rect"></param>
    ''' <returns></returns>
    Private Function ImageClip(originalImage As Image, rect As Rectangle) As Image
        ' The new bitmap is the size of the cell, so the copy below draws at 1:1 scale.
        Dim bmpTemp As New Bitmap(rect.Width, rect.Height)
        ' Each call copies the whole source image into bp before drawing one cell from it.
        Using bp As New Bitmap(originalImage), g As Graphics = Graphics.FromImage(bmpTemp)
            g.DrawImage(bp, New Rectangle(0, 0, bmpTemp.Width, bmpTemp.Height), rect, GraphicsUnit.Pixel)
        End Using
        Return bmpTemp
    End Function

    Private Sub PPTImageClip_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub

    ''' <summary>
    ''' After default processing, a hit-test message (0x84) is answered with the caption code 2, so
    ''' dragging anywhere on the form moves the window.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        MyBase.WndProc(m)
        If m.Msg = &H84 Then
            m.Result = 2
        End If
    End Sub

End Class
