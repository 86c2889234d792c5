' Exports every page of the active Word document as a rasterised image into a new PDF in a folder
' the user picks. Each page's enhanced metafile is drawn onto a white bitmap of fixed pixel size,
' saved as a temporary PNG, then loaded by PdfSharp and drawn across a PDF page sized from the
' bitmap's pixels and resolution. A progress window is updated for each page and closed in the
' Finally block. After saving, a toast is shown and a shell command containing the output path is
' run. The other method only shows a toast.
Imports Microsoft.Office.Interop.Word

Public Class WordFunctions
    ''' <summary>
    ''' Short edge of each page bitmap in pixels. The long edge is this times 1754/1240, so 3000
    ''' gives 4243.5…, which the Integer assignment rounds to 4244.
    ''' </summary>
    Private Shared ImageSize As Integer = 3000
    ''' <summary>
    ''' Resolution stamped on each bitmap, which sets the PDF page size. A 4244 px long edge at 300
    ''' dpi becomes 4244 × 72 / 300 ≈ 1018.6 pt.
    ''' </summary>
    Private Shared ImageDpi As Integer = 300

    '以PDF形式导出图片
    Public Shared Sub Word2ImagePdf()
        Dim canvas As System.Drawing.Graphics
        Dim Path As String
        Dim FBD As New System.Windows.Forms.FolderBrowserDialog
        Dim pageImage As System.Drawing.Image
        Dim page As PdfSharp.Pdf.PdfPage
        Path = String.Empty
        FBD.Description = StringTable.Lookup(401763117)
        FBD.ShowNewFolderButton = True
        If FBD.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ' Output path is the selected folder, two string-table pieces and the document name
            ' without extension. If the dialog is cancelled, nothing else runs.
            Path = FBD.SelectedPath & StringTable.Lookup(401771364) & IO.Path.GetFileNameWithoutExtension(WordApp.ActiveDocument.Name) & StringTable.Lookup(401739307)
            Try
                Loading.ShowLoading(StringTable.Lookup(401761498))

                Dim i As Integer ' 当前页面

                ' Pages is 1-based, so the loop runs from 1 to Count inclusive.
                With WordApp.ActiveDocument.ActiveWindow.ActivePane.Pages
                    Dim pdfDoc As New PdfSharp.Pdf.PdfDocument
                    For i = 1 To .Count
                        Loading.ShowLoading(String.Format(StringTable.Lookup(401761483), i))
                        ' EnhMetaFileBits is read late-bound, converted to a byte array and loaded
                        ' as a metafile Image.
                        pageImage = System.Drawing.Image.FromStream(New System.IO.MemoryStream(CType(CTypeDynamic(.Item(i).EnhMetaFileBits, GetType(Byte())), Byte())))
                        Dim bmpWidth As Integer
                        Dim bmpHeight As Integer
                        ' A page wider than tall is treated as landscape, so the long edge goes to
                        ' the width.
                        If pageImage.Width > pageImage.Height Then
                            bmpWidth = ImageSize * 1754 / 1240
                            bmpHeight = ImageSize
                        Else
                            bmpWidth = ImageSize
                            bmpHeight = ImageSize * 1754 / 1240
                        End If
                        Dim pageBitmap As New System.Drawing.Bitmap(bmpWidth, bmpHeight)
                        pageBitmap.SetResolution(ImageDpi, ImageDpi)
                        canvas = System.Drawing.Graphics.FromImage(pageBitmap)
                        Try
                            ' A new Bitmap starts transparent, so clearing to white gives the
                            ' saved PNG an opaque page background.
                            canvas.Clear(Drawing.Color.White)
                            ' The metafile is stretched to the full bitmap, whatever its own
                            ' aspect ratio.
                            canvas.DrawImage(pageImage, 0, 0, bmpWidth, bmpHeight)
                        Finally
                            If canvas IsNot Nothing Then canvas.Dispose()
                        End Try
                        Dim imFmt As System.Drawing.Imaging.ImageFormat = System.Drawing.Imaging.ImageFormat.Png
                        ' The page index in the name keeps each temporary PNG of one run distinct.
                        Dim tempFile As String = JalneVel.BKFile.CreateTempDir & StringTable.Lookup(401761518) & i & StringTable.Lookup(401793624)
                        pageBitmap.Save(tempFile, imFmt)
                        Dim pdfImage = PdfSharp.Drawing.XImage.FromFile(tempFile)

                        page = pdfDoc.AddPage()
                        ' Points = pixels × 72 / resolution the page was drawn at; for example,
                        ' 3000 px at 300 dpi gives 720 pt.
                        page.Width = pdfImage.PixelWidth * 72 / pageBitmap.HorizontalResolution
                        page.Height = pdfImage.PixelHeight * 72 / pageBitmap.VerticalResolution

                        Dim gfx As PdfSharp.Drawing.XGraphics = PdfSharp.Drawing.XGraphics.FromPdfPage(page)
                        gfx.DrawImage(pdfImage, 0, 0, page.Width, page.Height)
                        ' The PdfSharp image and both bitmaps are disposed before the temp file is
                        ' deleted.
                        pdfImage.Dispose()
                        pageBitmap.Dispose()
                        pageImage.Dispose()

                        IO.File.Delete(tempFile)
                    Next
                    Loading.ShowLoading(StringTable.Lookup(401761433))
                    ' The document is written once, after all pages are added.
                    pdfDoc.Save(Path)
                    pdfDoc.Close()
                    Loading.ShowLoading(StringTable.Lookup(401761456))
                    JalneVel.CToast.Success(StringTable.Lookup(401761445))
                    ' Runs a shell command built from the saved path between two string-table
                    ' pieces, with normal focus.
                    Shell(StringTable.Lookup(401783733) & Path & StringTable.Lookup(401800045), AppWinStyle.NormalFocus)
                End With
            Catch ex As Exception
                ' Errors are logged and the progress window closed. Finally closes it again on
                ' every path.
                JalneVel.Log.Err(ex, True)
                Loading.CloseLoading()
            Finally
                Loading.CloseLoading()
            End Try
        End If
    End Sub

    '导入PDF
    Public Shared Sub ImportPdf()
        ' Only shows a toast built from two string-table entries. No PDF is read here.
        ShowToast(StringTable.Lookup(401761372), StringTable.Lookup(401783296))
    End Sub

End Class
