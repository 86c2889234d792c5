' Loads the program's settings from an INI store through Ini.Gets into this form's text boxes,
' radio buttons, check boxes and a grid of work types, and writes each edit straight back through
' Ini.Sets from the change handlers. SettingsForm_Load fills the controls in a fixed order;
' because filling a box or radio raises its change handler, loading also rewrites the loaded
' values. The grid is filled from TypeSet.GetTypes(False), and its first rows are partly locked
' and cannot be deleted. The grid is saved only when ExportButton is clicked, as one delimited
' string under a single key.
Imports JalneVel

Friend NotInheritable Class SettingsForm
    ''' <summary>
    ''' Each pair is (row index, column index) of a grid cell that _WorkInit makes read-only and
    ''' grey. Rows 0 to 2 lock columns 0 and 1, and rows 3 to 5 lock only column 0, so the grid must
    ''' have at least six rows.
    ''' </summary>
    Private LockedCells(,) As Integer = {{0, 0}, {0, 1}, {1, 0}, {1, 1}, {2, 0}, {2, 1}, {3, 0}, {4, 0}, {5, 0}}

    Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' 载入窗体
    ''' </summary>
    Private Sub SettingsForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        '个人信息
        PathBox.Text = Ini.Gets(文件名_软件设置, 键名_个人UCN, "", "", "")
        '字体设置初始化
        _设置字体初始化()
        '默认路径
        _改变默认路径()
        '载入工作内容表格
        _WorkInit()
        '设置正文字体和表格内字体选项
        FillFontColumns()
        ' The header height of 27 is passed through DpiScaling.ScaleValue rather than set
        ' directly.
        GridView.ColumnHeadersHeight = DpiScaling.ScaleValue(27)
    End Sub

    ''' <summary>
    ''' 设置内容增加字体
    ''' </summary>
    Private Sub FillFontColumns()
        ' Every installed font family name is added to both combo columns, in the order
        ' InstalledFontCollection returns them. This runs after _WorkInit has already put values
        ' into the grid.
        Dim f1 As DataGridViewComboBoxColumn = GridView.Columns("TypeColumn")
        Dim f2 As DataGridViewComboBoxColumn = GridView.Columns("GroupColumn")
        Dim iFontCollection As System.Drawing.Text.InstalledFontCollection
        Dim arrayFondsFamily() As FontFamily
        iFontCollection = New System.Drawing.Text.InstalledFontCollection
        arrayFondsFamily = iFontCollection.Families
        Dim b As Integer
        Dim f As FontFamily
        For b = 0 To arrayFondsFamily.Length - 1
            f = arrayFondsFamily(b)
            f1.Items.Add(f.Name)
            f2.Items.Add(f.Name)
        Next
    End Sub

    ''' <summary>
    ''' 初始化工作内容表格
    ''' </summary>
    Private Sub _WorkInit()
        ' The loop stops at length - 2, so the last entry of workArr never becomes a row. Row a is
        ' written right after Rows.Add, which assumes the grid held no rows before.
        Dim workArr = TypeSet.GetTypes(False)
        If workArr.length > 0 Then
            For a = 0 To workArr.length - 2
                With GridView
                    .Rows.Add()
                    .Rows(a).Cells(0).Value = workArr(a).Name
                    .Rows(a).Cells(1).Value = workArr(a).Reg
                    .Rows(a).Cells(2).Value = workArr(a).NameEast
                    .Rows(a).Cells(3).Value = workArr(a).NameOther
                    .Rows(a).Cells(4).Value = workArr(a).Size
                    .Rows(a).Cells(5).Value = workArr(a).LineHeight
                    .Rows(a).Cells(6).Value = workArr(a).Bold
                    .Rows(a).Cells(7).Value = workArr(a).Italic
                    ' Align 0, 1 and 2 each map to their own fixed text, and any other value maps
                    ' to the fourth text.
                    Select Case workArr(a).Align
                        Case 0
                            .Rows(a).Cells(8).Value = "是"
                        Case 1
                            .Rows(a).Cells(8).Value = "否"
                        Case 2
                            .Rows(a).Cells(8).Value = "ai插入暂存文件"
                        Case Else
                            .Rows(a).Cells(8).Value = "在其他路径但兼容计算机"
                    End Select
                    .Rows(a).Cells(9).Value = workArr(a).Indent
                End With
            Next
            ' The upper bound 8 matches the 9 pairs in LockedCells.
            For b = 0 To 8
                Me.GridView.Rows(LockedCells(b, 0)).Cells(LockedCells(b, 1)).ReadOnly = True
                Me.GridView.Rows(LockedCells(b, 0)).Cells(LockedCells(b, 1)).Style.BackColor = Color.LightGray
            Next
        End If
    End Sub

    Private Sub _GetSetFile(head As String,
                            tb As TextBox,
                            cb As ComboBox,
                            tb2 As TextBox,
                            tb3 As TextBox,
                            cbx1 As CheckBox,
                            cbx2 As CheckBox,
                            Arr() As String)
        ' Every key is head followed by a fixed key name, and Arr(0) to Arr(5) give the defaults
        ' in the order the six settings are read.
        tb.Text = Ini.Gets(文件名_软件设置, head & 键名_软件设置_自定文字, Arr(0), "", "")
        Dim 自定文字表格内字体 = Ini.Gets(文件名_软件设置, head & 键名_软件设置_自定文字表格内字体, Arr(1), "", "")
        Dim ab%, ii%
        ab = 0
        ii = 0
        Dim iFontCollection As System.Drawing.Text.InstalledFontCollection
        Dim arrayFondsFamily() As FontFamily
        iFontCollection = New System.Drawing.Text.InstalledFontCollection
        arrayFondsFamily = iFontCollection.Families
        For Each font As FontFamily In arrayFondsFamily
            cb.Items.Add(font.Name)
            If font.Name = 自定文字表格内字体 Then
                ii = ab
            End If
            ab = ab + 1
        Next
        ' If the stored font name matches no installed family, ii stays 0 and the first family is
        ' selected. If several names match, the last one wins.
        cb.SelectedIndex = ii
        tb2.Text = Ini.Gets(文件名_软件设置, head & 键名_软件设置_自定文字字号, Arr(2), "", "")
        tb3.Text = Ini.Gets(文件名_软件设置, head & 键名_软件设置_自定文字段前间距, Arr(3), "", "")
        ' The check boxes are only ever set to checked here, and only when the stored value
        ' converts to exactly 1. CType throws if the value is not numeric.
        Dim a As Double = CType(Ini.Gets(文件名_软件设置, head & 键名_软件设置_自定文字页面外留白, Arr(4), "", ""), Double)
        If a = 1 Then
            cbx1.Checked = True
        End If
        Dim a2 As Double = CType(Ini.Gets(文件名_软件设置, head & 键名_软件设置_自定文字保持表格宽, Arr(5), "", ""), Double)
        If a2 = 1 Then
            cbx2.Checked = True
        End If
    End Sub

    Private Sub _设置字体初始化()
        ' Only a stored value of exactly 1 selects mode one, and any other number selects mode
        ' two. Setting the radios raises their CheckedChanged handlers, which write to the same
        ' key.
        Dim i = CType(Ini.Gets(文件名_软件信息, 键名_字体设置, 1, "", ""), Double)
        If i = 1 Then
            ModeOneRadio.Checked = True
            ModeTwoRadio.Checked = False
        Else
            Me.ModeTwoRadio.Checked = True
            Me.ModeOneRadio.Checked = False
        End If
    End Sub

    Private Sub _改变默认路径()
        ' Each assignment raises that box's TextChanged handler, so the value just read, or its
        ' default, is written back under the same key.
        tbxWord.Text = Ini.Gets(文件名_软件设置, 键名_默认路径_Word, CType(37, String), "", "")
        FooterBox.Text = Ini.Gets(文件名_软件设置, 键名_默认路径_Excel, CType(35, String), "", "")
        BodyBox.Text = Ini.Gets(文件名_软件设置, 键名_默认路径_通用行政书, CType(28, String), "", "")
        TitleBox.Text = Ini.Gets(文件名_软件设置, 键名_默认路径_规则跟随, CType(26, String), "", "")
    End Sub

    Private Sub _设置字体(ByVal i As Object)
        ' A stored style of 0 builds a Regular font, and any other number is cast to FontStyle.
        ' The size goes through CInt, which rounds to even, so a stored 10.5 becomes 10 and 11.5
        ' becomes 12.
        Select Case CInt(Ini.Gets(文件名_软件设置, i + 键名_软件设置_自定义字体名, CType(0, String), "", ""))
            Case 0
                FontDialog.Font = New Font(Ini.Gets(文件名_软件设置, i + 键名_软件设置_自定文字表格内字体, "", "", ""), CInt(Ini.Gets(文件名_软件设置, i + 键名_软件设置_自定文字字号, 22, "", "")), FontStyle.Regular)
            Case Else
                FontDialog.Font = New Font(Ini.Gets(文件名_软件设置, i + 键名_软件设置_自定文字表格内字体, "", "", ""), CInt(Ini.Gets(文件名_软件设置, i + 键名_软件设置_自定文字字号, 22, "", "")), CType(CInt(Ini.Gets(文件名_软件设置, i + 键名_软件设置_自定义字体名, CType(0, String), "", "")), FontStyle))
        End Select
        ' The dialog result is not checked. On Cancel the font set above is written back, already
        ' carrying its rounded size.
        FontDialog.ShowDialog()
        Ini.Sets(文件名_软件设置, i + 键名_软件设置_自定文字表格内字体, FontDialog.Font.Name, "", True)
        Ini.Sets(文件名_软件设置, i + 键名_软件设置_自定文字字号, FontDialog.Font.Size, "", True)
        ' The style is stored as its number, for example Bold is "1" and Italic is "2", and is
        ' read back as that style.
        Ini.Sets(文件名_软件设置, i + 键名_软件设置_自定义字体名, CType(FontDialog.Font.Style, String), "", True)
    End Sub

#Region "textchanged"

    ''' <summary>
    ''' This also fires when SettingsForm_Load fills the box, so the loaded value is written straight back.
    ''' Each keystroke is saved at once, and nothing can be undone by cancelling.
    ''' </summary>
    Private Sub PathBox_TextChanged(sender As Object, e As EventArgs) Handles PathBox.TextChanged
        Ini.Sets(文件名_软件设置, 键名_个人UCN, PathBox.Text, "", True)
    End Sub

    Private Sub tbxWord_TextChanged(sender As Object, e As EventArgs) Handles tbxWord.TextChanged
        Ini.Sets(文件名_软件设置, 键名_默认路径_Word, tbxWord.Text, "", True)
    End Sub

    Private Sub FooterBox_TextChanged(sender As Object, e As EventArgs) Handles FooterBox.TextChanged
        Ini.Sets(文件名_软件设置, 键名_默认路径_Excel, FooterBox.Text, "", True)
    End Sub

    Private Sub BodyBox_TextChanged(sender As Object, e As EventArgs) Handles BodyBox.TextChanged
        Ini.Sets(文件名_软件设置, 键名_默认路径_通用行政书, BodyBox.Text, "", True)
    End Sub

    Private Sub TitleBox_TextChanged(sender As Object, e As EventArgs) Handles TitleBox.TextChanged
        Ini.Sets(文件名_软件设置, 键名_默认路径_规则跟随, TitleBox.Text, "", True)
    End Sub

    Private Sub ModeOneRadio_CheckedChanged(sender As Object, e As EventArgs) Handles ModeOneRadio.CheckedChanged
        Ini.Sets(文件名_软件信息, 键名_字体设置, CStr(1), "", True)
    End Sub

    Private Sub ModeTwoRadio_CheckedChanged(sender As Object, e As EventArgs) Handles ModeTwoRadio.CheckedChanged
        Ini.Sets(文件名_软件信息, 键名_字体设置, CStr(2), "", True)
    End Sub

    Private Sub SaveCheckState(key As String, cbx As CheckBox)
        ' Converting the CheckState enum to String gives its number: Unchecked is "0", Checked is
        ' "1" and Indeterminate is "2".
        Ini.Sets(文件名_软件设置, key, CType(cbx.CheckState, String), "", True)
    End Sub

    Private Sub PrintCheck_CheckedChanged(sender As Object, e As EventArgs) Handles PrintCheck.CheckedChanged
        SaveCheckState(键名_对比插入空格, PrintCheck)
    End Sub

    Private Sub ExportCheck_CheckedChanged(sender As Object, e As EventArgs) Handles ExportCheck.CheckedChanged
        SaveCheckState(键名_对比删除文字, ExportCheck)
    End Sub

    Private Sub ThirdCheck_CheckedChanged(sender As Object, e As EventArgs) Handles ThirdCheck.CheckedChanged
        SaveCheckState(键名_对比插入表格, ThirdCheck)
    End Sub

    Private Sub FlagCheckOne_CheckedChanged(sender As Object, e As EventArgs) Handles FlagCheckOne.CheckedChanged
        SaveCheckState(键名_对比删除表格, FlagCheckOne)
    End Sub
#End Region

    ''' <summary>
    ''' 保存更改的工作内容表格
    ''' </summary>
    Private Sub ExportButton_Click(sender As Object, e As EventArgs) Handles ExportButton.Click
        ' Each cell's text is followed by ☆ and each row ends with ●, so a row holding "A" and an
        ' empty cell becomes "A☆☆●". Empty cells still add their separator, which keeps the column
        ' positions intact.
        Dim readStr As String = String.Empty
        For Each dgr As DataGridViewRow In Me.GridView.Rows
            For Each dgc As DataGridViewCell In dgr.Cells
                Dim _content As String = String.Empty
                If Not dgc.Value Is Nothing Then _content = dgc.Value.ToString
                readStr = readStr & _content & "☆"
            Next
            readStr = readStr & "●"
        Next
        TypeSet.GetTypes(True)
        ' The new list is only written to the INI store. The toast asks for a restart because the
        ' grid's contents are not reloaded here.
        Ini.Sets(文件名_软件设置, 键名_工作内容列表名_倒_页, readStr, "", True)
        CToast.Success("请重新启动程序以读取！")
    End Sub

    ''' <summary>
    ''' 禁止删除工作内容表格内容
    ''' </summary>
    Private Sub GridView_UserDeletingRow(sender As Object, e As DataGridViewRowCancelEventArgs) Handles GridView.UserDeletingRow
        ' The first six rows are protected. These are the same rows that hold the cells in
        ' LockedCells.
        If e.Row.Index < 6 Then
            CToast.Success("默认内容不能被删除！")
            e.Cancel = True
        End If
    End Sub

    Private Sub GridView_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles GridView.DataError
        ' Handling this event keeps the grid from showing its default error dialog when a cell
        ' value cannot be formatted or parsed, for example a font name that is not among a combo
        ' column's items.
        e.Cancel = True
    End Sub

End Class
