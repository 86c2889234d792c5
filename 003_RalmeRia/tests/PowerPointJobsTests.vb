Imports System.Drawing
Imports System.IO
Imports JalneVel
Imports Microsoft.Office.Core
Imports RalmeRia
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

' Each PowerPoint job of the add-in, run in the example host on its sample presentation: a picture and a
' text box on slide 1, a rectangle and a group on slide 2.
Public Class PowerPointJobsTests
    ''' <summary>
    ''' The cast only succeeds when the HostRun was started with "PowerPoint"; ActivePresentation is
    ''' read on each call, so whichever presentation is active at that moment is the one returned.
    ''' </summary>
    Private Shared Function Deck(run As HostRun) As PowerPoint.Presentation
        Return CType(run.Host.App, PowerPoint.Application).ActivePresentation
    End Function

    ''' <summary>The colour at x, y (fractions of its width and height) of a slide or shape exported as a picture.</summary>
    Private Shared Function ColourAt(export As Action(Of String), x As Double, y As Double) As Integer
        ' The picture is loaded from a copy of the bytes in memory, so the temporary file can be
        ' deleted while the Bitmap is still open. A Bitmap opened on a file path would keep that
        ' file locked. For example, x = 0.5 on a 240-pixel-wide export samples column 120.
        Dim file = Path.GetTempFileName()
        export(file)
        Using picture As New Bitmap(New MemoryStream(IO.File.ReadAllBytes(file)))
            IO.File.Delete(file)
            Return picture.GetPixel(CInt(picture.Width * x), CInt(picture.Height * y)).ToArgb()
        End Using
    End Function

    ''' <summary>Clips slide 1's picture into across × down tiles with PPTImageClip and gives the tiles.</summary>
    Private Shared Function Clip(run As HostRun, across As Integer, down As Integer) As List(Of PowerPoint.Shape)
        ' The slide is fetched once on the window's thread, and the later polls read its Shapes
        ' through the same reference.
        Dim slide = run.Run(Function() Deck(run).Slides(1))
        ' The picture must already be selected when the button is pressed, because the clip window
        ' works on the current selection.
        run.Answering(Sub() slide.Shapes("Picture 1").Select())
        run.Press("PPTImageClip")
        ' The counts are set through the designer's properties rather than typed in. Single fails
        ' if no clip window, or more than one, is open.
        Dim button = run.Run(Function()
                                 Dim form = Application.OpenForms.OfType(Of PPTImageClip)().Single()
                                 HostRun.Find(Of AntdUI.InputNumber)(form, "InputNumberW").Value = across
                                 HostRun.Find(Of AntdUI.InputNumber)(form, "InputNumberH").Value = down
                                 Return HostRun.Find(Of AntdUI.Button)(form, "Button1")
                             End Function)
        run.Answering(Sub() button.PerformClick())
        ' The count is the slide's text box plus the tiles, with the picture itself gone: a 2 × 2
        ' clip leaves 5 shapes. The re-enabled button shows that the job has finished.
        Assert.True(run.Until(Function() slide.Shapes.Count = 1 + across * down AndAlso button.Enabled))
        ' Filtering on msoPicture drops the text box, so only the tiles come back, in the slide's
        ' shape order.
        Return run.Run(Function() slide.Shapes.Cast(Of PowerPoint.Shape)().Where(Function(s) s.Type = MsoShapeType.msoPicture).ToList())
    End Function

    <Fact>
    Public Sub ImageClipPutsTilesOfThePictureInItsPlace()
        Using run As New HostRun("PowerPoint")
            Dim tiles = Clip(run, 2, 2)
            ' The tiles come back row by row: top left, top right, bottom left, bottom right.
            ' Their lefts of 60 and 300 with a width of 240 put the picture at 60..540 across, and
            ' their tops of 60 and 240 with a height of 180 put it at 60..420 down.
            Assert.Equal({60.0F, 300.0F, 60.0F, 300.0F}, tiles.Select(Function(t) t.Left))
            Assert.Equal({60.0F, 60.0F, 240.0F, 240.0F}, tiles.Select(Function(t) t.Top))
            Assert.All(tiles, Sub(t) Assert.Equal({240.0F, 180.0F}, {t.Width, t.Height}))
            ' Each tile is exported on its own and sampled at its centre, so each tile must carry
            ' its own quarter of the sample picture, in the same row order.
            Dim colours = tiles.Select(Function(t) ColourAt(Sub(file) t.Export(file, PowerPoint.PpShapeFormat.ppShapeFormatPNG, 0, 0, PowerPoint.PpExportMode.ppRelativeToSlide), 0.5, 0.5))
            Assert.Equal({Color.Crimson, Color.SeaGreen, Color.RoyalBlue, Color.Gold}.Select(Function(c) c.ToArgb()), colours)
        End Using
    End Sub

    <Fact>
    Public Sub ImageClipCutsAcrossAndDownAsTheCountsSay()
        Using run As New HostRun("PowerPoint")
            ' 横向 2 and 纵向 3: two tiles across, three down.
            Dim tiles = Clip(run, 2, 3)
            ' Three rows share the picture's 360-point height, giving 120 each; two columns share
            ' its 480-point width, giving 240 each.
            Assert.All(tiles, Sub(t) Assert.Equal({240.0F, 120.0F}, {t.Width, t.Height}))
        End Using
    End Sub

    <Fact>
    Public Sub ImageClipWithoutAPictureTellsTheUserAndFreesItsButton()
        Using run As New HostRun("PowerPoint")
            ' A text box is selected instead of a picture, so the job has nothing to clip.
            run.Answering(Sub() Deck(run).Slides(1).Shapes("TextBox 2").Select())
            run.Press("PPTImageClip")
            Dim button = run.Run(Function() HostRun.Find(Of AntdUI.Button)(Application.OpenForms.OfType(Of PPTImageClip)().Single(), "Button1"))
            run.Answering(Sub() button.PerformClick())
            Assert.True(HostRun.Told("点选要等分拆分的图片"))
            ' The button is enabled again after the refusal, so the window can be used once more
            ' without reopening it.
            Assert.True(run.Run(Function() button.Enabled))
            ' The slide still holds its two shapes, the picture and the text box: nothing was
            ' added or removed.
            Assert.Equal(2, run.Run(Function() Deck(run).Slides(1).Shapes.Count))
        End Using
    End Sub
    <Fact>
    Public Sub PrototypeAppendsTheTemplateSlideFilledWithTheChosenSlides()
        ' The template is written to the same temporary path on every run.
        Dim template = Path.Combine(Path.GetTempPath(), "template.pptx")
        Using run As New HostRun("PowerPoint")
            Dim app = CType(run.Host.App, PowerPoint.Application)
            ' Pictures are numbered by their names and wrap around: Picture 3 and Picture 1 of two slides take the same one,
            ' Picture 2 the second.
            run.Answering(Sub()
                              ' The sample's path is read first, while it is still the
                              ' presentation that Deck returns.
                              Dim sample = Deck(run).FullName
                              Dim t = app.Presentations.Add()
                              Dim s = t.Slides.Add(1, PowerPoint.PpSlideLayout.ppLayoutBlank)
                              s.Shapes.AddTextbox(MsoTextOrientation.msoTextOrientationHorizontal, 0, 0, 300, 200).Name = "Picture 3"
                              s.Shapes.AddTextbox(MsoTextOrientation.msoTextOrientationHorizontal, 400, 0, 300, 200).Name = "Picture 1"
                              s.Shapes.AddTextbox(MsoTextOrientation.msoTextOrientationHorizontal, 0, 300, 300, 200).Name = "Picture 2"
                              t.SaveAs(template)
                              t.Close()
                              ' Reopening the sample with a window makes it the active
                              ' presentation again, so the following Deck calls reach it rather
                              ' than the template.
                              app.Presentations.Open(sample, MsoTriState.msoFalse, MsoTriState.msoFalse, MsoTriState.msoTrue)
                              Deck(run).Slides.Range(New Integer() {1, 2}).Select()
                          End Sub)
            ' The job reads the template's path from this setting, so it must be set before the
            ' button is pressed.
            Ini.Sets("PowerPoint", "PPTPath", template, "", True)
            run.Press("Prototype")
            Dim form = run.Run(Function() Application.OpenForms.OfType(Of Prototype)().Single())
            ' The window fills its list from the template after it opens, hence the wait until the
            ' list holds one item.
            Assert.True(run.Until(Function() HostRun.Find(Of ListView)(form, "ListView1").Items.Count = 1))
            ' The slides selected before the press are listed by number in the form's input.
            Assert.Equal("1,2", run.Run(Function() HostRun.Find(Of AntdUI.Input)(form, "Input1").Text))
            run.Answering(Sub() HostRun.Find(Of AntdUI.Button)(form, "Button2").PerformClick())
            Assert.True(run.Until(Function() HostRun.Find(Of AntdUI.Progress)(form, "Progress1").Value = 1))
            ' The filled template slide is appended after the sample's two slides, so it becomes
            ' slide 3.
            Dim slide = run.Run(Function() Deck(run).Slides(3))
            ' The appended slide keeps the template's shapes and names in the template's order.
            Assert.Equal({"Picture 3", "Picture 1", "Picture 2"}, run.Run(Function() slide.Shapes.Cast(Of PowerPoint.Shape)().Select(Function(s) s.Name).ToArray()))
            ' The same place in each shape, 30% across and down, shows slide 1's crimson quarter or slide 2's rectangle.
            Dim places = {New PointF(90, 60), New PointF(490, 60), New PointF(90, 360)}
            ' FromOle reads the value in PowerPoint's colour order, which is how the rectangle's
            ' fill on slide 2 is given.
            Dim slides = {Color.Crimson, Color.Crimson, ColorTranslator.FromOle(&HC47244)}.Select(Function(c) c.ToArgb())
            ' Dividing by 960 and 540 turns slide points into fractions of the export, so the
            ' result does not depend on the picture's size in pixels.
            Assert.Equal(slides, places.Select(Function(p) ColourAt(Sub(file) slide.Export(file, "png"), p.X / 960, p.Y / 540)))
            ' 单份 takes every slide in order, now three: Picture 1 and Picture 2 show slides 1 and 2 again.
            run.Answering(Sub()
                              HostRun.Find(Of AntdUI.Radio)(form, "Radio2").Checked = True
                              HostRun.Find(Of AntdUI.Button)(form, "Button2").PerformClick()
                          End Sub)
            ' The second run appends slide 4; it is done once the slide exists and the bar is full
            ' again.
            Assert.True(run.Until(Function() Deck(run).Slides.Count = 4 AndAlso HostRun.Find(Of AntdUI.Progress)(form, "Progress1").Value = 1))
            slide = run.Run(Function() Deck(run).Slides(4))
            ' Only Picture 1 and Picture 2 are checked. Picture 3 now takes the third slide, which
            ' is the first run's output.
            Assert.Equal(slides.Skip(1), places.Skip(1).Select(Function(p) ColourAt(Sub(file) slide.Export(file, "png"), p.X / 960, p.Y / 540)))
        End Using
    End Sub

    <Fact>
    Public Sub AWebPageTypesInsertsCopiesAndPastesOnTheSlide()
        Using run As New HostRun("PowerPoint")
            ' The object that the add-in's web pages script against is driven directly here, with
            ' no page loaded.
            Dim page As New ScriptObjectPPT
            ' The Shapes collection is fetched once, and later reads of it include the shapes that
            ' the script adds.
            Dim shapes = run.Run(Function() Deck(run).Slides(1).Shapes)
            ' Nothing selected, text goes into a new text box; a selected text box gets the text instead.
            run.Answering(Sub()
                              page.TypeText("你好")
                              page.InsertWebBrowser(320, 180, "https://example.org/")
                              shapes("TextBox 3").Select()
                              page.CopySelect()
                              page.Pasate()
                              page.TypeText("再见")
                          End Sub)
            Dim texts = run.Run(Function() shapes.Cast(Of PowerPoint.Shape)().Select(Function(s) If(s.HasTextFrame, s.TextFrame.TextRange.Text, s.Type.ToString())).ToArray())
            ' The fifth shape is the pasted copy. It takes 再见 because it is the selection after
            ' the paste, while the copied box keeps 你好.
            Assert.Equal({"msoPicture", "Slide one", "你好", "https://example.org/", "再见"}, texts)
        End Using
    End Sub
    <Fact>
    Public Sub UploadSendsThePresentationWithASlideAsCover()
        Dim uploads = Path.Combine(Path.GetTempPath(), "WebServices", "uploads")
        ' The upload folders already present are counted, so the later search skips that many in
        ' name order and finds this run's folder.
        Dim before = If(Directory.Exists(uploads), Directory.GetDirectories(uploads).Length, 0)
        Using run As New HostRun("PowerPoint")
            ' The permission is granted locally so that the button opens its window; HostRun's
            ' Dispose clears these grants again.
            Auth.Auths("Resource_Upload") = 1
            run.Press("Resource_Upload")
            Dim form = run.Run(Function() Application.OpenForms.OfType(Of UploadDoc)().Single())
            run.Answering(Sub()
                              HostRun.Find(Of AntdUI.Button)(form, "CopyButton").PerformClick()
                              HostRun.Find(Of AntdUI.Input)(form, "PathInput").Text = "example"
                              HostRun.Find(Of AntdUI.Button)(form, "PageButton").PerformClick()
                              HostRun.Find(Of AntdUI.Button)(form, "SubmitButton").PerformClick()
                          End Sub, "2")
            Dim stored As String = Nothing
            Assert.True(run.Until(Function()
                                       ' A folder counts as stored only once it holds fields.json;
                                       ' a folder without it is passed over.
                                       stored = If(Directory.Exists(uploads), Directory.GetDirectories(uploads).OrderBy(Function(d) d).Skip(before).FirstOrDefault(Function(d) File.Exists(Path.Combine(d, "fields.json"))), Nothing)
                                       Return stored IsNot Nothing
                                   End Function))
            Dim fields = Newtonsoft.Json.Linq.JObject.Parse(File.ReadAllText(Path.Combine(stored, "fields.json")))
            ' The title is the presentation's file name without its extension, and the attachment
            ' keeps the full name.
            Assert.Equal({"Sample", "example", "Sample.pptx"}, {CStr(fields("Title")), CStr(fields("Source")), CStr(fields("AttachmentName"))})
            ' The attachment must match the presentation file on disk byte for byte.
            Assert.Equal(File.ReadAllBytes(Deck(run).FullName), File.ReadAllBytes(Path.Combine(stored, "Sample.pptx")))
            ' The cover is slide 2, whose rectangle fills its top left.
            Dim cover = Path.Combine(stored, CStr(fields("File")))
            ' Here the export is a plain file copy of the stored cover, so ColourAt samples the
            ' picture exactly as it was uploaded.
            Assert.Equal(ColorTranslator.FromOle(&HC47244).ToArgb(), ColourAt(Sub(file) IO.File.Copy(cover, file, True), 0.2, 0.3))
        End Using
    End Sub
End Class
