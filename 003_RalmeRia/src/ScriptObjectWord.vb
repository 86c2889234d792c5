Imports System.Text.RegularExpressions
Imports JalneVel
Imports Microsoft.Office.Interop.Word
Imports Microsoft.Vbe.Interop

Public Class ScriptObjectWord
    Inherits ScriptObject

    ''' <summary>
    ''' The function has no declared type, so it returns the selection's range text as Object.
    ''' </summary>
    Function GetText()
        Return WordApp.Selection.Range.Text
    End Function

    Public Sub Auto2(id As Object)
        ' Auto2Real.Main runs only when getAccess returns a true value for AutoLayout.
        If Auth.getAccess(AutoLayout, True) Then
            Auto2Real.Main(id)
        End If
    End Sub

    Public Sub CopySelect(Optional type As String = "")
        ' An empty or unknown type skips both checks, so whatever is selected gets copied.
        If (type = "text" And WordApp.Selection.Type <> Microsoft.Office.Interop.Word.WdSelectionType.wdSelectionNormal) Then
            ShowMessage("请先选择要复制的文本")
            Exit Sub
        End If

        If (type = "image" And WordApp.Selection.Type <> Microsoft.Office.Interop.Word.WdSelectionType.wdSelectionInlineShape And WordApp.Selection.Type <> Microsoft.Office.Interop.Word.WdSelectionType.wdSelectionShape) Then
            ShowMessage("请先选择要复制的图片")
            Exit Sub
        End If

        WordApp.Selection.Copy()
        WordApp.Selection.Copy()
    End Sub

    Public Sub Paste()
        WordApp.Selection.Paste()
    End Sub

    ''' <summary>
    ''' As an Async Sub it gives the caller nothing to wait on, and control returns to the caller at
    ''' the first Await.
    ''' </summary>
    Public Async Sub InsertImage(url As String, ref As String, cookie As String)
        Await DownloadFile(url, ref, cookie)
    End Sub

    Public Sub InsertVideo(url As String, ref As String, cookie As String)
        ShowMessage("暂未实现")
    End Sub

    Public Sub Tag(w As Object, h As Object, n As Object, text As Object, font As Object, border As Object)
        Try
            ' A zero result from getAccess ends the method before any edit is made.
            If Auth.getAccess(TextGeneration, True) = 0 Then
                Exit Sub
            End If
            CurrentUndoRecord.StartCustomRecord("文字生成")
            ' There are 28.35 points to a centimetre, so w and h arrive in centimetres. For
            ' example, 5 becomes 141.75 points.
            w = w * 28.35
            h = h * 28.35
            Dim rows As String()
            ' Each vbCrLf-separated line of text gets its own tables. Text with no line break
            ' gives a single line.
            rows = Split(text, vbCrLf)
            If WordApp.Selection.Information(WdInformation.wdWithInTable) = True Then
                ShowToast("光标在表格内，请将光标移动到表格外", "信息")
                Exit Sub
            End If
            For Each row In rows
                ' Each line is repeated n times. If n is 0 or less, that line produces no table.
                For rowNum = 1 To n
                    Dim newTable As Table
                    ' The 1x1 fixed-width table is added at the cursor. TypeText then types into
                    ' its cell.
                    newTable = WordApp.ActiveDocument.Tables.Add(WordApp.Selection.Range, 1, 1, WdDefaultTableBehavior.wdWord9TableBehavior, WdAutoFitBehavior.wdAutoFitFixed)
                    If border Then
                        ' In Word's WdLineStyle, 1 is a single line and 0 is no line.
                        newTable.Borders.OutsideLineStyle = 1
                    Else
                        newTable.Borders.OutsideLineStyle = 0
                    End If

                    WordApp.Selection.TypeText(row)
                    WordApp.Selection.Cells.Item(1).Select()
                    WordApp.Selection.Cells.Item(1).Width = w              '设置宽度
                    WordApp.Selection.Cells.Item(1).Height = h             '设置高度
                    WordApp.Selection.Cells.Item(1).VerticalAlignment = 1  '设置居中

                    Dim x As Long
                    ' The font size splits the width, less 20 points, over at least 3 characters
                    ' and is capped at h. For example, w=5 cm (141.75) and "ab" give 121.75/3 =
                    ' 40.58, which the Long stores as 41. With h=1 cm (28.35) it is capped to 28.
                    If Len(row) <= 3 Then
                        x = (w - 20) / 3
                    ElseIf Len(row) > 3 Then
                        x = (w - 20) / Len(row)
                    End If
                    If x > h Then
                        x = h
                    End If
                    WordApp.Selection.Font.Size = x      '设置文字大小
                    WordApp.Selection.Font.Name = font      '设置文字样式
                    WordApp.Selection.ParagraphFormat.Alignment = WdParagraphAlignment.wdAlignParagraphDistribute '设置对齐方式
                    WordApp.Selection.Range.ParagraphFormat.LineSpacingRule = WdLineSpacing.wdLineSpaceSingle     '设置行距为单倍
                    ' The cursor moves out past the cell, and the new paragraph keeps the next
                    ' table apart from this one.
                    WordApp.Selection.MoveRight(WdUnits.wdCharacter, 2)                                            '向右移动两个位置
                    WordApp.Selection.TypeParagraph() '换行
                Next rowNum
            Next
        Catch ex As Exception
            ' Errors are logged, not rethrown. Finally still ends the undo record.
            Log.Err(ex, True)
        Finally
            CurrentUndoRecord.EndCustomRecord()
        End Try

    End Sub
    ''' <summary>
    ''' For each line it adds one centred table of 1 row and 2 columns in landscape. The line is
    ''' typed into both cells, turned downward in the first and upward in the second.
    ''' </summary>
    Public Sub Zuo(w As Object, h As Object, text As Object, font As Object, border As Object)
        Try
            If Auth.getAccess(TextGeneration, True) = 0 Then
                Exit Sub
            End If
            CurrentUndoRecord.StartCustomRecord("文字生成")
            ' This switches the whole active document to landscape, not only the new tables.
            WordApp.ActiveDocument.PageSetup.Orientation = WdOrientation.wdOrientLandscape  '设置横向
            w = w * 28.35
            h = h * 28.35
            Dim rows As String()
            rows = Split(text, vbCrLf)
            If WordApp.Selection.Information(WdInformation.wdWithInTable) = True Then
                ShowToast("光标在表格内，请将光标移动到表格外", "信息")
                Exit Sub
            End If
            For Each row In rows
                WordApp.Selection.ParagraphFormat.Alignment = WdParagraphAlignment.wdAlignParagraphCenter
                Dim newTable As Table
                newTable = WordApp.ActiveDocument.Tables.Add(WordApp.Selection.Range, 1, 2, WdDefaultTableBehavior.wdWord9TableBehavior, WdAutoFitBehavior.wdAutoFitFixed)
                If border Then
                    newTable.Borders.OutsideLineStyle = 1
                Else
                    newTable.Borders.OutsideLineStyle = 0
                End If

                WordApp.Selection.TypeText(row)
                '设置表格样式
                WordApp.Selection.Cells.Item(1).Select()
                ' Here w sets the cell height and h sets the width, the reverse of Tag.
                WordApp.Selection.Cells.Item(1).Height = w              '设置宽度
                WordApp.Selection.Cells.Item(1).Width = h              '设置高度
                WordApp.Selection.Cells.Item(1).VerticalAlignment = 1  '设置居中

                WordApp.Selection.Range.ParagraphFormat.Alignment = WdParagraphAlignment.wdAlignParagraphDistribute '设置对齐方式
                WordApp.Selection.Range.Orientation = WdTextOrientation.wdTextOrientationDownward  '设置文字方向为向下
                WordApp.Selection.Range.ParagraphFormat.LineSpacingRule = WdLineSpacing.wdLineSpaceSingle

                newTable.Rows.Alignment = WdRowAlignment.wdAlignRowCenter
                ' Moving one character right goes from the first cell into the second.
                WordApp.Selection.MoveRight(WdUnits.wdCharacter, 1)   '向右移动一个位置
                WordApp.Selection.TypeText(row)
                '设置表格样式
                WordApp.Selection.Cells.Item(1).Select()
                WordApp.Selection.Cells.Item(1).Height = w              '设置宽度
                WordApp.Selection.Cells.Item(1).Width = h              '设置高度
                WordApp.Selection.Cells.Item(1).VerticalAlignment = 1  '设置居中

                WordApp.Selection.Range.ParagraphFormat.Alignment = WdParagraphAlignment.wdAlignParagraphDistribute '设置对齐方式
                WordApp.Selection.Range.Orientation = WdTextOrientation.wdTextOrientationUpward   '设置文字方向
                WordApp.Selection.Range.ParagraphFormat.LineSpacingRule = WdLineSpacing.wdLineSpaceSingle
                ' The size rule is the same as in Tag. For example, w=8 cm (226.8) and a
                ' 6-character line give 206.8/6 = 34.47, stored as 34.
                Dim x As Long
                If Len(row) <= 3 Then
                    x = (w - 20) / 3
                ElseIf Len(row) > 3 Then
                    x = (w - 20) / Len(row)
                End If
                If x > h Then
                    x = h
                End If
                ' Because the size is set on the whole table range, both cells share it.
                newTable.Range.Font.Size = x      '设置文字大小
                newTable.Range.Font.Name = font    '设置文字样式
                ' This leaves the table without typing a new paragraph, unlike Tag.
                WordApp.Selection.MoveRight(WdUnits.wdCharacter, 2)   '向右移动两个位置
            Next
        Catch ex As Exception
            Log.Err(ex, True)
        Finally
            CurrentUndoRecord.EndCustomRecord()
        End Try
    End Sub

    Public Sub HandWrite(FontNameString As Object, fontSizes As Object, lineHeight As Object)
        Try
            ' Access is checked against a literal id string instead of a named constant.
            If Auth.getAccess("781589628633759744", True) = 0 Then
                Exit Sub
            End If
            CurrentUndoRecord.StartCustomRecord("文字排版")
            ' Both the font names and the sizes are comma-separated lists, and each character
            ' picks from them at random.
            Dim fontSizesArray = Split(fontSizes, ",")  '按指定字符拆分字符串
            Dim FontStringArray = Split(FontNameString, ",")
            If FontStringArray.Count < 1 Then
                ShowToast("请输入字体名称", "信息")
                Exit Sub
            End If
            ' These are fixed offsets added to the random jitter: a 1-point base for the raise and
            ' 0 for the spacing.
            Dim yiwei As Integer = 1
            Dim erwei As Integer = 0
            Dim height = lineHeight
            For Each Item As Range In GetActiveWordTarget().Characters
                Randomize()
                Dim fontLength = FontStringArray.Length
                Dim sizeLength = fontSizesArray.Length
                ' Int(Rnd() * length) picks an index from 0 to length-1. For example, with 3 fonts
                ' a Rnd of 0.7 gives 2.1, so index 2. The size is a string element that late
                ' binding converts when it is assigned.
                Item.Font.Name = FontStringArray(Int(Rnd() * fontLength)) '随机字体
                Item.Font.Size = fontSizesArray(Int(Rnd() * sizeLength)) '随机字号
                ' Choose uses index 1 to 5 to pick an offset from -1 to 1. Adding yiwei makes
                ' index 2 give -0.5 + 1 = 0.5 points of raise.
                Item.Font.Position = Choose(Int(Rnd() * 5) + 1, -1, -0.5, 0, 0.5, 1) + yiwei
                Item.Font.Spacing = Choose(Int(Rnd() * 5) + 1, -1, -0.5, 0, 0.5, 1) + erwei
                ' These listed characters are always switched to a fixed font, replacing their
                ' random one.
                If Item.Text = "a" Or Item.Text = "A" Or Item.Text = "," Or Item.Text = "q" Or Item.Text = "Q" Or Item.Text = "I" Or Item.Text = "i" Or Item.Text = "j" Or Item.Text = "p" Or Item.Text = "P" Or Item.Text = "J" Then
                    Item.Font.Name = "黑体"
                End If
            Next
            ' This covers every paragraph in the active document, not only the target. The exact
            ' spacing is lineHeight plus 1 to 5 points, so 20 gives 21 to 25.
            For Each Item In WordApp.ActiveDocument.Paragraphs
                Item.LineSpacingRule = WdLineSpacing.wdLineSpaceExactly
                Item.LineSpacing = Int(Rnd() * 5) + 1 + height
            Next

            ' Every single space is replaced with nothing, wrapping through the document.
            ' MatchByte=True tells half-width from full-width, so only the half-width space
            ' matches.
            Dim findCondition = WordApp.Selection.Find
            findCondition.ClearFormatting()
            findCondition.Replacement.ClearFormatting()
            With findCondition
                .Text = " "
                .Replacement.Text = String.Empty
                .Forward = True
                .Wrap = WdFindWrap.wdFindContinue
                .Format = False
                .MatchCase = False
                .MatchWholeWord = False
                .MatchByte = True
                .MatchWildcards = False
                .MatchSoundsLike = False
                .MatchAllWordForms = False
            End With
            findCondition.Execute(Replace:=WdReplace.wdReplaceAll)


            Dim s = WordApp.Selection.Find
            s.ClearFormatting
            s.Replacement.ClearFormatting
            With s
                    .Text = " "
                    .Replacement.Text = String.Empty
                    .Forward = True
                    .Wrap = WdFindWrap.wdFindContinue
                    .Format = False
                    .MatchCase = False
                    .MatchWholeWord = False
                    .MatchByte = True
                    .MatchWildcards = False
                    .MatchSoundsLike = False
                    .MatchAllWordForms = False
            End With
            s.Execute(Replace:=WdReplace.wdReplaceAll)
            toast("排版完毕")
        Catch ex As Exception
            Log.Err(ex, True)
        Finally
            CurrentUndoRecord.EndCustomRecord()
        End Try

    End Sub

    Public Sub ToImage(pageType As Object, pages As Object, dpi As Object, h As Object, type As Object)
        ToImage2.ExportPages(pageType, pages, dpi, h, type)
    End Sub

    Public Sub QuickXieZuo(prompt As Object)
        ZhiNengXieZuo.QuickXieZuo(prompt)
    End Sub

    Public Sub SuperReplace(DataJson As String)
        Try

            ' The JSON keys are Old, _New and Rex. A JSON null gives Nothing, and the loop then
            ' throws into the Catch.
            Dim replaceItems = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of DataItem))(DataJson)
            Loading.ShowLoading("准备替换数据...")


            Dim itemNumber = 1
            For Each Item In replaceItems
                Trace.WriteLine(String.Format("正在替换 {0} 为 {1} | 正则：{2}", Item.Old, Item.NewText, Item.IsRegex))
                ' Word marks paragraphs with CR alone, so CRLF is cut to CR to match the document
                ' text.
                Item.Old = Item.Old.Replace(vbCrLf, vbCr)
                Item.NewText = Item.NewText.Replace(vbCrLf, vbCr)
                If Item.IsRegex = False Then
                    ' A plain item is replaced all at once as literal, case-insensitive text in
                    ' the target range.
                    GetActiveWordTarget().Range.Find.Execute(FindText:=Item.Old,
                        ReplaceWith:=Item.NewText, MatchCase:=False, MatchWildcards:=False, Replace:=WdReplace.wdReplaceAll)
                Else
                    ' The regex runs over the .NET copy of the text. Each value it matches is then
                    ' replaced with Word's literal, case-sensitive Find. Every occurrence of that
                    ' string is replaced, and $ group references in NewText are not expanded.
                    ' Empty matches are skipped.
                    Dim targetText = CType(GetActiveWordTarget().Range, Range).Text
                    Dim mc = Regex.Matches(targetText, Item.Old)
                    For Each m As Match In mc
                        If m.Value <> String.Empty Then
                            Trace.WriteLine(m.Value)
                            GetActiveWordTarget().Range.Find.Execute(FindText:=m.Value,
                                 ReplaceWith:=Item.NewText, MatchCase:=True, MatchWildcards:=False, Replace:=WdReplace.wdReplaceAll)

                        End If
                    Next
                End If
                ' Progress is counted per item. For example, item 2 of 3 gives 66.67, shown as
                ' 67%.
                Loading.ShowLoading(String.Format("正在进行，进度：{0}%", Math.Round(itemNumber / replaceItems.Count * 100, 0)))
                itemNumber += 1
            Next
            CToast.Success("替换完毕")
        Catch ex As Exception
            Log.Err(ex, True)
        Finally
            ' The loading display closes on both the success and the error path.
            Loading.CloseLoading()
        End Try

    End Sub

    ''' <summary>
    ''' The JSON property attributes map the keys _New and Rex onto NewText and IsRegex.
    ''' </summary>
    Public Class DataItem
        Public Property Old As String
        <Newtonsoft.Json.JsonProperty("_New")>
        Public Property NewText As String
        <Newtonsoft.Json.JsonProperty("Rex")>
        Public Property IsRegex As Boolean
    End Class

    ''' <summary>
    ''' Any failure in the VBE calls or in the macro is logged by the Catch.
    ''' </summary>
    Public Sub ExecuteVBAText(vbaText As String, excIndex As String)

        Try
            ' Any earlier BKMacro module is removed first so the new module can take that name.
            ' This also clears a module left behind when an earlier Run threw before its Remove.
            For Each item In WordApp.VBE.ActiveVBProject.VBComponents
                If item.Name = "BKMacro" Then
                    WordApp.VBE.ActiveVBProject.VBComponents.Remove(item)
                End If
            Next
            Dim macroModule = WordApp.VBE.ActiveVBProject.VBComponents.Add(vbext_ComponentType.vbext_ct_StdModule)
            macroModule.Name = "BKMacro"
            macroModule.CodeModule.AddFromString(vbaText)
            ' excIndex is the macro name that Run uses, so it must name a macro Word can find,
            ' such as one in vbaText.
            WordApp.Run(excIndex)
            CToast.Success("已完成")
            WordApp.VBE.ActiveVBProject.VBComponents.Remove(macroModule)
        Catch ex As Exception
            Log.Err(ex, True)
        End Try

    End Sub
End Class
