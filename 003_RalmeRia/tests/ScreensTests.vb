Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports JalneVel
Imports RalmeRia

' The windows that the add-in's ribbon opens, used in the example host.
Public Class ScreensTests
    ''' <summary>Raises a control's Click or DoubleClick as the user's mouse does.</summary>
    Private Shared Sub Press(control As Control, Optional handler As String = "OnClick")
        ' The protected OnClick or OnDoubleClick of Control is called by reflection, which raises
        ' the event as the mouse would. Any other handler name finds no method and fails at the
        ' Invoke.
        GetType(Control).GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, {EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub SettingsSaveTheColoursAndRecolourTheRibbon()
        Using run As New HostRun()
            Dim progress As Single
            ' Both answers go to modal dialogs found by the timer every 100 ms. The second answer
            ' returns False until ButtonOK is enabled again, which keeps it in the queue for the
            ' next tick.
            run.Click("setting", "A1",
                      Function(dialog As Form)
                          HostRun.Find(Of AntdUI.ColorPicker)(dialog, "ButtonSkinColor").Value = Color.FromArgb(200, 30, 30)
                          Press(HostRun.Find(Of AntdUI.Button)(dialog, "ButtonOK"))
                          Return True
                      End Function,
                      Function(dialog As Form)
                          If Not HostRun.Find(Of AntdUI.Button)(dialog, "ButtonOK").Enabled Then Return False
                          progress = HostRun.Find(Of AntdUI.Progress)(dialog, "ProgressBarSideIcon").Value
                          dialog.Close()
                          Return True
                      End Function)
            ' The chosen colour is stored as its red, green and blue values, joined by commas, in
            ' the IconFont section.
            Assert.Equal("200,30,30", Ini.Gets("IconFont", "Skin", "", "", ""))
            Assert.Equal(1.0F, progress)
            ' The pause gives the ribbon time to take the new colour before its first button's
            ' image is read.
            Threading.Thread.Sleep(300)
            Dim icon = run.Run(Function() CType(run.Host.Controls.OfType(Of FlowLayoutPanel)().First().Controls(0), Button).Image)
            ' One pixel inside the first ribbon icon must carry exactly the chosen colour.
            Assert.Equal(Color.FromArgb(200, 30, 30).ToArgb(), CType(icon, Bitmap).GetPixel(16, 16).ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub TestFillsItsProgressBarAStepEachSecond()
        Using run As New HostRun()
            ' The window is built and shown on the window's thread directly, not through the
            ' ribbon.
            Dim form = run.Run(Function()
                                   Dim window As New RalmeRia.Test()
                                   window.Show()
                                   Return window
                               End Function)
            run.Run(Function()
                        ' Run returns only when the click handler does, so reaching the sleep
                        ' shows that the click does not wait for the whole job.
                        Press(HostRun.Find(Of AntdUI.Button)(form, "GetStartButton"))
                        Return True
                    End Function)
            ' The click returns at once, and the bar shows each step as it comes: part full after two seconds.
            Threading.Thread.Sleep(2500)
            ' After 2.5 s the bar must be neither empty nor full: a bar filled only at the end
            ' would fail this check.
            Assert.InRange(run.Run(Function() HostRun.Find(Of AntdUI.Progress)(form, "GetProgressBar").Value), 0.1F, 0.9F)
        End Using
    End Sub

    ''' <summary>
    ''' The permission is granted first; A1 is selected and the button pressed, and the upload
    ''' window must then be the only one open.
    ''' </summary>
    Private Shared Function OpenUpload(run As HostRun) As UploadDoc
        Auth.Auths("Resource_Upload") = 1
        run.Click("Resource_Upload", "A1")
        Return run.Run(Function() Application.OpenForms.OfType(Of UploadDoc)().Single())
    End Function

    <Fact>
    Public Sub UploadSendsTheFormAndTheAttachmentToTheUploadService()
        Dim folder = Path.Combine(Path.GetTempPath(), "upload-test")
        ' The folder is reused across runs; CreateDirectory does nothing when it already exists.
        Directory.CreateDirectory(folder)
        Dim notes = Path.Combine(folder, "notes.wps")
        File.WriteAllText(notes, "notes")
        Dim uploads = Path.Combine(Path.GetTempPath(), "WebServices", "uploads")
        Dim before = If(Directory.Exists(uploads), Directory.GetDirectories(uploads).Length, 0)
        Using run As New HostRun()
            run.Run(Function()
                        ' Saving gives the workbook the name that "Copy current file" takes as the
                        ' title, "report".
                        run.Host.App.ActiveWorkbook.SaveAs(Path.Combine(folder, "report.xlsx"))
                        Return True
                    End Function)
            Dim form = OpenUpload(run)
            ' "Copy current file" names the upload after the workbook; the attachment is then picked.
            run.Answering(Sub()
                              Press(HostRun.Find(Of AntdUI.Button)(form, "CopyButton"))
                              HostRun.Find(Of AntdUI.Input)(form, "PathInput").Text = "example"
                              Press(HostRun.Find(Of AntdUI.Input)(form, "FilePathInput"), "OnDoubleClick")
                              Press(HostRun.Find(Of AntdUI.Button)(form, "SubmitButton"))
                          End Sub, notes)
            Dim stored As String = Nothing
            ' The loop waits up to 5 s. If no folder arrives, stored stays Nothing and the
            ' Path.Combine below throws, failing the test there.
            For i = 1 To 50
                stored = If(Directory.Exists(uploads), Directory.GetDirectories(uploads).OrderBy(Function(d) d).Skip(before).FirstOrDefault(Function(d) File.Exists(Path.Combine(d, "fields.json"))), Nothing)
                If stored IsNot Nothing Then Exit For
                Threading.Thread.Sleep(100)
            Next
            Assert.Equal("notes", File.ReadAllText(Path.Combine(stored, "notes.wps")))
            Dim fields = Newtonsoft.Json.Linq.JObject.Parse(File.ReadAllText(Path.Combine(stored, "fields.json")))
            ' Ism must come back as "False", with the title taken from the workbook's name.
            Assert.Equal({"report", "example", "notes.wps", "False"}, {CStr(fields("Title")), CStr(fields("Source")), CStr(fields("AttachmentName")), CStr(fields("Ism"))})
            Assert.True(HostRun.Told("《report》已上传"))
        End Using
    End Sub

    <Fact>
    Public Sub UploadAsksForATitleAndRefusesFilesOver5MB()
        Dim big = Path.Combine(Path.GetTempPath(), "big.wps")
        ' A Visual Basic array bound is its last index, so this writes 5 × 1024 × 1024 + 1 =
        ' 5,242,881 bytes, one byte over the limit.
        File.WriteAllBytes(big, New Byte(5 * 1024 * 1024) {})
        Using run As New HostRun()
            Dim form = OpenUpload(run)
            ' The first submit happens with no title typed, so the title notice comes before any
            ' size check.
            run.Answering(Sub() Press(HostRun.Find(Of AntdUI.Button)(form, "SubmitButton")))
            Assert.True(HostRun.Told("请先输入标题"))
            run.Answering(Sub()
                              HostRun.Find(Of AntdUI.Input)(form, "TitleInput").Text = "big"
                              HostRun.Find(Of AntdUI.Input)(form, "PathInput").Text = "example"
                              Press(HostRun.Find(Of AntdUI.Input)(form, "FilePathInput"), "OnDoubleClick")
                              Press(HostRun.Find(Of AntdUI.Button)(form, "SubmitButton"))
                          End Sub, big)
            Assert.True(HostRun.Told("您选择的文件过大"))
        End Using
    End Sub

    <Fact>
    Public Sub UploadTakesAnyListedDocumentAndTellsOfAPageItCannotTake()
        ' CreateDirectory returns the folder's DirectoryInfo, so the path is built in the same
        ' step that ensures the folder exists.
        Dim notes = Path.Combine(Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "upload-test")).FullName, "notes.docx")
        File.WriteAllText(notes, "notes")
        Using run As New HostRun("Word")
            Auth.Auths("Resource_Upload") = 1
            run.Press("Resource_Upload")
            Dim form = run.Run(Function() Application.OpenForms.OfType(Of UploadDoc)().Single())
            run.Answering(Sub() Press(HostRun.Find(Of AntdUI.Input)(form, "FilePathInput"), "OnDoubleClick"), notes)
            Assert.Equal(notes, run.Run(Function() HostRun.Find(Of AntdUI.Input)(form, "FilePathInput").Text))
            ' The document has one page: neither a word nor page 2 can be its cover.
            For Each page In {"abc", "2"}
                run.Answering(Sub() Press(HostRun.Find(Of AntdUI.Button)(form, "PageButton")), page)
                Assert.True(HostRun.Told("导入封面失败"))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub ActivationStoresTheCodeAndTheLicenceServerRefusesIt()
        Using run As New HostRun()
            run.Press("Activation")
            ' The window is found by its type's name, without referring to its type.
            Dim form = run.Run(Function() Application.OpenForms.Cast(Of Form)().Single(Function(f) f.GetType().Name = "ActivationForm"))
            ' Refused, the window asks a hidden member of the server's answer which notice to give: the job stops there.
            Dim stopped = Assert.ThrowsAny(Of Exception)(Sub() run.Run(Function()
                                                                             HostRun.Find(Of TextBox)(form, "InputBox").Text = "CODE-1"
                                                                             HostRun.Find(Of Button)(form, "ConfirmButton").PerformClick()
                                                                             Return True
                                                                         End Function))
            Assert.IsType(Of MissingMemberException)(stopped.GetBaseException())
            ' The code is saved to the settings even though the server refuses it.
            Assert.Equal("CODE-1", Ini.Gets("401782563", "401786088", "", "", ""))
            ' The licence server of the settings answered, and refused.
            Dim check = GetType(ScriptObject).Assembly.GetType("RalmeRia.RibbonVisible").GetMethod("CheckForUpdate")
            Assert.Equal(New Object() {False, "No licence for this user."}, CType(check.Invoke(Nothing, Nothing), Object()))
        End Using
    End Sub

    <Fact>
    Public Sub ALicenceAnswerProvedFromWhatThisSourceHoldsGrantsNothing()
        Dim listener = HostRun.Listen(
            Sub(context)
                ' The proof that a server could build without the vendor's secret: the looked-up text as the
                ' stand-in gives it, the day number, the token and the version.
                Dim d = CStr(DateDiff("d", "2021-8-8", Now))
                ' The hash is written as uppercase hexadecimal without dashes.
                Dim proof = BitConverter.ToString(Security.Cryptography.MD5.Create().ComputeHash(System.Text.Encoding.UTF8.GetBytes("401800575" & d & Ini.Gets("user", "token", "", "", "") & Info.AppV & d))).Replace("-", "")
                Dim body = System.Text.Encoding.UTF8.GetBytes("{""code"":0,""md5code"":""" & proof & """,""mess"":"""",""fun"":{""isc"":true,""tts"":true}}")
                context.Response.OutputStream.Write(body, 0, body.Length)
                context.Response.Close()
            End Sub)
        ' The current AUTH server is kept so that the Finally block can restore it, because Ini
        ' settings outlast the test.
        Dim server = Ini.Gets("API_SERVER", "AUTH", "", "", "")
        Try
            Ini.Sets("API_SERVER", "AUTH", listener.Prefixes.First(), "", True)
            Dim check = GetType(ScriptObject).Assembly.GetType("RalmeRia.RibbonVisible").GetMethod("CheckForUpdate")
            ' Even this answer yields False with an empty message, so it grants nothing.
            Assert.Equal(New Object() {False, ""}, CType(check.Invoke(Nothing, Nothing), Object()))
        Finally
            Ini.Sets("API_SERVER", "AUTH", server, "", True)
            ' Closing the listener makes GetContext throw, which ends Listen's answering loop.
            listener.Close()
        End Try
    End Sub
End Class
