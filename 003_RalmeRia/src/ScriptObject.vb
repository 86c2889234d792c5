Imports JalneVel
Imports System.Text
Imports System.IO
Imports System.Net
Imports System.Drawing.Imaging
Imports System.Security.Cryptography
Imports System.Web

''' <summary>
''' Holds the result of the remote authorization check in shared state, so every caller reads the
''' same flags after CheckForUpdate has run.
''' </summary>
Friend NotInheritable Class RibbonVisible
    ''' <summary>
    ''' Shared across the process; success sets Succeeded and Loaded, but failure only sets
    ''' NeedsUpdate and never clears flags set by an earlier success.
    ''' </summary>
    Public Shared Flags As UpdateFlags
    Public Structure UpdateFlags
        Public Succeeded As Boolean
        Public Loaded As Boolean
        Public ExtraFeatureEnabled As Boolean
        Public PremiumFeatureEnabled As Boolean
        Public NeedsUpdate As Boolean
    End Structure

    ''' <summary>
    ''' Returns a two-element Object array: a Boolean for whether authorization passed, then a
    ''' message that is "授权" on success, the server's "mess" text when the code is non-zero, or
    ''' empty otherwise.
    ''' </summary>
    Public Shared Function CheckForUpdate() As Object
        Dim request As WebRequest
        Dim response As WebResponse
        Dim sReader As StreamReader
        Dim valueString As String
        Dim jsonResult As Newtonsoft.Json.Linq.JObject
        '解决请求遇到服务器不可用的情况：特别在切换https和javascript时
        '访问https网站，不管有没有安装证书，都要设置：
        System.Net.ServicePointManager.Expect100Continue = True
        ' Forces TLS 1.2 for every later request in the process, because ServicePointManager
        ' settings are global.
        System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        ' Whole days elapsed since a fixed date; this value is sent as the v query parameter and
        ' also mixed into the expected hash twice, so both sides must compute the same day count.
        Dim d As Long = DateDiff("d", "2021-8-8", Now)
        ' The server address comes from the ini file with a built-in default, and the stored user
        ' token is appended as the u parameter.
        request = WebRequest.Create(New Uri(Ini.Gets("API_SERVER", "AUTH", "https://search.318." + Info.AppV + ".com/usercenter/v2/Auth.aspx", String.Empty, String.Empty) + "?v=" + CStr(d) + "&u=" + Ini.Gets("user", "token", String.Empty, String.Empty, String.Empty)))
        request.Credentials = CredentialCache.DefaultCredentials

        Try

            response = request.GetResponse()
            sReader = New System.IO.StreamReader(response.GetResponseStream())
            valueString = sReader.ReadToEnd
            jsonResult = Newtonsoft.Json.Linq.JObject.Parse(valueString)

            ' Only code 0 leads to the hash comparison; any other code falls through to the
            ' failure return that carries the server's "mess" text.
            If jsonResult("code").ToString = 0 Then
                ' The expected hash is built from LookupText, d, the token, AppV and d again;
                ' ComputeMd5 yields lowercase hex, so it is uppercased here and md5code must be
                ' uppercase to match.
                If UCase(ComputeMd5(Module1.LookupText + CStr(d) + Ini.Gets("user", "token", String.Empty, String.Empty, String.Empty) + Info.AppV + CStr(d))) = CStr(jsonResult("md5code")) Then
                    Flags.Succeeded = True : Flags.Loaded = True
                    Flags.NeedsUpdate = False
                    ' A missing or null feature value converts to an empty Boolean?, which the If
                    ' treats as false; a missing "fun" object throws instead and lands in the
                    ' Catch.
                    If CType(jsonResult("fun")("isc"), Boolean?) Then Flags.ExtraFeatureEnabled = True
                    If CType(jsonResult("fun")("tts"), Boolean?) Then Flags.PremiumFeatureEnabled = True
                    Module1.DisabledFlag = True
                    Return New Object() {True, "授权"}
                Else
                    Flags.NeedsUpdate = True
                    Module1.DisabledFlag = False
                    Return New Object() {False, ""}
                End If
            End If
            Flags.NeedsUpdate = True
            Module1.DisabledFlag = False
            Return New Object() {False, jsonResult("mess").ToString}
        Catch
            Flags.NeedsUpdate = True
            Module1.DisabledFlag = False
            Return New Object() {False, ""}
        End Try
    End Function

    Public Shared Function ComputeMd5(source As String) As String
        Using md5Hash As MD5 = MD5.Create()
            ' Using disposes the MD5 instance once the hex string has been produced.
            Return HashToHex(md5Hash, source)
        End Using
    End Function

    Public Shared Function HashToHex(ByVal md5Hash As MD5, ByVal input As String) As String
        ' Input is encoded as UTF-8 before hashing, so non-ASCII text hashes the same way on any
        ' machine.
        Dim data As Byte() = md5Hash.ComputeHash(System.Text.Encoding.UTF8.GetBytes(input))
        Dim sBuilder As New System.Text.StringBuilder()
        For i As Integer = 0 To data.Length - 1
            ' Each byte becomes two lowercase hex digits, so the 16-byte MD5 digest gives a
            ' 32-character string.
            sBuilder.Append(data(i).ToString("x2"))
        Next i
        Return sBuilder.ToString()
    End Function
End Class

''' <summary>
''' Methods called from the page script hosted in the WebView2 control; each one wraps an app
''' service such as ini settings, toasts, file downloads or speech.
''' </summary>
Public Class ScriptObject
    Public Function GetMessageInfo()
        Return ""
    End Function
    Public Function GetFonts() As Object
        Dim str As String = ""
        Dim installedFontCollection1 As System.Drawing.Text.InstalledFontCollection = New System.Drawing.Text.InstalledFontCollection()
        For Each family As FontFamily In installedFontCollection1.Families
            ' Every name is followed by a comma, so the last comma is cut off below; for example
            ' "Arial,SimSun," becomes "Arial,SimSun".
            str = str + family.Name + ","
        Next
        str = Left(str, Len(str) - 1)
        Return str
    End Function
    Public Function GetV() As String
        Return Info.AppV
    End Function
    Public Sub ShowMessage(arg As String)
        ' These marker values from the script are silently dropped rather than shown to the user.
        For Each item In {"JSEND", "JSOK", "0"}
            If arg = item Then Exit Sub
        Next
        ' A null argument is shown as an empty message instead of being passed on as null.
        Call CToast.Alert(If(arg, String.Empty), "信息")
    End Sub

    Public Sub WriteFile(FileName As String, Content As String)
        ' FileName is appended to the app path without a separator, and the file is overwritten
        ' rather than appended to.
        Using sw = New StreamWriter(Info.AppPath + FileName)
            sw.WriteLine(Content)
        End Using
    End Sub

    Public Sub toast(arg As String)
        CToast.Success(arg)
    End Sub
    Public Sub SetTile(arg As String)
    End Sub

    Public Sub OneKeyUpdate()
        Try
            Dim startInfo As ProcessStartInfo = New ProcessStartInfo()
            ' Starts the external updater with the "Update" argument; if the start fails, the
            ' error is logged and nothing is returned to the script.
            startInfo.FileName = Info.AppPath + "bin\AntData\LorvaDor.exe"
            startInfo.Arguments = "Update"
            Process.Start(startInfo)
        Catch ex As Exception
            Log.Err(ex, True)
        End Try
    End Sub
    Public Function GetAuth(str)
        Try
            Dim value As Integer
            ' Only the presence of the key matters; the stored value is read but ignored.
            If JalneVel.Auth.Auths.TryGetValue(CType(str, String), value) Then Return True
            Return False
        Catch ex As Exception
            Log.Err(ex, True)
        End Try
        Return False
    End Function

    Public Sub WebGetFocus()
        ' Looks only at the first open form and its direct child controls, and leaves quietly when
        ' no WebView2 is found there.
        Dim wv As Microsoft.Web.WebView2.WinForms.WebView2 = System.Windows.Forms.Application.OpenForms(0).Controls.OfType(Of Microsoft.Web.WebView2.WinForms.WebView2).FirstOrDefault
        If wv Is Nothing Then Exit Sub
        ' The first task pane is made visible first, because focusing a control inside a hidden
        ' pane would have no effect.
        Module1.TaskPanes.Items(0).Visible = True
        wv.Focus()
    End Sub
    Public Sub SendKey(Key As String)
        SendKeys.Send(Key)
    End Sub

    Public Async Sub TTSCheckSpeaker()
        If PageSpeech.Speaking Then
            ' Any speech still in progress is stopped and awaited before the speaker check runs.
            Await PageSpeech.SpeechSynthesizer.StopSpeakingAsync()
            PageSpeech.Speaking = False
        End If
        PageSpeech.CheckSpeaker()
    End Sub

    ''' <summary>
    ''' Return Cookie
    ''' </summary>
    ''' <returns></returns>
    Public Function GetCookie()
        ' Returns the stored value exactly as saved; other methods Base64-decode this same ini
        ' entry before use.
        Return JalneVel.Ini.Gets("user", "cookie", String.Empty, String.Empty, String.Empty)
    End Function
    ''' <summary>
    ''' 打开当前路径
    ''' </summary>
    Public Sub ShowPath()
        Dim str As String = Info.AppPath
        ' The path is wrapped in quotes so spaces in the install folder do not split it into
        ' separate arguments.
        Shell("""" + str + """", vbNormalFocus)
    End Sub
    Public Sub OpenFile(FileName As String)
        Dim str As String = Info.AppPath
        ' The literal "picture" is passed through unchanged, while any other name is resolved
        ' against the app path.
        If FileName <> "picture" Then FileName = str + FileName
        Shell("""" + FileName + """", vbNormalFocus)
    End Sub
    Public Sub SaveIni(sec, name, value)
        JalneVel.Ini.Sets(sec, name, value, String.Empty, True)
    End Sub
    Public Function GetIni(sec, name)
        Return JalneVel.Ini.Gets(sec, name, String.Empty, String.Empty, String.Empty)
    End Function

    ''' <summary>
    ''' 异步下载文件并获取结果
    ''' </summary>
    ''' <param name="url">下载地址</param>
    ''' <param name="referer">Referer</param>
    ''' <param name="cook">Cookie值</param>
    ''' <returns>DownloadResult类型结果对象（包含TempFileName, TempFileType属性）</returns>
    Friend Async Function DownloadFile(url As String, referer As String, cook As String) As Task(Of DownloadResult)
        ' Declared before Try so that the completion handler, which runs later, can still read
        ' both values.
        Dim tempPath As String = String.Empty
        Dim contentType As String = String.Empty
        Try
            ' Inline image and SVG data are handled by BKFile and returned at once, before any
            ' network request; a URL shorter than ten characters makes Substring throw, which
            ' gives the error result.
            If url.Substring(0, 10) = StringTable.Lookup(401786322) Then
                Dim imageResult As New DownloadResult()
                imageResult.TempFileName = BKFile.Base642Image(url)
                imageResult.TempFileType = ".png"
                Return imageResult
            End If
            If url.Substring(0, 4) = StringTable.Lookup(401786317) Then
                Dim svgResult As New DownloadResult()
                svgResult.TempFileName = BKFile.SvgSave(url)
                svgResult.TempFileType = StringTable.Lookup(401797868)
                Return svgResult
            End If
            ' A marker value means "use the saved cookie", which is stored in the ini file as
            ' Base64.
            If cook = StringTable.Lookup(401786358) Then
                cook = System.Text.Encoding.Default.GetString(Convert.FromBase64String(JalneVel.Ini.Gets("user", "cookie", String.Empty, String.Empty, String.Empty)))
            End If
            Loading.ShowLoading("正在下载文件...")
            contentType = Me.GetContentType(url, referer, cook)
            Dim rad As Integer = New Random().Next(10000, 999999)
            ' Takes the subtype after the slash, e.g. "image/jpeg" gives "jpeg"; a type with no
            ' slash throws here and gives the error result.
            Dim extension As String = contentType.Split({"/"c})(1)
            ' The random number in 10000–999998 keeps repeated downloads from sharing one temp
            ' name.
            tempPath = BKFile.CreateTempDir() & "\" & rad & StringTable.Lookup(401780374) & extension
            Dim client As New WebClient
            client.Headers.Add("user-agent", Info.UserAgent)
            client.Headers.Add("Content-Type", cook)
            client.Headers.Add("Referer", referer)
            ' Turns the event-based WebClient download into an awaitable task; the handler must
            ' complete tcs exactly once, with either an exception or a result.
            Dim tcs As New TaskCompletionSource(Of DownloadResult)
            AddHandler client.DownloadProgressChanged, AddressOf OnDownloadProgress
            AddHandler client.DownloadFileCompleted, Sub(sender, e)
                                                         If e.Error IsNot Nothing Then
                                                             tcs.SetException(e.Error)
                                                             Return
                                                         End If
                                                         Dim result As New DownloadResult()
                                                         result.TempFileName = tempPath
                                                         result.TempFileType = contentType
                                                         tcs.SetResult(result)
                                                     End Sub
            client.DownloadFileAsync(New Uri(url), tempPath)
            ' A download error is rethrown from this Await and turned into the error result by the
            ' Catch below.
            Return Await tcs.Task
        Catch ex As Exception
            Loading.CloseLoading()
            Log.Err(ex, True)
            ' On failure TempFileName is empty and TempFileType holds the exception text, so
            ' callers tell failure apart by the empty name.
            Dim errorResult As New DownloadResult()
            errorResult.TempFileName = String.Empty
            errorResult.TempFileType = ex.ToString
            Return errorResult
        Finally
            ' In an async method this runs only after the awaited download has finished or failed.
            Loading.CloseLoading()
        End Try
    End Function

    Friend Sub OnDownloadProgress(sender As Object, e As System.Net.DownloadProgressChangedEventArgs)
        ' Reuses the loading overlay as a progress display, e.g. 42 percent shows as "42%".
        Loading.ShowLoading(String.Format("{0}%", e.ProgressPercentage))
    End Sub

    ''' <summary>
    ''' 获取远程文件类型
    ''' </summary>
    ''' <param name="url">下载地址</param>
    ''' <param name="referer">请求的 Referer</param>
    ''' <param name="cookies">通过js端</param>
    ''' <returns>Content-Type string</returns>
    Friend Function GetContentType(url As String, referer As String, cookies As String) As String
        Try
            Dim request = DirectCast(System.Net.HttpWebRequest.Create(url), Net.HttpWebRequest)
            request.Method = "GET"
            ' Asks only for bytes 0–5140, enough to read the response headers without fetching the
            ' whole file.
            request.AddRange(0, 5140)
            request.UserAgent = Info.UserAgent
            request.Referer = referer
            request.ContentType = cookies
            Dim response = DirectCast(request.GetResponse(), Net.HttpWebResponse)
            Dim contentType = response.ContentType
            response.Close()
            Return contentType
        Catch ex As Exception
            Log.Err(ex, True)
        End Try
        ' Any failure falls back to "image/png", so DownloadFile still gets a type with a slash in
        ' it.
        Return "image/png"
    End Function

    Friend Function GetFileNameFromHeader(url As String, referer As String, cookies As String) As String
        Try
            If cookies = StringTable.Lookup(401786358) Then
                cookies = System.Text.Encoding.Default.GetString(Convert.FromBase64String(JalneVel.Ini.Gets("user", "cookie", String.Empty, String.Empty, String.Empty)))
            End If
            Dim request = DirectCast(System.Net.HttpWebRequest.Create(url), Net.HttpWebRequest)
            request.Method = "GET"
            request.AddRange(0, 5140)
            request.UserAgent = Info.UserAgent
            request.Referer = referer
            request.ContentType = cookies
            Dim response = DirectCast(request.GetResponse(), Net.HttpWebResponse)
            Dim disposition = response.Headers("Content-Disposition")
            Dim FileName As String = String.Empty
            If Not String.IsNullOrEmpty(disposition) Then
                ' IndexOf returns -1 when the token is missing, which makes i equal 8, so i > 8
                ' means found; e.g. 'attachment; filename="a%20b.pdf"' gives i = 21, then the
                ' quotes are trimmed and the URL-decoded name is "a b.pdf".
                Dim i = disposition.IndexOf("filename=") + 9
                If i > 8 Then
                    FileName = disposition.Substring(i)
                    FileName = FileName.Trim({""""c})
                    FileName = HttpUtility.UrlDecode(FileName)
                End If
            End If
            response.Close()
            Return FileName
        Catch ex As Exception
            Log.Err(ex, True)
        End Try
        Return String.Empty
    End Function

    ''' <summary>
    ''' Linear search over the installed GDI+ encoders; returns Nothing when none has the given MIME
    ''' type.
    ''' </summary>
    Private Function GetImageCodecInfo(ByVal mimeType As String) As ImageCodecInfo
        Dim j As Integer
        Dim encoders As ImageCodecInfo()
        encoders = ImageCodecInfo.GetImageEncoders()

        For j = 0 To encoders.Length - 1
            If (encoders(j).MimeType = mimeType) Then
                Return encoders(j)
            End If
        Next j

        Return Nothing
    End Function

    Friend Function ConvertToJpeg(file As String)
        Dim bmp As New Bitmap(file)
        ' The output name only changes when the input ends in ".webp"; the result is written by
        ' the PNG encoder at quality 100.
        Dim nf = file.Replace(".webp", ".png")
        Try
            Dim myEncoder As System.Drawing.Imaging.Encoder
            Dim myEncoderParameter As EncoderParameter
            Dim myEncoderParameters As EncoderParameters

            ' 使用GetImageCodecInfo方法获取特定的IamgeCodecInfo类型
            Dim myImageCodecInfo As ImageCodecInfo
            myImageCodecInfo = Me.GetImageCodecInfo("image/png")

            '创建一个变量来储存图象质量 (Quality) 
            myEncoder = System.Drawing.Imaging.Encoder.Quality

            'EncoderParameters由一个EncoderParameter数组构成
            'EncoderParameters数组可以被vb.net中的Image.Save方法使用
            myEncoderParameters = New EncoderParameters(1)
            myEncoderParameter = New EncoderParameter(myEncoder, 100L)
            myEncoderParameters.Param(0) = myEncoderParameter

            '重新保存图片
            bmp.Save(nf, myImageCodecInfo, myEncoderParameters)
            ' The Bitmap keeps its source file locked until it is disposed, so Dispose must come
            ' before the delete.
            bmp.Dispose()
            If IO.File.Exists(file) Then IO.File.Delete(file)
        Catch ex As Exception
            bmp.Dispose()
            Log.Err(ex, True)
        End Try
        ' The new path is returned even when saving failed, after the error has been logged.
        Return nf
    End Function

    ''' <summary>
    ''' 保存Base64图片，返回/temp/xxxxx.jpg
    ''' </summary>
    ''' <param name="base64Image"></param>
    ''' <returns></returns>
    Public Function SaveBase64Image(base64Image As String) As String
        Dim rad As Integer = New Random().Next(10000, 999999)
        Dim fileName As String = BKFile.CreateTempDir() & rad & ".jpg"
        Dim bytes As Byte() = Convert.FromBase64String(base64Image)
        ' The bytes are decoded to an image and re-encoded as JPEG, whatever format the Base64
        ' data held.
        Dim img As Image = Image.FromStream(New MemoryStream(bytes))
        img.Save(fileName, ImageFormat.Jpeg)
        Return fileName
    End Function

    ''' <summary>
    ''' 异步下载文件，完成后交给 Process.Start 处理
    ''' </summary>
    ''' <param name="url">下载地址</param>
    Public Async Function OpenNetFile(url) As Task(Of DownloadResult)
        Dim filePath As String
        Dim tcs As TaskCompletionSource(Of DownloadResult)
        Try
            Dim cook = System.Text.Encoding.Default.GetString(Convert.FromBase64String(JalneVel.Ini.Gets("user", "cookie", String.Empty, String.Empty, String.Empty)))
            Loading.ShowLoading("正在下载文件...")
            ' The name is first taken from the Content-Disposition header; an empty result falls
            ' back to the URL path.
            Dim FileName As String = Me.GetFileNameFromHeader(CStr(url), StringTable.Lookup(401786274) + Info.AppV, StringTable.Lookup(401786358))
            If FileName = String.Empty Then FileName = New Uri(CStr(url)).LocalPath
            ' Keeps only the last path segment, e.g. "/files/a.pdf" gives "a.pdf", and "." or ".."
            ' are then dropped so the file stays inside the temp folder.
            FileName = Path.GetFileName(FileName)
            If FileName = "." OrElse FileName = ".." Then FileName = String.Empty
            filePath = BKFile.CreateTempDir() & FileName
            Dim client As New WebClient
            client.Headers.Add("user-agent", Info.UserAgent)
            client.Headers.Add("Content-Type", cook)
            client.Headers.Add("Referer", StringTable.Lookup(401786274) + Info.AppV)
            tcs = New TaskCompletionSource(Of DownloadResult)()
            AddHandler client.DownloadProgressChanged, AddressOf OnDownloadProgress
            AddHandler client.DownloadFileCompleted, Sub(sender, e)
                                                         Try
                                                             If e.Error IsNot Nothing Then Throw e.Error
                                                             ' The downloaded file is opened with its associated
                                                             ' program; a failure here completes the task with
                                                             ' that exception.
                                                             Process.Start(filePath)
                                                             tcs.SetResult(Nothing)
                                                         Catch ex As Exception
                                                             tcs.SetException(ex)
                                                         End Try
                                                     End Sub
            client.DownloadFileAsync(New Uri(CStr(url)), filePath)
            Return Await tcs.Task
        Catch ex As Exception
            Log.Err(ex, True)
            ' Both success and failure return Nothing; failures are visible only in the log.
            Return Nothing
        Finally
            Loading.CloseLoading()
        End Try
    End Function

    ''' <summary>
    ''' Result passed back from DownloadFile: on success, the local path and its type; on failure,
    ''' an empty path and the error text.
    ''' </summary>
    Public Class DownloadResult
        Property TempFileName As String
        Property TempFileType As String
    End Class
End Class
