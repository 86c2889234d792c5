' Exports pages of the active Word document as image files. Load fills the folder box from the
' document's path and selects the first format. The radio buttons and the page box set saveType,
' which the export click reads to choose between every page and a typed page list. The click
' copies resolution, width and format into the fields and creates a subfolder with a formatted
' current time in its name. It then calls PageExport once per page, which draws that page's
' metafile onto a white bitmap and saves it.
Imports System.Drawing.Imaging
Imports System.IO
Imports Microsoft.VisualBasic.CompilerServices
Imports JalneVel

Friend Class PageExportForm
    Dim savePath = String.Empty '保存路径
    ''' <summary>
    ''' True exports every page and False only the numbers in PagesTextBox. The radio and text box
    ''' handlers keep it in step.
    ''' </summary>
    Dim saveType = True '保存方式：自动创建文件夹
    ''' <summary>
    ''' The destination for the current export. It is rebuilt on each click from FolderTextBox and
    ''' then extended with the subfolder name.
    ''' </summary>
    Dim saveFullPath
    Dim saveDpi = 150 '分辨率
    ''' <summary>
    ''' Pixel length of the image's shorter side. PageExport derives the longer side from it.
    ''' </summary>
    Dim saveWidth = 1280 '宽度
    Dim saveImageType = StringTable.Lookup(401744478)

    Private Sub PageExportForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Length > 1 skips a document with an empty path, such as one never saved, so the folder
        ' box then stays blank.
        If WordApp.ActiveDocument.Path.Length > 1 Then
            savePath = WordApp.ActiveDocument.Path
            FolderTextBox.Text = savePath
        End If
        FormatComboBox.SelectedIndex = 0
    End Sub

    Private Sub BrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseButton.Click
        FolderDialog.Description = StringTable.Lookup(401744773)
        ' Starts the dialog in the document's folder when Load found one. Otherwise it opens at
        ' the Desktop root.
        If savePath.Length > 1 Then FolderDialog.SelectedPath = WordApp.ActiveDocument.Path
        FolderDialog.RootFolder = Environment.SpecialFolder.Desktop
        FolderDialog.ShowNewFolderButton = True
        'set..save path
        If FolderDialog.ShowDialog() = DialogResult.OK Then FolderTextBox.Text = FolderDialog.SelectedPath
    End Sub

    Private Sub AllPagesRadio_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AllPagesRadio.CheckedChanged
        saveType = True
    End Sub
    Private Sub SelectedPagesRadio_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectedPagesRadio.CheckedChanged
        saveType = False
    End Sub

    Private Sub PagesTextBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PagesTextBox.Click
        ' Clicking into the page box switches to selected-page mode, so typed numbers are used
        ' without a separate radio click.
        SelectedPagesRadio.Checked = True
        AllPagesRadio.Checked = False
        saveType = False
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportButton.Click
        ' Nothing is exported unless Auth.getAccess grants access.
        If Auth.getAccess(StringTable.Lookup(401794458), True) Then
            saveFullPath = FolderTextBox.Text & StringTable.Lookup(401771364)

            ' The full-width comma is turned into an ASCII comma so either one separates page
            ' numbers; empty entries are dropped, so an empty box gives no page.
            Dim tempStr() As String = PagesTextBox.Text.Replace("，"c, ","c).Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)

            ' These go into untyped fields, so the text is turned into numbers only where
            ' PageExport uses them.
            saveDpi = ResolutionTextBox.Text
            saveWidth = SizeTextBox.Text
            saveImageType = FormatComboBox.SelectedItem

            ' The chosen folder must exist before a subfolder is made inside it. Otherwise a toast
            ' is shown and the export stops.
            If FolderTextBox.Text = String.Empty Or Not Directory.Exists(saveFullPath) Then
                ShowToast(StringTable.Lookup(401744813), StringTable.Lookup(401783296))
                Return
            End If

            Dim i As Integer

            If saveType Then
                '导出所有页面
                saveFullPath = saveFullPath & WordApp.ActiveDocument.Name & StringTable.Lookup(401788607) & Format(Now(), StringTable.Lookup(401788578)) & StringTable.Lookup(401771364)
                If Directory.Exists(saveFullPath) = False Then MkDir(saveFullPath)
                Dim pagecount = WordApp.ActiveDocument.ActiveWindow.ActivePane.Pages.Count
                For i = 1 To pagecount
                    PageExport(i)
                Next
            Else
                '导出单独页面
                If tempStr.Length > 0 Then
                    ' This name cuts the document name at the last occurrence of a looked-up
                    ' string. A subfolder is made only when at least one page number was typed.
                    saveFullPath = saveFullPath & Strings.Left(WordApp.ActiveDocument.Name, InStrRev(WordApp.ActiveDocument.Name, StringTable.Lookup(401780374)) - 1) & StringTable.Lookup(401788607) & Format(Now(), StringTable.Lookup(401788578)) & StringTable.Lookup(401771364)
                    If Directory.Exists(saveFullPath) = False Then MkDir(saveFullPath)
                End If
                For Each strItem As String In tempStr
                    ' Entries are passed as text and reach Pages.Item through late binding without
                    ' conversion.
                    PageExport(strItem)
                Next
            End If
            ' The folder is opened once, after the last page, when a page was exported.
            If saveType OrElse tempStr.Length > 0 Then Process.Start(saveFullPath)
        End If
    End Sub

    Private Sub PageExport(ByVal pageNumber)
        WordApp.StatusBar = StringTable.Lookup(401744730) & pageNumber & StringTable.Lookup(401744761)
        ' EnhMetaFileBits returns the page as metafile bytes, and Image.FromStream loads them as
        ' an image that can be drawn at any size.
        Dim page As Image = Image.FromStream(New MemoryStream(CType(CTypeDynamic(WordApp.ActiveDocument.ActiveWindow.ActivePane.Pages.Item(pageNumber).EnhMetaFileBits, GetType(Byte())), Byte())))

        '根据分辨率计算实际大小
        Dim imgWidth, imgHeight As Integer
        ' Orientation follows the metafile's shape. With saveWidth 1280, a portrait page is 1280 x
        ' 1811, since 1280 * 1754 / 1240 ≈ 1810.6 is rounded. A landscape page is 1811 x 1280.
        If page.Width > page.Height Then
            imgWidth = saveWidth * 1754 / 1240
            imgHeight = saveWidth
        Else
            imgWidth = saveWidth
            imgHeight = saveWidth * 1754 / 1240
        End If


        '创建bmp图片
        Dim bit As New Bitmap(imgWidth, imgHeight)
        '设置分辨率
        bit.SetResolution(saveDpi, saveDpi)
        ' The white fill comes first, so areas the metafile leaves undrawn come out white instead
        ' of keeping the new bitmap's transparent pixels.
        Using g As Graphics = Graphics.FromImage(bit)
            '使用白色背景填充
            g.Clear(Color.White)
            '绘制Word图片
            g.DrawImage(page, 0, 0, imgWidth, imgHeight)
        End Using

        '指定保存格式
        Dim imageType As ImageFormat = ImageFormat.Jpeg
        ' A value that matches none of the cases keeps the JPEG default set above.
        Select Case saveImageType
            Case StringTable.Lookup(401744478)
                imageType = ImageFormat.Jpeg
            Case StringTable.Lookup(401786970)
                imageType = ImageFormat.Png
            Case StringTable.Lookup(401744860)
                imageType = ImageFormat.Gif
            Case StringTable.Lookup(401744838)
                imageType = ImageFormat.Bmp
        End Select
        'Save
        Dim fileName = NewLateBinding.LateGet(Nothing, GetType(String), StringTable.Lookup(401792405), New Object() {saveFullPath & StringTable.Lookup(401744739) & saveImageType, pageNumber}, Nothing, Nothing, Nothing)
        bit.Save(fileName, imageType)
        ' Both images are released after each page, so a long export does not keep every page's
        ' bitmap in memory.
        bit.Dispose()
        page.Dispose()
    End Sub
End Class
