' Builds a form that uploads a document to a web endpoint as one multipart POST, together with a
' title, a source, free text and an optional cover image. The attachment comes either from a file
' dialog or from a copy of the document open in the host office application. The cover comes
' either from an image file or from a page of that open document rendered to a temporary PNG. The
' fields fsiFile and isListedDocument are set while picking files, and at submit time they decide
' whether a cover is required and whether it is sent. Submit validates the inputs, locks the
' controls, posts with cookies restored from the settings file, shows the result and then unlocks
' the controls.
Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Text
Imports System.Text.RegularExpressions
Imports Newtonsoft.Json.Linq

Public Class UploadDoc
    ' 私有变量
    Private fsiFile As String = String.Empty
    ''' <summary>
    ''' These three are copied from the inputs at submit time and become the Title,
    ''' Keyword-as-Content and Source form parts.
    ''' </summary>
    Private fpTitle As String = String.Empty
    Private fpKeyword As String = String.Empty
    Private fpInfoSource As String = String.Empty
    ''' <summary>
    ''' Path of the attachment, taken from FilePathInput at submit.
    ''' </summary>
    Private attachment As String = String.Empty
    Private isListedDocument As Boolean = False
    ''' <summary>
    ''' Lowercase and without a dot, because selectFile normalises the extension the same way before
    ''' the lookup.
    ''' </summary>
    Private documentExtensions() As String = {"ppt", "pptx", "pot", "doc", "docx", "dps", "wps"}
    ''' <summary>
    ''' Bound to OptionCheckbox and sent as the Ism part in the form "True" or "False".
    ''' </summary>
    Private isSM As Boolean = False

    Public Sub New()
        ' 此调用是设计器所必需的。
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' 选择封面图片 单击事件
    ''' </summary>
    Private Sub SelectCover() Handles PreviewBox.Click
        Dim openFileDialog1 As New OpenFileDialog With {
            .Filter = "图片 (*.jpg,*.jpeg,*.png,*.bmp)|*.jpg;*.jpeg;*.png;*.bmp",
            .Multiselect = False,
            .Title = "请选择封面图片"
        }
        If openFileDialog1.ShowDialog() = DialogResult.OK Then
            ' The path is stored before the load is tried, so a file that fails to decode stays as
            ' the cover path even though the preview is unchanged.
            fsiFile = openFileDialog1.FileName
            Try
                ' The bitmap is built from a stream rather than from the path, and the Using
                ' closes that stream once the bitmap has been made.
                Using fs As New FileStream(fsiFile, FileMode.Open, FileAccess.Read)
                    PreviewBox.Image = New Bitmap(fs)
                End Using
            Catch ex As Exception
                ShowToast("加载封面图片失败：" & ex.Message, "提示")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' 获取文件
    ''' </summary>
    Private Sub selectFile()
        Dim openFileDialog1 As New OpenFileDialog With {
            .Filter = "文件 (*.ppt,*.pptx,*.pot,*.doc,*.docx,*.wps)|*.ppt;*.pptx;*.pot;*.doc;*.docx;*.wps",
            .Multiselect = False,
            .Title = "请选择附件上传文档(格式支持 ppt,pptx,pot,doc,docx,wps)"
        }
        If openFileDialog1.ShowDialog() = DialogResult.OK Then
            ' The flag is reset for every pick, so an unlisted file cannot inherit a True value
            ' from an earlier choice.
            isListedDocument = False
            Dim filename = openFileDialog1.FileName
            '获取文件信息
            FilePathInput.Text = filename
            If fsiFile = String.Empty Then
                PreviewBox.Image = Nothing
            End If
            '文件扩展名
            Dim extName = Path.GetExtension(filename).ToLower().Replace(".", String.Empty)
            If (Array.IndexOf(documentExtensions, extName) <> -1) Then
                '文件类型允许
                isListedDocument = True
                ' Choosing a listed document drops any cover picked earlier, so no File part is
                ' sent for it.
                fsiFile = String.Empty
                If extName <> "wps" Then
                    Try
                        Using fs As New FileStream(filename, FileMode.Open, FileAccess.Read)
                            PreviewBox.Image = New Bitmap(fs)
                        End Using
                    Catch ex As Exception
                        ' A document that is no picture shows no preview, as it has no cover.
                        PreviewBox.Image = Nothing
                    End Try
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' 选择附件 双击事件
    ''' </summary>
    Private Sub FilePathInput_DoubleClick(sender As Object, e As EventArgs) Handles FilePathInput.DoubleClick
        selectFile()
    End Sub

    ''' <summary>
    ''' 上传文件
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Async Sub SubmitButton_Click(sender As Object, e As EventArgs) Handles SubmitButton.Click
        If TitleInput.Text = String.Empty Then
            ShowToast("请先输入标题", "提示")
            Exit Sub
        Else
            fpTitle = TitleInput.Text
        End If
        If PathInput.Text = String.Empty Then
            ShowToast("请先输入信息出处", "提示")
            Exit Sub
        Else
            fpInfoSource = PathInput.Text
        End If
        ' isListedDocument is set only by selectFile when the attachment's extension is in documentExtensions;
        ' any other attachment needs a cover image.
        If isListedDocument = False And fsiFile = String.Empty Then
            ShowToast("请先选择封面图片", "提示")
            Exit Sub
        End If
        If FilePathInput.Text = String.Empty Then
            ShowToast("请选择附件上传文档 支持 ppt,pptx,pot,doc,docx,wps", "提示")
            Exit Sub
        Else
            attachment = FilePathInput.Text
            fpKeyword = DescriptionInput.Text
        End If
        ' The size is read from disk, so a path typed or copied into FilePathInput that does not
        ' exist throws here, before the controls are locked.
        Dim fi As New FileInfo(attachment)
        ' The "/" operator gives a floating result, so the limit is 5 × 1048576 = 5242880 bytes; a
        ' file of 5242881 bytes is rejected and one of exactly 5242880 bytes passes.
        If fi.Length / (1024 * 1024) > 5 Then
            ShowToast("您选择的文件过大，文件大小不能超过5MB！", "提示")
            Exit Sub
        End If
        '前端处理
        btnNoEnable()
        Dim cookieContainer As New CookieContainer()
        Dim handler As New HttpClientHandler()
        handler.CookieContainer = cookieContainer
        ' The stored cookie string is Base64 text and is decoded to text with Encoding.Default.
        Dim strCookie = Encoding.Default.GetString(Convert.FromBase64String(JalneVel.Ini.Gets("bk", "cookie", String.Empty, String.Empty, String.Empty)))
        ' 解析并添加cookies到集合
        Dim cookies = strCookie.Split(";"c)
        For Each cookie In cookies
            ' Example: "sid=abc; lang=zh" yields "sid"/"abc" and "lang"/"zh"; a piece such as
            ' "t=a=b" splits into three parts and is skipped.
            Dim parts = cookie.Trim().Split("="c)
            If parts.Length = 2 Then
                ' Every cookie is registered for the one fixed address, so the handler attaches
                ' them only to requests that match it.
                cookieContainer.Add(New Uri("https://api.example/"), New Cookie(parts(0).Trim(), parts(1).Trim()))
            End If
        Next
        Using httpClient As New HttpClient(handler)
            Using content As New MultipartFormDataContent()
                ' 兼容本地文件
                content.Add(New StringContent(fpTitle), "Title")
                content.Add(New StringContent(fpKeyword), "Content")
                content.Add(New StringContent(fpInfoSource), "Source")
                ' CStr on a Boolean gives "True" or "False", which is the text the server
                ' receives.
                content.Add(New StringContent(CStr(isSM)), "Ism")
                ' With a listed document picked through selectFile, no File part is sent; fsiFile
                ' was cleared there and isListedDocument is True.
                If Not String.IsNullOrEmpty(fsiFile) And Not isListedDocument Then
                    ' 创建一个FileStream来读取文件
                    Dim fileStream = New FileStream(fsiFile, FileMode.Open, FileAccess.Read)
                    ' 创建一个StreamContent来包装FileStream
                    Dim fileContent = New StreamContent(fileStream)
                    content.Add(fileContent, "File", Path.GetFileName(fsiFile))
                Else
                    If isListedDocument = False Then
                        ShowToast("请先选择封面图片", "提示")
                        Exit Sub
                    End If
                End If
                ' 附件
                If Not String.IsNullOrEmpty(attachment) Then
                    Dim attachmentFileStream = New FileStream(attachment, FileMode.Open, FileAccess.Read)
                    Dim attachmentFileContent = New StreamContent(attachmentFileStream)
                    content.Add(New StringContent(Path.GetFileName(attachment)), "AttachmentName")
                    content.Add(attachmentFileContent, "Attachment", Path.GetFileName(attachment))
                End If
                ' 发起请求并获取响应
                Try
                    ' The endpoint is read from the API_SERVER/UPLOAD setting, and the literal is
                    ' used when that setting is absent.
                    Dim response = Await httpClient.PostAsync(JalneVel.Ini.Gets("API_SERVER", "UPLOAD", "https://api.example/upload/thumb?appLocal=office", String.Empty, String.Empty), content)
                    Dim responseBody = Await response.Content.ReadAsStringAsync
                    Dim jStrobj = JObject.Parse(responseBody)
                    ' The reply must be JSON with code and msg fields; a missing field or non-JSON
                    ' text throws and is logged by the Catch instead of being shown.
                    Dim json_int As Integer = CInt(jStrobj("code"))
                    Dim json_msg As String = jStrobj("msg").ToString()
                    ' Only code 1 counts as success and shows the server's own message; any other
                    ' code shows a generic failure text.
                    If json_int = 1 Then
                        ShowToast(json_msg, "提示")
                    Else
                        ShowToast("上传信息失败！", "提示")
                    End If
                Catch ex As Exception
                    JalneVel.Log.Err(ex, True)
                Finally
                    ' Finally unlocks the controls whether the request succeeded, failed or threw.
                    btnEnable()
                End Try
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' 禁用按钮
    ''' </summary>
    Private Sub btnNoEnable()
        ' Every input and the picture box are locked as well as the button, so the cover and
        ' attachment cannot change while the request runs.
        TitleInput.Enabled = False
        DescriptionInput.Enabled = False
        PathInput.Enabled = False
        FilePathInput.Enabled = False
        PreviewBox.Enabled = False
        SubmitButton.Enabled = False
        SubmitButton.Text = "上传中..."
    End Sub

    ''' <summary>
    ''' 启用按钮
    ''' </summary>
    Private Sub btnEnable()
        TitleInput.Enabled = True
        DescriptionInput.Enabled = True
        PathInput.Enabled = True
        FilePathInput.Enabled = True
        PreviewBox.Enabled = True
        SubmitButton.Enabled = True
        SubmitButton.Text = "上传"
    End Sub

    ''' <summary>
    ''' 选择当前表格指定页作为封面（暂不支持）
    ''' </summary>
    Private Sub EtExportCurrentFirst(ByVal page As Integer)
        ' The page argument is ignored; this only reports that a cover cannot be taken from a
        ' spreadsheet.
        ShowToast("导入失败，暂不支持从 WPS PPT 中导出封面", "提示")
    End Sub

    ''' <summary>
    ''' 选择当前PPT指定页作为封面
    ''' </summary>
    Private Sub PptExportCurrentFirst(ByVal page As Integer)
        ' Next(10000, 999999) returns 10000 to 999998, which gives the temporary PNG a random
        ' numeric name inside the temp folder.
        Dim randomNum As Integer = (New Random()).[Next](10000, 999999)
        Dim eduPath As String = JalneVel.BKFile.CreateTempDir() & randomNum & ".png"
        ' The page number is used as given to index Slides, so a number outside the deck throws
        ' and PageButton_Click reports it.
        PowerPointApp.ActivePresentation.Slides(page).Export(eduPath, "png", 0, 0)

        '更新素材路径
        fsiFile = eduPath
        Using fs As New FileStream(eduPath, FileMode.Open, FileAccess.Read)
            PreviewBox.Image = New Bitmap(fs)
        End Using
    End Sub

    ''' <summary>
    ''' 选择当前文档指定页作为封面
    ''' </summary>
    Private Sub PdfExportCurrentFirst(ByVal page As Integer)
        Dim randomNum As Integer = (New Random()).[Next](10000, 999999)
        Dim eduPath As String = JalneVel.BKFile.CreateTempDir() & randomNum & ".png"

        Dim height As Integer = 600
        Dim dpi As Integer = 72
        ' The page's metafile bits are converted to a byte array and decoded as an image, and that
        ' image is used only to tell landscape from portrait.
        Dim pageImage As Image = Image.FromStream(New MemoryStream(CType(CTypeDynamic(WordApp.ActiveDocument.ActiveWindow.ActivePane.Pages(page).EnhMetaFileBits, GetType(Byte())), Byte())))
        Dim width As Integer
        Dim height2 As Integer
        ' With height 600, the long side is CInt(600 × 1754 / 1240) = CInt(848.7) = 849, giving
        ' 849×600 for a wide page and 600×849 otherwise.
        If pageImage.Width > pageImage.Height Then
            width = CInt(height * 1754 / 1240)
            height2 = height
        Else
            width = height
            height2 = CInt(height * 1754 / 1240)
        End If

        Dim bm As New Bitmap(width, height2)
        bm.SetResolution(dpi, dpi)

        Using g As Graphics = Graphics.FromImage(bm)
            ' The bitmap is cleared to white first, so transparent areas of the metafile come out
            ' white in the PNG.
            g.Clear(System.Drawing.Color.White)
            ' The page is stretched to the fixed size, so its own aspect ratio is not kept.
            g.DrawImage(pageImage, 0, 0, width, height2)
        End Using
        bm.Save(eduPath, System.Drawing.Imaging.ImageFormat.Png)
        bm.Dispose()
        pageImage.Dispose()

        '更新素材路径
        fsiFile = eduPath
        Using fs As New FileStream(eduPath, FileMode.Open, FileAccess.Read)
            PreviewBox.Image = New Bitmap(fs)
        End Using
    End Sub

    ''' <summary>
    ''' 选择当前WPS作为文件
    ''' </summary>
    Private Sub WPSCurrentFile(sender As Object, e As EventArgs) Handles CopyButton.Click
        Dim randomNum As Integer = (New Random()).[Next](10000, 999999)
        Dim copyPath As String = String.Empty
        Dim fileName As String = String.Empty
        ' The host applications are checked in the order word processor, spreadsheet,
        ' presentation, and only the first one set is used.
        If WordApp IsNot Nothing Then
            ' An empty FullName means the document has never been saved to disk, so there is no
            ' file to copy.
            If WordApp.ActiveDocument.FullName = String.Empty Then
                ShowToast("请先在WPS中打开文档，再次尝试", "提示")
                Exit Sub
            Else
                fileName = WordApp.ActiveDocument.Name
                copyPath = JalneVel.BKFile.CreateTempDir() & fileName
                ' The copy keeps the document's own name and overwrites any earlier copy of the
                ' same name in the temp folder.
                System.IO.File.Copy(WordApp.ActiveDocument.FullName, copyPath, True)
            End If

        ElseIf ExcelApp IsNot Nothing Then
            If ExcelApp.ActiveWorkbook.FullName = String.Empty Then
                ShowToast("请先在WPS中打开文档，再次尝试", "提示")
                Exit Sub
            Else
                fileName = ExcelApp.ActiveWorkbook.Name
                copyPath = JalneVel.BKFile.CreateTempDir() & fileName
                System.IO.File.Copy(ExcelApp.ActiveWorkbook.FullName, copyPath, True)
            End If

        ElseIf PowerPointApp IsNot Nothing Then
            If PowerPointApp.ActivePresentation.FullName = String.Empty Then
                ShowToast("请先在WPS中打开文档，再次尝试", "提示")
                Exit Sub
            Else
                fileName = PowerPointApp.ActivePresentation.Name
                copyPath = JalneVel.BKFile.CreateTempDir() & fileName
                System.IO.File.Copy(PowerPointApp.ActivePresentation.FullName, copyPath, True)
            End If
        End If


        ' When no host application is set, copyPath is still empty, so the attachment box is
        ' cleared; isListedDocument keeps the value left by the last selectFile call.
        FilePathInput.Text = copyPath
        If TitleInput.Text = String.Empty Then
            '提取文件名
            Dim fileNameWithoutExtension = Regex.Replace(fileName, "\.[^.]*$", String.Empty)
            TitleInput.Text = fileNameWithoutExtension
        End If

    End Sub

    ''' <summary>
    ''' 选择当前文档指定页作为封面
    ''' </summary>
    Private Sub PageButton_Click(sender As Object, e As EventArgs) Handles PageButton.Click
        ' The prompt offers 1 as the default; an empty answer cancels the action.
        Dim page As String = JalneVel.BKInput.ShowInput("请输入要作为封面的页码", "导入封面", CStr(1))
        If page <> String.Empty Then
            Try
                ' The page is routed by the same host order as WPSCurrentFile, and the spreadsheet
                ' case only shows a message.
                If WordApp IsNot Nothing Then
                    PdfExportCurrentFirst(CInt(page))
                ElseIf ExcelApp IsNot Nothing Then
                    EtExportCurrentFirst(CInt(page))
                ElseIf PowerPointApp IsNot Nothing Then
                    PptExportCurrentFirst(CInt(page))
                End If
            Catch ex As Exception
                ' A page number that is no number, or past the last page, has no page to export.
                ShowToast("导入封面失败：" & ex.Message, "提示")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' 打开帮助页面
    ''' </summary>
    Private Sub HelpLabel_Click(sender As Object, e As EventArgs) Handles HelpLabel.Click
        OpenWebPage("https://docs.example/upload-help")
    End Sub

    Private Sub OptionCheckbox_CheckedChanged(sender As Object, e As AntdUI.BoolEventArgs) Handles OptionCheckbox.CheckedChanged
        ' The flag is read only when SubmitButton_Click builds the form, so it can be toggled any
        ' time before submitting.
        isSM = e.Value
    End Sub

End Class
