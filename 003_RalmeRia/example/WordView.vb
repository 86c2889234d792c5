Imports Word = Microsoft.Office.Interop.Word

''' <summary>
''' Word's part: a stand-in document whose text and selection a box shows and edits (a paragraph mark is
''' a line break, a table's end marks are ¤), its pages drawn beside it, opened from and saved to the
''' stand-in's own files.
''' </summary>
Public Class WordView
    Inherits DocumentView

    Private ReadOnly wordApp As New Word.Application()
    Private ReadOnly box As New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .AcceptsReturn = True, .HideSelection = False,
        .ScrollBars = ScrollBars.Vertical, .Font = New Font(FontFamily.GenericSansSerif, 12)}
    Private ReadOnly pages As New FlowLayoutPanel With {.Dock = DockStyle.Right, .Width = 340, .AutoScroll = True,
        .FlowDirection = FlowDirection.TopDown, .WrapContents = False}
    Private ReadOnly bar As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True}
    Private ReadOnly statusLine As New Label With {.AutoSize = True, .Margin = New Padding(8)}
    Private ReadOnly timer As New Timer With {.Interval = 500}
    Private drawn As String
    Private showing As Boolean

    Public Sub New()
        Text = wordApp.ActiveDocument.Name
        Me.Controls.Add(box)
        Me.Controls.Add(pages)
        Me.Controls.Add(bar)
        bar.Controls.Add(Command("Open…", Sub()
                                              Using dialog As New OpenFileDialog
                                                  If dialog.ShowDialog() = DialogResult.OK Then wordApp.Documents.Open(dialog.FileName)
                                              End Using
                                          End Sub))
        bar.Controls.Add(Command("Save…", Sub()
                                              Using dialog As New SaveFileDialog
                                                  If dialog.ShowDialog() = DialogResult.OK Then wordApp.ActiveDocument.SaveAs(dialog.FileName)
                                              End Using
                                          End Sub))
        bar.Controls.Add(statusLine)
        AddHandler box.TextChanged, AddressOf StoreText
        AddHandler box.KeyUp, Sub() SelectText()
        AddHandler box.MouseUp, Sub() SelectText()
        AddHandler box.Leave, Sub() SelectText()
        ' A window of the add-in may change the document while the host waits: it is shown again when it has changed.
        AddHandler timer.Tick, Sub()
                                   If Signature() <> drawn Then ShowDocument()
                               End Sub
        AddHandler Disposed, Sub() timer.Dispose()
        timer.Start()
    End Sub

    Public Overrides ReadOnly Property App As Object
        Get
            Return wordApp
        End Get
    End Property

    Public Overrides ReadOnly Property ProgId As String
        Get
            Return "RalmeRia.Word"
        End Get
    End Property

    Public Overrides ReadOnly Property RibbonId As String
        Get
            Return "Microsoft.Word.Document"
        End Get
    End Property

    Private Function Command(label As String, action As Action) As Button
        Dim button As New Button With {.Text = label, .AutoSize = True}
        AddHandler button.Click, Sub()
                                     action()
                                     ShowDocument()
                                 End Sub
        Return button
    End Function

    ''' <summary>The document's text as the box shows it; the last paragraph mark, which nothing passes, is left out.</summary>
    Private Function Shown() As String
        Dim text = wordApp.ActiveDocument.Content.Text
        Return text.Remove(text.Length - 1).Replace(vbCr, vbLf).Replace(ChrW(7), "¤")
    End Function

    Private Function Signature() As String
        Dim document = wordApp.ActiveDocument
        Dim selection = wordApp.Selection.Range
        Return String.Join("|", Shown(), selection.Start, selection.End, document.FullName, wordApp.StatusBar, document.PageSetup.Orientation,
                           document.PageSetup.TopMargin, document.PageSetup.BottomMargin, document.PageSetup.LeftMargin, document.PageSetup.RightMargin)
    End Function

    ''' <summary>Shows the text, the selection and the pages as they are now, and the status bar.</summary>
    Public Overrides Sub ShowDocument()
        showing = True
        Dim document = wordApp.ActiveDocument
        If box.Text <> Shown() Then box.Text = Shown()
        Dim selection = wordApp.Selection.Range
        box.Select(selection.Start, selection.End - selection.Start)
        For Each picture In pages.Controls.OfType(Of PictureBox)().ToList()
            picture.Image.Dispose()
            picture.Dispose()
        Next
        Dim all = document.ActiveWindow.ActivePane.Pages
        For i = 1 To all.Count
            Dim image = Drawing.Image.FromStream(New IO.MemoryStream(CType(all(i).EnhMetaFileBits, Byte())))
            pages.Controls.Add(New PictureBox With {.Image = image, .SizeMode = PictureBoxSizeMode.Zoom, .BorderStyle = BorderStyle.FixedSingle,
                .Size = New Size(300, 300 * image.Height \ image.Width)})
        Next
        statusLine.Text = $"{document.FullName} · {all.Count} page(s) · {wordApp.StatusBar}"
        drawn = Signature()
        showing = False
    End Sub

    ''' <summary>Puts what the user typed in place of the text it replaced.</summary>
    Private Sub StoreText(sender As Object, e As EventArgs)
        If showing Then Return
        Dim before = Shown(), after = box.Text, same = 0, sameEnd = 0
        Do While same < before.Length AndAlso same < after.Length AndAlso before(same) = after(same)
            same += 1
        Loop
        Do While sameEnd < before.Length - same AndAlso sameEnd < after.Length - same AndAlso before(before.Length - 1 - sameEnd) = after(after.Length - 1 - sameEnd)
            sameEnd += 1
        Loop
        wordApp.ActiveDocument.Range(same, before.Length - sameEnd).Text = after.Substring(same, after.Length - same - sameEnd).Replace(vbLf, vbCr)
    End Sub

    ''' <summary>Selects in the document what the user selected in the box.</summary>
    Private Sub SelectText()
        If Not showing Then wordApp.ActiveDocument.Range(box.SelectionStart, box.SelectionStart + box.SelectionLength).Select()
    End Sub
End Class
