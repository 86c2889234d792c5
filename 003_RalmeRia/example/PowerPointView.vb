Imports Microsoft.Office.Core
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

''' <summary>
''' PowerPoint's part: a stand-in presentation, its slides as a list (click, Ctrl or Shift+click selects
''' slides) and the slide shown drawn with its selection (click selects a shape, Ctrl+click adds one,
''' double-click selects a shape's text, a click beside the shapes selects nothing).
''' </summary>
Public Class PowerPointView
    Inherits DocumentView

    Private ReadOnly deckApp As New PowerPoint.Application()
    Private ReadOnly slideList As New ListBox With {.Dock = DockStyle.Left, .Width = 170, .SelectionMode = SelectionMode.MultiExtended, .IntegralHeight = False}
    Private ReadOnly canvas As New PictureBox With {.Dock = DockStyle.Fill, .BackColor = Color.DimGray}
    Private ReadOnly refresh As New Timer With {.Interval = 1000, .Enabled = True}
    Private picture As Image
    Private showing As Boolean

    Public Sub New()
        Me.Controls.Add(canvas)
        Me.Controls.Add(slideList)
        AddHandler slideList.SelectedIndexChanged, AddressOf SelectSlides
        AddHandler canvas.MouseDown, AddressOf SelectShape
        AddHandler canvas.Paint, AddressOf PaintSlide
        AddHandler canvas.Resize, Sub() canvas.Invalidate()
        ' The add-in's windows change the slides while they are open, so the view is drawn again each second.
        AddHandler refresh.Tick, Sub() ShowDocument()
        AddHandler Disposed, Sub() refresh.Dispose()
        MakeSample()
        Text = deckApp.ActivePresentation.Name
    End Sub

    Public Overrides ReadOnly Property App As Object
        Get
            Return deckApp
        End Get
    End Property

    Public Overrides ReadOnly Property ProgId As String
        Get
            Return "RalmeRia.PowerPoint"
        End Get
    End Property

    Public Overrides ReadOnly Property RibbonId As String
        Get
            Return "Microsoft.PowerPoint.Presentation"
        End Get
    End Property

    ''' <summary>
    ''' The presentation the host starts with, saved so that it has a file: a picture of four colours and
    ''' a text box on slide 1; a rectangle with text and a group of two rectangles on slide 2.
    ''' </summary>
    Private Sub MakeSample()
        Dim deck = deckApp.Presentations.Add()
        Dim file = IO.Path.GetTempFileName()
        Using quarters As New Bitmap(320, 240), g = Graphics.FromImage(quarters)
            g.Clear(Color.Gold)
            g.FillRectangle(Brushes.Crimson, 0, 0, 160, 120)
            g.FillRectangle(Brushes.SeaGreen, 160, 0, 160, 120)
            g.FillRectangle(Brushes.RoyalBlue, 0, 120, 160, 120)
            quarters.Save(file, Imaging.ImageFormat.Png)
        End Using
        Dim first = deck.Slides.Add(1, PowerPoint.PpSlideLayout.ppLayoutBlank)
        first.Shapes.AddPicture(file, MsoTriState.msoFalse, MsoTriState.msoTrue, 60, 60, 480, 360)
        first.Shapes.AddTextbox(MsoTextOrientation.msoTextOrientationHorizontal, 580, 60, 320, 120).TextFrame.TextRange.Text = "Slide one"
        IO.File.Delete(file)
        Dim second = deck.Slides.Add(2, PowerPoint.PpSlideLayout.ppLayoutBlank)
        second.Shapes.AddShape(MsoAutoShapeType.msoShapeRectangle, 60, 60, 420, 300).TextFrame.TextRange.Text = "Frame"
        second.Shapes.AddShape(MsoAutoShapeType.msoShapeRectangle, 540, 60, 160, 140)
        second.Shapes.AddShape(MsoAutoShapeType.msoShapeRectangle, 740, 60, 160, 140)
        second.Shapes.Range(New String() {"Rectangle 2", "Rectangle 3"}).Group()
        deck.SaveAs(IO.Path.Combine(IO.Path.GetTempPath(), "Sample.pptx"))
    End Sub

    ''' <summary>Shows the slides, the slide shown as the presentation draws it, and the selection.</summary>
    Public Overrides Sub ShowDocument()
        showing = True
        Dim window = deckApp.ActiveWindow
        Dim slides = deckApp.ActivePresentation.Slides.Cast(Of PowerPoint.Slide)()
        Dim items = slides.Select(Function(s) $"{If(s Is window.View.Slide, "▶ ", "   ")}Slide {s.SlideNumber} ({s.Shapes.Count} shapes)").ToArray()
        If Not items.SequenceEqual(slideList.Items.Cast(Of String)()) Then
            slideList.Items.Clear()
            slideList.Items.AddRange(items)
        End If
        Dim selected = If(window.Selection.Type = PowerPoint.PpSelectionType.ppSelectionSlides, window.Selection.SlideRange.Cast(Of PowerPoint.Slide)().Select(Function(s) s.SlideIndex - 1).ToList(), New List(Of Integer))
        If Not selected.SequenceEqual(slideList.SelectedIndices.Cast(Of Integer)()) Then
            slideList.ClearSelected()
            selected.ForEach(Sub(i) slideList.SetSelected(i, True))
        End If
        picture?.Dispose()
        picture = Nothing
        If window.View.Slide IsNot Nothing Then
            Dim file = IO.Path.GetTempFileName()
            window.View.Slide.Export(file, "png")
            picture = New Bitmap(New IO.MemoryStream(IO.File.ReadAllBytes(file)))
            IO.File.Delete(file)
        End If
        canvas.Invalidate()
        showing = False
    End Sub

    ''' <summary>Where the slide is drawn on the canvas, and how many pixels a point is there.</summary>
    Private Function Place(ByRef scale As Single) As RectangleF
        Dim page = deckApp.ActivePresentation.PageSetup
        scale = Math.Min((canvas.Width - 20) / page.SlideWidth, (canvas.Height - 20) / page.SlideHeight)
        Return New RectangleF((canvas.Width - page.SlideWidth * scale) / 2, (canvas.Height - page.SlideHeight * scale) / 2, page.SlideWidth * scale, page.SlideHeight * scale)
    End Function

    Private Sub PaintSlide(sender As Object, e As PaintEventArgs)
        If picture Is Nothing Then Return
        Dim scale As Single
        Dim area = Place(scale)
        e.Graphics.DrawImage(picture, area)
        Dim selection = deckApp.ActiveWindow.Selection
        If selection.Type <> PowerPoint.PpSelectionType.ppSelectionShapes AndAlso selection.Type <> PowerPoint.PpSelectionType.ppSelectionText Then Return
        Using pen As New Pen(If(selection.Type = PowerPoint.PpSelectionType.ppSelectionText, Color.DarkOrange, Color.Red), 2) With {.DashStyle = Drawing2D.DashStyle.Dash}
            For Each shape As PowerPoint.Shape In selection.ShapeRange
                e.Graphics.DrawRectangle(pen, area.X + shape.Left * scale, area.Y + shape.Top * scale, shape.Width * scale, shape.Height * scale)
            Next
        End Using
    End Sub

    ''' <summary>Selects the topmost shape under the mouse, its text on a double-click, or nothing.</summary>
    Private Sub SelectShape(sender As Object, e As MouseEventArgs)
        Dim slide = deckApp.ActiveWindow.View.Slide
        If slide Is Nothing Then Return
        Dim scale As Single
        Dim area = Place(scale)
        Dim x = (e.X - area.X) / scale, y = (e.Y - area.Y) / scale
        Dim hit = slide.Shapes.Cast(Of PowerPoint.Shape)().LastOrDefault(Function(s) x >= s.Left AndAlso x <= s.Left + s.Width AndAlso y >= s.Top AndAlso y <= s.Top + s.Height)
        If hit Is Nothing Then
            deckApp.ActiveWindow.Selection.Unselect()
        ElseIf e.Clicks = 2 AndAlso hit.HasTextFrame Then
            hit.TextFrame.TextRange.Select()
        Else
            hit.Select(If((ModifierKeys And Keys.Control) = Keys.Control, MsoTriState.msoFalse, MsoTriState.msoTrue))
        End If
        ShowDocument()
    End Sub

    Private Sub SelectSlides(sender As Object, e As EventArgs)
        If showing OrElse slideList.SelectedIndices.Count = 0 Then Return
        deckApp.ActivePresentation.Slides.Range(slideList.SelectedIndices.Cast(Of Integer)().Select(Function(i) i + 1).ToArray()).Select()
        ShowDocument()
    End Sub
End Class
