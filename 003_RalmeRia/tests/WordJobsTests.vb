Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports JalneVel
Imports RalmeRia
Imports Word = Microsoft.Office.Interop.Word

' Each Word job of the add-in, run from its button in the example host on the stand-in document, or called
' as a web page calls the host object; then the rules the jobs rest on.
Public Class WordJobsTests
    ''' <summary>
    ''' ChrW(7) marks the end of each table cell and of each table row in the document text these
    ''' tests read, so expected table text is built from it and the text is split on it.
    ''' </summary>
    Private Shared ReadOnly Cell As String = ChrW(7)

    ''' <summary>The example host of Word with text as its document, from..to selected (an insertion point at from).</summary>
    Private Shared Function Open(text As String, Optional from As Integer = 0, Optional [to] As Integer = -1) As HostRun
        ' A negative to (the default is -1) collapses the selection to an insertion point at from;
        ' for example, Open("abc", 1) selects Range(1, 1).
        Dim run As New HostRun("Word")
        run.Run(Function()
                    run.Host.App.ActiveDocument.Content.Text = text
                    run.Host.App.ActiveDocument.Range(from, If([to] < 0, from, [to])).Select()
                    Return True
                End Function)
        Return run
    End Function

    Private Shared Function Document(run As HostRun) As Word.Document
        Return run.Run(Function() CType(run.Host.App.ActiveDocument, Word.Document))
    End Function

    Private Shared Function App(run As HostRun) As Word.Application
        ' Unlike Document, App casts without going through run.Run, so callers that read its
        ' members wrap the read in run.Run themselves.
        Return CType(run.Host.App, Word.Application)
    End Function

    Private Shared Function Text(run As HostRun) As String
        Return run.Run(Function() Document(run).Content.Text)
    End Function

    ''' <summary>The last window of the class named name that the add-in opened.</summary>
    Private Shared Function Window(run As HostRun, name As String) As Form
        ' Last picks the most recently opened form with that class name and throws if none is
        ' open, so calling it right after a press fails the test when the job opened no window.
        Return run.Run(Function() Application.OpenForms.Cast(Of Form)().Last(Function(f) f.GetType().Name = name))
    End Function

    ''' <summary>Clicks control as the user's mouse does, answering the dialogs it opens.</summary>
    Private Shared Sub Click(run As HostRun, control As Control, ParamArray answers As Object())
        ' The protected OnClick is invoked by reflection so that controls of any type, AntdUI
        ' buttons included, raise their Click; the answers go to run.Answering for the dialogs
        ' that open during the click.
        run.Answering(Sub() GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, {EventArgs.Empty}), answers)
    End Sub

    ''' <summary>The answer to a folder dialog that picks path.</summary>
    Private Shared Function PickFolder(path As String) As Func(Of Form, Boolean)
        Return Function(dialog)
                   Dim tree = dialog.Controls.OfType(Of TreeView)().Single()
                   ' The dialog's tree view holds its owning FolderBrowserDialog in the private
                   ' field parentDialog; setting that dialog's private selectedPath and closing
                   ' with OK makes it report path without any browsing.
                   Dim owner = tree.GetType().GetField("parentDialog", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(tree)
                   GetType(FolderBrowserDialog).GetField("selectedPath", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(owner, path)
                   dialog.DialogResult = DialogResult.OK
                   Return True
               End Function
    End Function

    Private Shared Function NewFolder() As String
        ' A GUID in the folder name gives each test a new, empty folder, so checks that expect a
        ' single file or subfolder cannot see leftovers from earlier runs.
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "word-" & Guid.NewGuid().ToString("N"))).FullName
    End Function

    <Fact>
    Public Sub Word2ImagePdfDrawsEachPageOnAPdfPageOfItsOwnSize()
        Dim folder = NewFolder()
        Using run = Open("第一页" & vbCr)
            run.Press("Word2ImagePdf", PickFolder(folder))
            ' The file's name is built from looked-up texts around the document's name.
            Dim pdf = PdfSharp.Pdf.IO.PdfReader.Open(folder & "401771364Document1401739307", PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import)
            Assert.Equal(1, pdf.PageCount)
            ' 3000 pixels drawn at 300 dots per inch: 10 inches.
            Assert.Equal(720.0, pdf.Pages(0).Width.Point, 1)
        End Using
    End Sub

    <Fact>
    Public Sub StartWritingOpensLinesAfterTheParagraphAndStopsAtTheHiddenCall()
        ' The caret starts at offset 2, inside the first paragraph, and not at its end.
        Using run = Open("写一首诗" & vbCr & "下一段" & vbCr, 2)
            run.Press("StartWriting")
            ' Two copies of looked-up text 401739892 are inserted where the second paragraph
            ' begins, and the paragraphs around them are left unchanged.
            Assert.Equal("写一首诗" & vbCr & "401739892401739892下一段" & vbCr, Text(run))
            ' The 5 is the length of the first paragraph with its paragraph mark; the rest of the
            ' offset lies inside the inserted text.
            Assert.Equal(5 + 17, run.Run(Function() App(run).Selection.Range.Start))
            Assert.True(CBool(ZhiNengXieZuo.Writing))
            ' Pressing the same button a second time turns the shared Writing flag off, so the
            ' button works as a toggle.
            run.Press("StartWriting")
            Assert.False(CBool(ZhiNengXieZuo.Writing))
        End Using
    End Sub

    <Fact>
    Public Sub TranslationPutsEachParagraphsTranslationAfterIt()
        ' Settings are written before the host opens: an app ID and key, and insertion mode 0,
        ' which here puts each translation directly after its own paragraph (compare mode 1 in the
        ' incremental test).
        Ini.Sets("Ini_Translation", "Ini_App_ID", "app", "", True)
        Ini.Sets("Ini_Translation", "Ini_App_Key", "key", "", True)
        Ini.Sets("Translation", "插入方式", 0, "", True)
        Using run = Open("你好世界" & vbCr & vbCr & "今天天气很好" & vbCr)
            ' The licence entry for 翻译 must be set before the press; the test of gated jobs shows
            ' that without it no Translation window opens.
            Auth.Auths("翻译") = 1
            run.Press("Translation")
            Click(run, HostRun.Find(Of AntdUI.Button)(Window(run, "Translation"), "Button1"))
            ' Five paragraphs are the two source lines, their two translations and the blank line
            ' between them, which receives no translation of its own.
            Assert.True(run.Until(Function() Document(run).Paragraphs.Count = 5))
            Assert.Equal("你好世界" & vbCr & "hello world" & vbCr & vbCr & "今天天气很好" & vbCr & "today weather very good" & vbCr, Text(run))
        End Using
    End Sub

    <Fact>
    Public Sub SpeechReadsSentenceBySentenceAndSaysTheServiceCancelled()
        Ini.Sets("401783332", "401781832", "key", "", True)
        Using run = Open("你好。再见！" & vbCr)
            run.Press("Speech")
            Dim speech = Window(run, "Speech")
            Dim speak = HostRun.Find(Of AntdUI.Button)(speech, "SpeakButton")
            Click(run, speak)
            ' The Speak button's caption turns to 重置 once reading has run through, and waiting for
            ' it keeps the selection from being checked too early.
            Assert.True(run.Until(Function() speak.Text = "重置"))
            ' Each sentence is selected as it is read.
            Assert.Equal("再见！", run.Run(Function() App(run).Selection.Text))
            Click(run, HostRun.Find(Of AntdUI.Button)(speech, "ReadSelectionButton"))
            ' The test expects looked-up text 401781767 to be shown once the selection is read as
            ' well.
            Assert.True(HostRun.Told("401781767"))
        End Using
    End Sub

    <Fact>
    Public Sub SpeechSelectsALongSentenceWholeAndSpeaksAVoicesLanguageCode()
        Ini.Sets("401783332", "401781832", "key", "", True)
        ' A sentence longer than the 255 characters that Word's search takes: periods do not end it.
        Dim sentence = String.Join(" ", Enumerable.Repeat("Read this.", 30))
        Using run = Open(sentence & vbCr)
            run.Press("Speech")
            Dim speech = Window(run, "Speech")
            Dim speak = HostRun.Find(Of AntdUI.Button)(speech, "SpeakButton")
            Click(run, speak)
            Assert.True(run.Until(Function() speak.Text = "重置"))
            ' The whole 329-character sentence must end up selected, not only the first piece
            ' ending at a period.
            Assert.Equal(sentence, run.Run(Function() App(run).Selection.Text))
            ' The fifth voice's style list is looked-up text 401789991, the code that LanguageDictionary names 401790002.
            Assert.Equal("401789991", run.Run(Function()
                                                  ' SelectedIndex 4 selects the fifth voice, and the
                                                  ' private StyleText is read back in the same call,
                                                  ' so it must already be updated when the index
                                                  ' change returns.
                                                  HostRun.Find(Of AntdUI.Select)(speech, "VoiceSelect").SelectedIndex = 4
                                                  Return GetType(Speech).GetField("StyleText", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(speech)
                                              End Function))
        End Using
    End Sub

    <Fact>
    Public Sub TableBuilderFillsATableWithSums()
        Using run = Open(String.Empty)
            run.Press("TableBuilderForm")
            Dim form = Window(run, "TableBuilderForm")
            run.Run(Function()
                        ' Each entry is "control name|value", split on the bar; the six boxes give
                        ' the counts and sizes the generator reads.
                        For Each box In {"FirstCountTextBox|9", "FirstSizeTextBox|1", "SecondSizeTextBox|9", "SecondCountTextBox|1", "ItemCountTextBox|5", "ItemsPerTableTextBox|3"}
                            HostRun.Find(Of TextBox)(form, box.Split("|"c)(0)).Text = box.Split("|"c)(1)
                        Next
                        Return True
                    End Function)
            Click(run, HostRun.Find(Of Button)(form, "GenerateButton"))
            ' Two rows of three cells, each two numbers around a character of looked-up text 401793589, then looked-up text 401782252.
            Dim cells = Text(run).Split({Cell}, StringSplitOptions.None)
            Assert.Equal(9, cells.Length)
            Assert.All({0, 1, 2, 4, 5}, Sub(i) Assert.Matches("^[1-9][0-9][1-9]401782252$", cells(i)))
            Assert.Equal({"", "", "", vbCr}, {cells(3), cells(6), cells(7), cells(8)})
        End Using
    End Sub

    <Fact>
    Public Sub PageExportTakesTheChosenFolderAndStopsAtTheHiddenFolderName()
        Dim folder = NewFolder()
        Using run = Open("页" & vbCr)
            Auth.Auths("401794458") = 1
            run.Press("PageExportForm")
            Dim form = Window(run, "PageExportForm")
            ' The Browse click is answered with PickFolder, and the chosen folder must then appear
            ' in FolderTextBox.
            Click(run, HostRun.Find(Of Button)(form, "BrowseButton"), PickFolder(folder))
            Assert.Equal(folder, run.Run(Function() HostRun.Find(Of TextBox)(form, "FolderTextBox").Text))
            Click(run, HostRun.Find(Of Button)(form, "ExportButton"))
            Assert.True(HostRun.Told("401744813"))
        End Using
    End Sub

    <Fact>
    Public Sub SuperReplaceAddsARuleRow()
        Using run = Open(String.Empty)
            run.Press("SuperReplace")
            Dim form = Window(run, "SuperReplace")
            Click(run, HostRun.Find(Of AntdUI.Button)(form, "GetConfirmButton"))
            Assert.Equal(2, run.Run(Function() HostRun.Find(Of AntdUI.Table)(form, "GetDataTable").Controls.OfType(Of DataGridView)().Single().Rows.Count))
        End Using
    End Sub

    <Fact>
    Public Sub SlidePanelAppliesAPresetsMarginsInMillimetres()
        ' The preset stores margins of 25, 20, 30 and 15 under keys that the assertion below reads
        ' back as top, bottom, left and right.
        Ini.Sets("401778306", "0", "{""401782974"":{""401782956"":25,""401782870"":20,""401782853"":30,""401782862"":15}}", "", True)
        Using run = Open(String.Empty)
            run.Press("SlidePanelForm")
            Click(run, HostRun.Find(Of Button)(Window(run, "SlidePanelForm"), "BottomLeftButton"))
            Dim setup = Document(run).PageSetup
            ' Word keeps margins in points, and p / 72 * 25.4 converts them to millimetres; for
            ' example, 25 mm is about 70.87 pt, which converts back to 25.
            Assert.Equal({25, 20, 30, 15}, {setup.TopMargin, setup.BottomMargin, setup.LeftMargin, setup.RightMargin}.Select(Function(p) CInt(p / 72 * 25.4)))
        End Using
    End Sub

    <Fact>
    Public Sub SettingsShowTheTypeListAndSaveTheGrid()
        ' The type list as TypeSet reads it: records and fields split by looked-up texts, each closed by one more character.
        Dim record = Function(name As String) String.Join("401791605", {name, "^" & name, "宋体", "Arial", "12", "1.5", "True", "False", "401791143", "2"}) & ";"
        Ini.Sets("401799897", "401792880", String.Join("401791612", Enumerable.Range(1, 6).Select(Function(i) record("T" & i))) & ";", "", True)
        ' Clearing the shared TypeSet.Types makes the form read the list just written instead of
        ' one left over from an earlier test.
        RalmeRia.TypeSet.Types = Nothing
        Using run = Open(String.Empty)
            run.Press("SettingsForm")
            Dim grid = HostRun.Find(Of DataGridView)(Window(run, "SettingsForm"), "GridView")
            ' The ninth field, stored as 401791143, is expected in the grid as ai插入暂存文件, so the
            ' grid does not simply show the stored text.
            Assert.Equal({"T1", "^T1", "12", "True", "ai插入暂存文件", "2"}, run.Run(Function() {0, 1, 4, 6, 8, 9}.Select(Function(c) CStr(grid.Rows(0).Cells(c).Value)).ToArray()))
            Click(run, HostRun.Find(Of Button)(Window(run, "SettingsForm"), "ExportButton"))
            ' Export writes a different format under another key: ☆ between fields, ● between
            ' records, and the ninth field as it appears in the grid.
            Assert.StartsWith("T1☆^T1☆宋体☆Arial☆12☆1.5☆True☆False☆ai插入暂存文件☆2☆●T2☆", Ini.Gets("软件设置", "工作内容列表名_倒_页", "", "", ""))
        End Using
    End Sub

    <Fact>
    Public Sub SportSettingsKeepWhatIsAppliedInTheRegistry()
        ' The key is deleted with throwOnMissing set to False, both here and at the end, so the
        ' test starts from the default ShowBoth choice and leaves nothing for later runs.
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\SportTimer", False)
        Using run = Open(String.Empty)
            run.Press("frmSportSet")
            Dim form = Window(run, "frmSportSet")
            Assert.True(run.Run(Function() HostRun.Find(Of RadioButton)(form, "ShowBothRadio").Checked))
            run.Run(Function()
                        HostRun.Find(Of RadioButton)(form, "SecondaryOnlyRadio").Checked = True
                        HostRun.Find(Of TrackBar)(form, "LevelTrackBar").Value = 55
                        Return True
                    End Function)
            ' Apply, then Close, then a fresh press: the new form must show the applied choices,
            ' which it can only get from the registry.
            Click(run, HostRun.Find(Of Button)(form, "ApplyButton"))
            Click(run, HostRun.Find(Of Button)(form, "CloseButton"))
            run.Press("frmSportSet")
            form = Window(run, "frmSportSet")
            Assert.True(run.Run(Function() HostRun.Find(Of RadioButton)(form, "SecondaryOnlyRadio").Checked))
            Assert.Equal(55, run.Run(Function() HostRun.Find(Of TrackBar)(form, "LevelTrackBar").Value))
        End Using
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\SportTimer", False)
    End Sub

    <Fact>
    Public Sub UploadSendsTheSavedDocumentWithAPageAsItsCover()
        Dim file = Path.Combine(NewFolder(), "report.wdoc")
        Dim uploads = Path.Combine(Path.GetTempPath(), "WebServices", "uploads")
        ' Upload folders that already exist are counted, so the poll below, which sorts by name
        ' and skips that many, looks only at folders created later.
        Dim before = If(Directory.Exists(uploads), Directory.GetDirectories(uploads).Length, 0)
        Using run = Open("封面" & vbCr)
            ' The user saves the document first, as the upload window asks.
            run.Answering(Sub() run.Host.View.Controls.OfType(Of FlowLayoutPanel)().SelectMany(Function(p) p.Controls.OfType(Of Button)()).First(Function(b) b.Text = "Save…").PerformClick(), file)
            Auth.Auths("Resource_Upload") = 1
            run.Press("Resource_Upload")
            Dim form = Window(run, "UploadDoc")
            Click(run, HostRun.Find(Of AntdUI.Button)(form, "CopyButton"))
            ' The answer "1" is given to the dialog opened by the Page button.
            Click(run, HostRun.Find(Of AntdUI.Button)(form, "PageButton"), "1")
            run.Run(Function()
                        HostRun.Find(Of AntdUI.Input)(form, "PathInput").Text = "example"
                        Return True
                    End Function)
            Click(run, HostRun.Find(Of AntdUI.Button)(form, "SubmitButton"))
            Dim stored As String = Nothing
            ' The poll tries up to 50 times at 100 ms, about five seconds, until a new folder
            ' holds fields.json; if none appears, stored stays Nothing and the file read below
            ' throws.
            For i = 1 To 50
                stored = If(Directory.Exists(uploads), Directory.GetDirectories(uploads).OrderBy(Function(d) d).Skip(before).FirstOrDefault(Function(d) IO.File.Exists(Path.Combine(d, "fields.json"))), Nothing)
                If stored IsNot Nothing Then Exit For
                Threading.Thread.Sleep(100)
            Next
            Dim fields = Newtonsoft.Json.Linq.JObject.Parse(IO.File.ReadAllText(Path.Combine(stored, "fields.json")))
            ' Title is the file name without its extension, and AttachmentName is the name with
            ' it.
            Assert.Equal({"report", "report.wdoc"}, {CStr(fields("Title")), CStr(fields("AttachmentName"))})
            Assert.Equal(IO.File.ReadAllBytes(file), IO.File.ReadAllBytes(Path.Combine(stored, "report.wdoc")))
            Using cover = Image.FromFile(Path.Combine(stored, CStr(fields("File"))))
                ' 849 is 600 scaled by the height-to-width ratio of an A4 page: 600 × 297 / 210 ≈
                ' 848.6.
                Assert.Equal(New Size(600, 849), cover.Size)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ToImageExportsEachChosenPageToAFolderOfItsOwn()
        Dim folder = NewFolder()
        Using run = Open(String.Join(vbCr, Enumerable.Repeat("行", 60)) & vbCr)
            ' Sixty one-line paragraphs are expected to fill two pages, so asking for page 2 picks
            ' a page other than the first.
            Assert.Equal(2, run.Run(Function() Document(run).ActiveWindow.ActivePane.Pages.Count))
            run.Answering(Sub() Call New ScriptObjectWord().ToImage(2, "2", 96, 620, ".png"), PickFolder(folder))
            Dim pictures = Directory.GetFiles(Directory.GetDirectories(folder).Single())
            Assert.Equal({"2.png"}, pictures.Select(Function(p) Path.GetFileName(p)))
            Using picture = Image.FromFile(pictures(0))
                ' 877 follows from the width of 620 in the same way: 620 × 297 / 210 ≈ 876.7.
                Assert.Equal(New Size(620, 877), picture.Size)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub TagAndZuoSetEachLineInATableOfItsOwn()
        Using run = Open(String.Empty)
            Auth.Auths("文字生成") = 1
            run.Run(Function()
                        ' Each of the two lines becomes a one-cell table of its own, read back as
                        ' text, cell marker and row marker, with a blank paragraph kept between
                        ' the tables and at the end.
                        Call New ScriptObjectWord().Tag(2, 1, 1, "甲" & vbCrLf & "乙", "黑体", True)
                        Return True
                    End Function)
            Assert.Equal("甲" & Cell & Cell & vbCr & "乙" & Cell & Cell & vbCr & vbCr, Text(run))
            Assert.Equal(12.0F, run.Run(Function() Document(run).Range(0, 1).Font.Size))
            ' 56.7 points is 2 cm (2 / 2.54 × 72 ≈ 56.69), which matches the first argument, 2;
            ' the comparison uses 3 decimal places.
            Assert.Equal(56.7, run.Run(Function()
                                           Document(run).Range(0, 1).Select()
                                           Return App(run).Selection.Cells(1).Width
                                       End Function), 3)
            run.Run(Function()
                        Document(run).Content.Text = String.Empty
                        Call New ScriptObjectWord().Zuo(10, 3, "张三", "宋体", False)
                        Return True
                    End Function)
            ' Zuo puts the name into two cells of one row and turns the page to landscape.
            Assert.Equal("张三" & Cell & "张三" & Cell & Cell & vbCr, Text(run))
            Assert.Equal(Word.WdOrientation.wdOrientLandscape, Document(run).PageSetup.Orientation)
            ' "张三" fills offsets 0 and 1 and its cell marker sits at 2, so Range(3, 4) is the
            ' first character of the second cell.
            Assert.Equal(85.0F, run.Run(Function() Document(run).Range(3, 4).Font.Size))
        End Using
    End Sub

    <Fact>
    Public Sub HandWriteVariesEachCharactersFontAndDropsTheSpaces()
        Using run = Open("a bc d" & vbCr)
            Auth.Auths("781589628633759744") = 1
            run.Run(Function()
                        ' The fonts and the sizes are comma-separated lists; every space is
                        ' removed, so "a bc d" becomes "abcd".
                        Call New ScriptObjectWord().HandWrite("楷体,仿宋", "12,14", 20)
                        Return True
                    End Function)
            Assert.Equal("abcd" & vbCr, Text(run))
            Dim letters = run.Run(Function() Enumerable.Range(0, 4).Select(Function(i) Document(run).Range(i, i + 1).Font).Select(Function(f) (f.Name, f.Size)).ToList())
            ' The first letter is expected in 黑体, a font outside the given list, while the other
            ' letters take fonts from the list.
            Assert.Equal("黑体", letters(0).Name)
            Assert.All(letters.Skip(1), Sub(f) Assert.Contains(f.Name, {"楷体", "仿宋"}))
            Assert.All(letters, Sub(f) Assert.Contains(f.Size, {12.0F, 14.0F}))
            Assert.Equal(Word.WdLineSpacing.wdLineSpaceExactly, run.Run(Function() Document(run).Paragraphs(1).LineSpacingRule))
        End Using
    End Sub

    <Fact>
    Public Sub SuperReplaceReplacesInTheSelectionAndCopyPastesIt()
        Using run = Open("aa bb aa" & vbCr, 0, 5)
            run.Run(Function()
                        Dim page As New ScriptObjectWord()
                        ' Old is the text to find, _New the replacement, and Rex marks a regular
                        ' expression; only the selection 0 to 5, "aa bb", changes, which leaves "x
                        ' y aa".
                        page.SuperReplace("[{""Old"":""a+"",""_New"":""x"",""Rex"":true},{""Old"":""bb"",""_New"":""y"",""Rex"":false}]")
                        Document(run).Range(0, 3).Select()
                        ' Range(0, 3) is "x y"; it is copied and pasted at offset 6, just before
                        ' the paragraph mark, which gives "x y aax y".
                        page.CopySelect("text")
                        Document(run).Range(6, 6).Select()
                        page.Paste()
                        ' Offsets 4 to 6 select the untouched "aa", which GetText must return.
                        Document(run).Range(4, 6).Select()
                        Return True
                    End Function)
            Assert.Equal("x y aax y" & vbCr, Text(run))
            Assert.Equal("aa", run.Run(Function() CStr(New ScriptObjectWord().GetText())))
        End Using
    End Sub

    <Fact>
    Public Sub SuperReplaceByPatternLeavesTextThatDiffersInCase()
        Using run = Open("Ab ab" & vbCr)
            run.Run(Function()
                        ' The pattern a[b] replaces only the lower-case "ab", so the match is
                        ' case-sensitive and "Ab" stays as it is.
                        Call New ScriptObjectWord().SuperReplace("[{""Old"":""a[b]"",""_New"":""x"",""Rex"":true}]")
                        Return True
                    End Function)
            Assert.Equal("Ab x" & vbCr, Text(run))
        End Using
    End Sub

    ' The rules the jobs rest on.

    <Fact>
    Public Sub GatedJobsDoNothingWithoutTheirLicence()
        ' No Auth.Auths entry is set in this test, so every job called below has to refuse.
        Ini.Sets("401778306", "1", "{""401782974"":{""401782956"":10,""401782870"":10,""401782853"":10,""401782862"":10}}", "", True)
        Using run = Open("字" & vbCr)
            run.Press("Translation")
            Assert.Empty(run.Run(Function() Application.OpenForms.OfType(Of Translation)().ToList()))
            run.Run(Function()
                        Dim page As New ScriptObjectWord()
                        page.Auto2(1)
                        page.Tag(2, 1, 1, "甲", "宋体", True)
                        page.HandWrite("楷体", "12", 20)
                        Return True
                    End Function)
            Assert.Equal("字" & vbCr, Text(run))
            ' 72 points is one inch, the margin the document had before; a 10 mm preset applied by
            ' Auto2 would have made it about 28.35.
            Assert.Equal(72.0F, Document(run).PageSetup.TopMargin)
            Assert.True(HostRun.Told("没有使用此功能的授权。"))
        End Using
    End Sub

    <Fact>
    Public Sub TranslationNeedsAnEngineAndTagNeedsTheCaretOutsideATable()
        ' An empty app key leaves the translation engine unconfigured.
        Ini.Sets("Ini_Translation", "Ini_App_Key", "", "", True)
        Using run = Open("你好" & vbCr)
            Auth.Auths("翻译") = 1
            Auth.Auths("文字生成") = 1
            run.Press("Translation")
            Click(run, HostRun.Find(Of AntdUI.Button)(Window(run, "Translation"), "Button1"))
            Assert.True(HostRun.Told("翻译引擎没有配置"))
            run.Run(Function()
                        ' A 1×1 table added at offset 0 puts the caret inside a table, so Tag must
                        ' refuse and leave the text as table markers followed by "你好".
                        Document(run).Tables.Add(Document(run).Range(0, 0), 1, 1)
                        Call New ScriptObjectWord().Tag(2, 1, 1, "甲", "宋体", True)
                        Return True
                    End Function)
            Assert.True(HostRun.Told("光标在表格内"))
            Assert.Equal(Cell & Cell & "你好" & vbCr, Text(run))
        End Using
    End Sub

    <Fact>
    Public Sub IncrementalTranslationPutsTheTranslationsAfterTheText()
        Ini.Sets("Ini_Translation", "Ini_App_ID", "app", "", True)
        Ini.Sets("Ini_Translation", "Ini_App_Key", "key", "", True)
        ' Insertion mode 1 places all translations, in order, after the whole source text.
        Ini.Sets("Translation", "插入方式", 1, "", True)
        Using run = Open("你好" & vbCr & vbCr & "世界" & vbCr)
            Auth.Auths("翻译") = 1
            run.Press("Translation")
            Click(run, HostRun.Find(Of AntdUI.Button)(Window(run, "Translation"), "Button1"))
            ' The blank line is kept among the translations.
            Assert.True(run.Until(Function() Document(run).Paragraphs.Count = 6))
            Assert.Equal("你好" & vbCr & vbCr & "世界" & vbCr & "hello" & vbCr & vbCr & "world" & vbCr, Text(run))
        End Using
    End Sub

    <Fact>
    Public Sub TableSumsKeepADividendThatTheDivisorGoesInto()
        Using run = Open(String.Empty)
            run.Press("TableBuilderForm")
            Dim form = Window(run, "TableBuilderForm")
            ' The private DivisionOperands is reached by reflection, and sums passes it a pair of
            ' numbers and reads back the pair it returns as integers.
            Dim s5 = form.GetType().GetMethod("DivisionOperands", BindingFlags.NonPublic Or BindingFlags.Instance)
            Dim sums = Function(a As Integer, b As Integer) run.Run(Function() CType(s5.Invoke(form, {a, b}), IEnumerable).Cast(Of Object)().Select(Function(n) CInt(n)).ToArray())
            ' 3 goes into 6, so the pair is kept unchanged.
            Assert.Equal({6, 3}, sums(6, 3))
            ' 3 does not go into 8, so the pair is replaced, and the test expects {1, 2}.
            Assert.Equal({1, 2}, sums(8, 3))
        End Using
    End Sub
End Class
