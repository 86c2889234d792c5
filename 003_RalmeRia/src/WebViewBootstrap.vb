Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions
Imports Microsoft.Web.WebView2.WinForms
Imports Microsoft.Web.WebView2.Core
Imports JalneVel

Module WebViewBootstrap
    ''' <summary>
    ''' A control is created when the module loads; InitializeWebViewAsync replaces it when it is
    ''' disposed or its core has not been captured yet.
    ''' </summary>
    Public WebView As New Microsoft.Web.WebView2.WinForms.WebView2 '新创建WV控件
    ''' <summary>
    ''' Set only by OnWebViewInitialized; until then GetCoreWebView falls back to the control's own
    ''' CoreWebView2.
    ''' </summary>
    Public CoreWebView As CoreWebView2 = Nothing
    Public DefaultValue = StringTable.Lookup(401748122)
    Public SourceUrl = String.Empty
    Public KnownEndpoints() As String = {StringTable.Lookup(401748158), StringTable.Lookup(401748055), StringTable.Lookup(401748041), StringTable.Lookup(401748065), StringTable.Lookup(401747995)} '用于自动判断升级的地址序号
    Public SessionEndpoint As String = StringTable.Lookup(401748021)
    Public VersionEndpoint As String = StringTable.Lookup(401748455)
    ''' <summary>
    ''' Both caches use an empty string to mean not fetched yet, so an empty server reply is
    ''' downloaded again on the next call.
    ''' </summary>
    Dim VersionCache As String = String.Empty
    Dim SessionCache As String = String.Empty
    Dim Values As New Dictionary(Of String, String)
    ''' <summary>
    ''' The expanded address is written back into SourceUrl, so later calls expand text that is
    ''' already expanded; New Uri throws unless the result is an absolute address.
    ''' </summary>
    Public Sub LoadSource()
        SourceUrl = ExpandPlaceholders(SourceUrl)
        WebView.Source = New Uri(SourceUrl)
    End Sub
    ''' <summary>
    ''' Returns True only when a WebView2 runtime version can be read. Otherwise it asks the user,
    ''' runs the program named by the string table when they press OK, and returns False on either
    ''' answer. A failed version lookup is logged and handled as a missing runtime.
    ''' </summary>
    Public Function EnsureWebView2Runtime()
        'WebView2环境
        Dim WV2AvailableBrowserVersionString As String = String.Empty
        Try
            WV2AvailableBrowserVersionString = CoreWebView2Environment.GetAvailableBrowserVersionString(String.Empty) '检查是否安装WebView2
        Catch ex As Exception
            Log.Err(ex, True)
        End Try
        ' In VB, comparing Nothing to String.Empty with = gives True, so the first test already
        ' covers a null result.
        If WV2AvailableBrowserVersionString = String.Empty OrElse WV2AvailableBrowserVersionString Is Nothing Then
            Dim answer = MsgBox(StringTable.Lookup(401748385), MsgBoxStyle.OkCancel Or MsgBoxStyle.Question)
            If answer = MsgBoxResult.Ok Then
                JalneVel.Program.CallSoft(StringTable.Lookup(401748340), String.Empty)
                Return False
            Else
                Return False
            End If
        End If
        Return True
    End Function
    Public Function GetCoreWebView() As Microsoft.Web.WebView2.Core.CoreWebView2
        Return If(CoreWebView IsNot Nothing, CoreWebView, WebView.CoreWebView2)
    End Function
    ''' <summary>
    ''' The control is rebuilt when it is missing, disposed or its core was never captured. Its
    ''' environment uses Info.AppPath as the user data folder. The core is started without awaiting,
    ''' and the work continues in OnWebViewInitialized once the completion event fires.
    ''' </summary>
    Public Async Sub InitializeWebViewAsync()
        Try
            If WebView Is Nothing Or WebView.IsDisposed Or CoreWebView Is Nothing Then
                WebView = New Microsoft.Web.WebView2.WinForms.WebView2
                Dim env As CoreWebView2Environment = Await CoreWebView2Environment.CreateAsync(Nothing, Info.AppPath)
                WebView.EnsureCoreWebView2Async(env)
                AddHandler WebView.CoreWebView2InitializationCompleted, AddressOf OnWebViewInitialized
            End If
        Catch ex As Exception
            Log.Err(ex, True)
        End Try
    End Sub
    Public Function MatchesPattern(text As String) As Boolean
        Dim rn As New Regex(StringTable.Lookup(401748243))
        Return rn.IsMatch(text)
    End Function
    ''' <summary>
    ''' Replaces three string-table tokens in order: the first with Info.AppV, the second with
    ''' Info.AppPath and the third with a value read from the Ini file, which becomes empty when the
    ''' key is absent.
    ''' </summary>
    Public Function ExpandPlaceholders(ByVal template As String)
        template = template.Replace(StringTable.Lookup(401748238), Info.AppV)
        template = template.Replace(StringTable.Lookup(401748286), Info.AppPath)
        template = template.Replace(StringTable.Lookup(401748269), Ini.Gets(StringTable.Lookup(401748689), StringTable.Lookup(401748678), String.Empty, String.Empty, String.Empty))
        Return template
    End Function
    ''' <summary>
    ''' Captures the core, extends the user agent, exposes the host object and its script when an
    ''' Office host is set, adds the fallback script and only then loads the page.
    ''' </summary>
    Private Sub OnWebViewInitialized(sender As Object, e As CoreWebView2InitializationCompletedEventArgs)
        CoreWebView = WebView.CoreWebView2
        ' Joining with & never gives Nothing, so the user agent is always the old one plus the
        ' suffix and Info.AppV.
        CoreWebView.Settings.UserAgent = If(WebView.CoreWebView2.Settings.UserAgent & StringTable.Lookup(401749761) & Info.AppV, String.Empty)
        Dim host = HostObject()
        If host IsNot Nothing Then
            CoreWebView.AddHostObjectToScript(StringTable.Lookup(401749808), host)
            CoreWebView.AddScriptToExecuteOnDocumentCreatedAsync(StringTable.Lookup(401749796)) '使用HostObject提供的自动化接口
        End If
        CoreWebView.AddScriptToExecuteOnDocumentCreatedAsync(StringTable.Lookup(401748222)) '增加一个备用的修复
        ' The address is loaded once the WebView is ready: set before, it would start the WebView a second way.
        LoadSource()
    End Sub
    ''' <summary>What the page's scripts reach the host through: the object of the host that is set, Nothing without one.</summary>
    Public Function HostObject() As ScriptObject
        If WordApp IsNot Nothing Then '启用word宏
            Return New ScriptObjectWord
        ElseIf ExcelApp IsNot Nothing Then '启用excel宏
            Return New ScriptObjectExcel
        ElseIf PowerPointApp IsNot Nothing Then '启用PPT宏
            Return New ScriptObjectPPT
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Joins each cookie as name, separator, value, separator into one string. It then keeps that
    ''' string in Auth.cookie and saves it in the Ini file as Base64 of its Encoding.Default bytes.
    ''' With no cookies an empty string is saved.
    ''' </summary>
    Public Async Function ReadCookiesAsync(webViewObject As Object, url As String) As Task
        Dim ocookies = Await webViewObject.Core.CookieManager.GetCookiesAsync(url)
        Dim cookie As String = String.Empty
        If ocookies.Count > 0 Then
            For Each c As Object In ocookies
                cookie = cookie + c.Name + StringTable.Lookup(401782252) + c.Value + StringTable.Lookup(401749785)
            Next
        End If
        Auth.cookie = cookie
        Ini.Sets(StringTable.Lookup(401783281), StringTable.Lookup(401786343), Convert.ToBase64String(System.Text.Encoding.Default.GetBytes(cookie)), String.Empty, True)
    End Function
    ''' <summary>
    ''' Returns the cached session text after the first non-empty download.
    ''' </summary>
    Public Function GetSession() As String
        If Not SessionCache = String.Empty Then
            Return SessionCache
        Else
            Randomize()
            SessionCache = DownloadText(SessionEndpoint, String.Empty)
            Return SessionCache
        End If
    End Function
    Public Function GetVersion() As String
        If Not VersionCache = String.Empty Then
            Return VersionCache
        Else
            VersionCache = DownloadText(VersionEndpoint, String.Empty)
            Return VersionCache
        End If
    End Function
    ''' <summary>
    ''' Performs a blocking GET and returns the whole response body; network and HTTP errors
    ''' propagate to the caller.
    ''' </summary>
    Public Function DownloadText(url As String, data As String) As String
        Randomize()
        ' A random Rnd value after the string-table suffix changes the URL on every call, so no
        ' cached reply is reused.
        Dim request As HttpWebRequest = WebRequest.Create(url & StringTable.Lookup(401748680) & Rnd()) '防止缓存
        request.Method = "GET"
        request.ContentType = StringTable.Lookup(401748735)
        ' IndexOf > 0 means the marker must appear after the first character; a match at position
        ' 0 does not add the header.
        If url.IndexOf(StringTable.Lookup(401748718)) > 0 Then '判断url域名
            ' Decodes the cookie that ReadCookiesAsync saved under the same Ini section and key.
            Dim authcookie As String = System.Text.Encoding.Default.GetString(Convert.FromBase64String(Ini.Gets(StringTable.Lookup(401783281), StringTable.Lookup(401786343), String.Empty, String.Empty, String.Empty)))
            request.Headers.Add(StringTable.Lookup(401786343), authcookie)
        End If
        Dim response As HttpWebResponse = request.GetResponse
        Dim sr As New StreamReader(response.GetResponseStream)
        Dim responseText As String = sr.ReadToEnd
        sr.Close()
        response.Close()
        Return responseText
    End Function
End Module
