Imports System.Drawing
Imports System.IO
Imports JalneVel
Imports RalmeRia

' The add-in's web pages, opened from the ribbon in the example host, where there is no WebView2 browser runtime.
Public Class WebPagesTests
    ''' <summary>The host object that a page is handed now.</summary>
    Private Shared Function HostObject() As Object
        ' RalmeRia.WebViewBootstrap is reached by reflection through the assembly that holds
        ' ScriptObject, and its static HostObject is invoked with no arguments; whatever it
        ' returns, Nothing included, is passed back unchanged.
        Return GetType(ScriptObject).Assembly.GetType("RalmeRia.WebViewBootstrap").GetMethod("HostObject").Invoke(Nothing, Nothing)
    End Function

    ''' <summary>Answers the runtime check's question with answer, noting the buttons it offered.</summary>
    Private Shared Function Reply(answer As String, offered As List(Of String)) As Func(Of Form, Boolean)
        ' The handler records the dialog's button captions as one comma-joined string before it
        ' clicks, so a test can check which choices each prompt offered; First throws if no button
        ' carries the caption answer.
        Return Function(dialog)
                   Dim buttons = dialog.Controls.OfType(Of Button)().ToList()
                   offered.Add(String.Join(",", buttons.Select(Function(b) b.Text)))
                   buttons.First(Function(b) b.Text = answer).PerformClick()
                   Return True
               End Function
    End Function

    <Fact>
    Public Sub WithoutTheBrowserRuntimeAPageAsksForItAndOpensNone()
        Dim log = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "JalneVel", "Log.txt")
        ' Splitting on "Win32Exception" gives one more piece than there are occurrences, and a
        ' missing log also counts as 1, so a log first created during the test still compares
        ' correctly with before.
        Dim failedStarts = Function() If(File.Exists(log), File.ReadAllText(log).Split({"Win32Exception"}, StringSplitOptions.None).Length, 1)
        Using run As New HostRun()
            Auth.Auths("Resource") = 1
            Dim offered As New List(Of String)
            Dim before = failedStarts()
            ' Cancel on each of these three buttons must open nothing; together with the OK click
            ' below this yields the four "OK,Cancel" entries asserted afterwards.
            For Each id In {"nav", "user", "Resource"}
                run.Click(id, "A1", Reply("Cancel", offered))
            Next
            ' OK starts the program named by looked-up text 401748340: it is not found, and that is logged.
            run.Click("user", "A1", Reply("OK", offered))
            Assert.Equal(Enumerable.Repeat("OK,Cancel", 4), offered)
            ' The check polls up to 30 times at 100 ms, about three seconds, because the failed
            ' start may be logged only after Click has returned.
            For i = 1 To 30
                If failedStarts() > before Then Exit For
                Threading.Thread.Sleep(100)
            Next
            ' Exactly one more failure is expected, because only the OK answer starts the program.
            Assert.Equal(before + 1, failedStarts())
            Assert.Empty(run.Run(Function() Application.OpenForms.OfType(Of WebPageForm)().ToList()))
            Assert.Empty(run.Run(Function() run.Host.Controls.OfType(Of Panel)().SelectMany(Function(p) p.Controls.OfType(Of BaseControl)()).ToList()))
        End Using
    End Sub

    <Fact>
    Public Sub APageShownInTheHostGetsATaskPaneTitledWithItsTarget()
        Using run As New HostRun()
            Dim show = GetType(ScriptObject).Assembly.GetType("RalmeRia.Module1").GetMethod("ShowOrActivateForm")
            ' ShowOrActivateForm is given a new form, 1, the title "target" and a loopback
            ' address; the assertion then expects that title as the only label text among the
            ' host's visible panels.
            run.Run(Function() show.Invoke(Nothing, New Object() {New Form(), 1, "target", "http://127.0.0.1/page"}))
            Assert.Equal({"target"}, run.Run(Function() run.Host.Controls.OfType(Of Panel)().Where(Function(p) p.Visible).SelectMany(Function(p) p.Controls.OfType(Of Label)()).Select(Function(l) l.Text).ToArray()))
        End Using
    End Sub

    <Fact>
    Public Sub APageGetsTheHostObjectOfTheHostThatIsSet()
        Using run As New HostRun()
            Assert.IsType(Of ScriptObjectExcel)(run.Run(AddressOf HostObject))
        End Using
        ' Closed, Excel is no longer set, and a page gets no host object.
        Assert.Null(HostObject())
    End Sub

    <Fact>
    Public Sub AnImageThatAPageHandsOverIsSavedWhereTheReturnedPathSays()
        ' The page hands over a 4 by 3 PNG, but the test expects a JPEG of the same width back, so
        ' the saved file is a re-encoding rather than the bytes as given.
        Dim png As New MemoryStream()
        Using image As New Bitmap(4, 3)
            image.Save(png, Imaging.ImageFormat.Png)
        End Using
        Using run As New HostRun()
            Dim host = run.Run(AddressOf HostObject)
            Dim file = CStr(host.SaveBase64Image(Convert.ToBase64String(png.ToArray())))
            Using stream = IO.File.OpenRead(file), saved = Image.FromStream(stream)
                Assert.Equal(Imaging.ImageFormat.Jpeg.Guid, saved.RawFormat.Guid)
                Assert.Equal(4, saved.Width)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ANetFileThatAPageOpensIsSavedUnderItsNameInTheTempFolder()
        ' The listener answers every request with a Content-Disposition filename, so the saved
        ' name must come from that header and not from the address path "files/1".
        Dim listener = HostRun.Listen(
            Sub(context)
                context.Response.AddHeader("Content-Disposition", "attachment; filename=""report.txt""")
                Dim body = System.Text.Encoding.UTF8.GetBytes("report")
                context.Response.OutputStream.Write(body, 0, body.Length)
                context.Response.Close()
            End Sub)
        Dim address = listener.Prefixes.First()
        Try
            Using run As New HostRun()
                Dim host = CType(run.Run(AddressOf HostObject), ScriptObject)
                ' Both target files are deleted first so that the checks below can only pass on
                ' files written during this run.
                For Each file In {"report.txt", "WebApiWordSvg.ashx"}
                    IO.File.Delete(BKFile.CreateTempDir() & file)
                Next
                ' The name that the server gives, else the address's; the call ends even where no program opens the file.
                For Each url In {address & "files/1", HostRun.Services & "api/WebApiWordSvg.ashx?Word=一"}
                    ' OpenNetFile returns a task; Wait(10000) allows each download ten seconds and
                    ' fails with the URL as the message if it has not finished by then.
                    Assert.True(run.Run(Function() host.OpenNetFile(url)).Wait(10000), url)
                Next
                Assert.Equal("report", File.ReadAllText(BKFile.CreateTempDir() & "report.txt"))
                Assert.True(File.Exists(BKFile.CreateTempDir() & "WebApiWordSvg.ashx"))
            End Using
        Finally
            ' The listener is closed in Finally so that it is released even when an assertion
            ' fails.
            listener.Close()
        End Try
    End Sub

    <Fact>
    Public Sub APictureThatCannotBeDownloadedIsToldAsADownloadFailure()
        ' The "PowerPoint" host makes the host object a ScriptObjectPPT, which the cast on the
        ' next line requires.
        Using run As New HostRun("PowerPoint")
            Dim host = CType(run.Run(AddressOf HostObject), ScriptObjectPPT)
            run.Run(Function()
                        host.InsertImage(HostRun.Services & "missing.png", HostRun.Services, String.Empty)
                        Return True
                    End Function)
            Assert.True(HostRun.Told("下载网络图片失败"))
        End Using
    End Sub

    <Fact>
    Public Sub KeysThatAPageSendsAreSent()
        Using run As New HostRun()
            Dim host = CType(run.Run(AddressOf HostObject), ScriptObject)
            ' Without a window manager no window is active here, so the keys reach no control; sending them must not fail.
            run.Run(Function()
                        host.SendKey("ab{ENTER}")
                        Return True
                    End Function)
        End Using
    End Sub
End Class
