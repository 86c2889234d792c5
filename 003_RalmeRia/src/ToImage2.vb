' Exports pages of the active Word document as image files. ExportPages stores its arguments in
' shared fields, asks for a target folder, creates a subfolder there and renders pages in parallel
' through ToImgS, which reads those fields. Each page's enhanced metafile is scaled onto a white
' bitmap and saved as page number plus extension. ExportPages must fill the shared fields before
' ToImgS runs, and a new call replaces them.
Imports System.Drawing.Imaging
Imports System.IO
Imports Microsoft.Office.Interop.Word

Friend NotInheritable Class ToImage2
    ''' <summary>
    ''' These fields hold one export's settings at a time; ToImgS reads them from parallel worker
    ''' threads.
    ''' </summary>
    Private Shared vType As Object
    Private Shared vPageList As Object
    Private Shared vRes As Object
    Private Shared v宽 As Object
    Private Shared v格式 As Object
    Private Shared vPath As Object
    Private Shared vPages As Object

    Public Shared Sub ExportPages(pageType, pages, dpi, width, extension)
        Try
            vType = pageType
            vPageList = pages
            vRes = dpi
            v宽 = width
            v格式 = extension
            ' If the folder dialog is cancelled, ds is Nothing and nothing is exported.
            Dim ds = CreateObject("Shell.Application").BrowseForFolder(0, "请选择图片保存位置", 0, "")
            If ds Is Nothing Then
                vPath = String.Empty
                Return
            End If
            vPath = Replace(ds.Self.Path, "\", "\")
            ' Each run gets a new folder named from the document name and the current time, so
            ' runs don't overwrite each other.
            vPath = vPath & "\" & Module1.WordApp.ActiveDocument.Name & "_" & Format(Now, "yyyyMMdd_HHmmss") & "\"
            If Not IO.Directory.Exists(vPath) Then MkDir(vPath)
            vPages = Module1.WordApp.ActiveDocument.ActiveWindow.ActivePane.Pages
            JalneVel.TimeTracker.StartTime()
            If pageType = 1 Then
                ' Pages are 1-based and the upper bound of Parallel.For is exclusive, so the +1
                ' includes the last page.
                Parallel.For(1, JalneVel.BKMath.Str2Int(vPages.Count) + 1, Sub(pageNumber)
                                                                               ToImgS(pageNumber)
                                                                           End Sub)
            Else
                ' Otherwise pages holds page numbers separated by carriage returns, and each one
                ' is passed as text to the Pages indexer.
                Parallel.ForEach(CType(pages.Split(Chr(13)), String()), Sub(pageNumber)
                                                                        ToImgS(pageNumber)
                                                                    End Sub)
            End If
            Dim t = JalneVel.TimeTracker.EndTime
            JalneVel.CToast.Success($"图片已导出，用时 {t} 秒")
            Process.Start(vPath)
        Catch ex As Exception
            JalneVel.Log.Err(ex, True)
        End Try
    End Sub

    Private Shared Sub ToImgS(pageNumber)
        Try
            Module1.WordApp.StatusBar = "开始导出第" & pageNumber & "页"
            '使用 EnhMetaFileBits
            Dim img As Image = Nothing
            Dim metafileStream As Stream = New MemoryStream(CType(CTypeDynamic(CType(vPages(pageNumber), Page).EnhMetaFileBits, GetType(Byte())), Byte()))
            img = Image.FromStream(metafileStream)
            Dim ht, wd As Integer
            ' The short side is v宽 and the long side is v宽×1754/1240, so 1240 gives 1240×1754 for
            ' portrait and 1754×1240 for landscape.
            If img.Width > img.Height Then
                wd = v宽 * 1754 / 1240
                ht = v宽
            Else
                wd = v宽
                ht = v宽 * 1754 / 1240
            End If
            Dim pageBitmap As New Bitmap(wd, ht)
            ' This sets only the DPI metadata; the pixel size is fixed above.
            pageBitmap.SetResolution(vRes, vRes)
            Using canvas As Graphics = Graphics.FromImage(pageBitmap)
                canvas.Clear(Color.White)
                canvas.DrawImage(img, 0, 0, wd, ht)
            End Using

            ' An extension not listed below falls back to JPEG, while the file name still uses the
            ' given extension.
            Dim iFormat As Imaging.ImageFormat = Imaging.ImageFormat.Jpeg
            Select Case v格式
                Case ".jpg"
                    iFormat = Imaging.ImageFormat.Jpeg
                Case ".png"
                    iFormat = Imaging.ImageFormat.Png
                Case ".gif"
                    iFormat = Imaging.ImageFormat.Gif
                Case ".bmp"
                    iFormat = Imaging.ImageFormat.Bmp
            End Select
            ' Written through a file stream, which finds the folder by the same path as MkDir did.
            Using target = IO.File.Create(String.Format(vPath & "\{0}" & v格式, pageNumber))
                pageBitmap.Save(target, iFormat)
            End Using
            pageBitmap.Dispose()
            img.Dispose()
            metafileStream.Dispose()
        Catch ex As Exception
            ' A failing page is logged without stopping the other pages.
            JalneVel.Log.Err(ex, True)
        End Try
    End Sub

End Class
