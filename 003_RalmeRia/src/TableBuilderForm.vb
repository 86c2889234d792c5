Imports Microsoft.Office.Interop.Word

Friend NotInheritable Class TableBuilderForm
    Public CustomUndoRecord As UndoRecord = WordApp.UndoRecord
    ''' <summary>
    ''' Starts with only the first option's characters, matching FirstOptionCheck being checked in
    ''' the designer.
    ''' </summary>
    Dim FooLang = StringTable.Lookup(401793589)

    '选项刷新
#Region "选项刷新"
    Private Sub sul()

        ' The pool is rebuilt from scratch on every checkbox change, so its characters always
        ' follow the first to fourth option order.
        FooLang = String.Empty
        If FirstOptionCheck.Checked = True Then
            FooLang = FooLang + StringTable.Lookup(401793589)
        End If

        If SecondOptionCheck.Checked = True Then
            FooLang = FooLang + StringTable.Lookup(401800227)
        End If

        If ThirdOptionCheck.Checked = True Then
            FooLang = FooLang + StringTable.Lookup(401800234)
        End If

        If FourthOptionCheck.Checked = True Then
            FooLang = FooLang + StringTable.Lookup(401800658)
        End If

    End Sub

    Private Sub FirstOptionCheck_CheckedChanged(E As Object, R As EventArgs) Handles FirstOptionCheck.CheckedChanged
        sul()
    End Sub

    Private Sub SecondOptionCheck_CheckedChanged(E As Object, R As EventArgs) Handles SecondOptionCheck.CheckedChanged
        sul()
    End Sub

    Private Sub ThirdOptionCheck_CheckedChanged(E As Object, R As EventArgs) Handles ThirdOptionCheck.CheckedChanged
        sul()
    End Sub

    Private Sub FourthOptionCheck_CheckedChanged(E As Object, R As EventArgs) Handles FourthOptionCheck.CheckedChanged
        sul()
    End Sub
#End Region

    '公式生成
#Region "公式生成"
    Private Sub gs(E)

        ' Picks an index from 0 to Length - 1; the click handler returns before this when the pool
        ' is empty.
        Dim FooStepLen As Object = Int(Rnd() * FooLang.Length) '根据随机语言长度
        Dim FooGs = FooLang.Substring(FooStepLen, 1) '取总语言字符串中的一个字符
        Dim FooS1 = RoundNum(CInt(FirstCountTextBox.Text), CInt(FirstSizeTextBox.Text)) '整数
        ' RoundNum takes the upper bound first, so this pair's boxes are read in the opposite
        ' order to the line above.
        Dim FooS2 = RoundNum(CInt(SecondSizeTextBox.Text), CInt(SecondCountTextBox.Text)) '小数

        If FooGs = StringTable.Lookup(401800658) Then
            Dim fooI As Object = S5(FooS1, FooS2)
            FooS1 = fooI(0)
            FooS2 = fooI(1)
        End If

        Dim FooOF As Object = FooS1.ToString() + FooGs + FooS2.ToString() + StringTable.Lookup(401782252)
        WordApp.Selection.TypeText(FooOF)

        With WordApp.Selection
            ' Steps past the typed text so the next entry lands in the following cell.
            .MoveRight(Unit:=WdUnits.wdCharacter, Count:=1)
        End With

    End Sub
#End Region

    '算数数字
#Region "算数数字"
    '求模运算
    Private Function S5(ByVal fooA, fooB)
        If fooA Mod fooB = 0 Then
            Return {fooA, fooB}
        ElseIf S6(fooA) Then
            ShowToast(S6(fooA), StringTable.Lookup(401783296))
            Return {fooA, fooB}
        Else
            Return {1, 2}
        End If
    End Function

    '质数计算
    Private Function S6(E As Integer)
        Dim F As Integer
        ' Trial division; for E of 2 or less the loop never runs and True is returned.
        For F = 2 To E - 1
            If E Mod F = 0 Then
                Return False
            End If
        Next
        Return True
    End Function

#End Region

    '编号按钮
#Region "编号按钮"
    Private Sub Button3_Click(E As Object, R As EventArgs) Handles GenerateButton.Click

        ' Edits made between this call and EndCustomRecord form a single undo step.
        CustomUndoRecord.StartCustomRecord(StringTable.Lookup(401800677))
        If FooLang.Length < 1 Then
            ShowToast(StringTable.Lookup(401800595), StringTable.Lookup(401783296))
            CustomUndoRecord.EndCustomRecord()
            Exit Sub
        End If

        If WordApp.Selection.Information(WdInformation.wdWithInTable) = True Then
            ShowToast(StringTable.Lookup(401800624), StringTable.Lookup(401783296))
            CustomUndoRecord.EndCustomRecord()
            Exit Sub
        End If

        Dim FooC As Integer = CInt(ItemCountTextBox.Text)
        Dim FooC2 As Integer = CInt(ItemsPerTableTextBox.Text)
        ' For example, 10 entries at 4 per row gives Ceiling(2.5) = 3 rows, leaving two empty
        ' cells in the last row.
        Dim FooC3 As Double = Math.Ceiling(FooC / FooC2)
        WordApp.ActiveDocument.Tables.Add(WordApp.Selection.Range,
                                          FooC3,
                                          FooC2)

        Dim FooC4 As Object
        For FooC4 = 1 To FooC
            Call gs(FooC4)
        Next

        With WordApp.Selection
            .MoveRight(Unit:=WdUnits.wdCharacter, Count:=1)
        End With

        CustomUndoRecord.EndCustomRecord()
    End Sub
#End Region

    '随机范围
#Region "随机范围"
    Private Function RoundNum(ZhengShu, XiaoShu)
        ' Inclusive range from XiaoShu to ZhengShu: RoundNum(10, 3) is Int(Rnd * 8) + 3, so 3 to
        ' 10.
        Return Int(Rnd() * (ZhengShu - XiaoShu + 1)) + XiaoShu
    End Function

#End Region

    'Window_Loaded
#Region "Window_Loaded"
    Private Sub TableBuilderForm_Load(E As Object, R As EventArgs) Handles Me.Load

    End Sub
#End Region

End Class
