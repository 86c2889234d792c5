' Fills a new Word table with randomly generated arithmetic items. Four checkboxes set which
' operator texts go into a shared character pool. The generate button checks the pool and the
' selection, adds a table sized from the item counts, and then types one item per count. Each item
' takes a random character from the pool and two random numbers drawn from the form's ranges. When
' the character matches the fourth option's text, the numbers are adjusted first. All the edits
' are wrapped in one custom undo record.
Imports Microsoft.Office.Interop.Word

Friend NotInheritable Class TableBuilderForm
    ''' <summary>
    ''' Shared by the click handler, which opens and closes a custom record so that one generation
    ''' undoes as a single step; every exit path must call EndCustomRecord.
    ''' </summary>
    Public CustomUndoRecord As UndoRecord = WordApp.UndoRecord
    ''' <summary>
    ''' Starts with the same text the first option adds, so the pool is not empty before any
    ''' checkbox changes.
    ''' </summary>
    Dim CharacterPool = StringTable.Lookup(401793589)

    '选项刷新
#Region "选项刷新"
    ''' <summary>
    ''' Rebuilds the pool from empty on each change, appending the checked options' texts in a fixed
    ''' order from first to fourth.
    ''' </summary>
    Private Sub RefreshCharacterPool()

        CharacterPool = String.Empty
        If FirstOptionCheck.Checked = True Then
            CharacterPool = CharacterPool + StringTable.Lookup(401793589)
        End If

        If SecondOptionCheck.Checked = True Then
            CharacterPool = CharacterPool + StringTable.Lookup(401800227)
        End If

        If ThirdOptionCheck.Checked = True Then
            CharacterPool = CharacterPool + StringTable.Lookup(401800234)
        End If

        If FourthOptionCheck.Checked = True Then
            CharacterPool = CharacterPool + StringTable.Lookup(401800658)
        End If

    End Sub

    Private Sub FirstOptionCheck_CheckedChanged(E As Object, R As EventArgs) Handles FirstOptionCheck.CheckedChanged
        RefreshCharacterPool()
    End Sub

    Private Sub SecondOptionCheck_CheckedChanged(E As Object, R As EventArgs) Handles SecondOptionCheck.CheckedChanged
        RefreshCharacterPool()
    End Sub

    Private Sub ThirdOptionCheck_CheckedChanged(E As Object, R As EventArgs) Handles ThirdOptionCheck.CheckedChanged
        RefreshCharacterPool()
    End Sub

    Private Sub FourthOptionCheck_CheckedChanged(E As Object, R As EventArgs) Handles FourthOptionCheck.CheckedChanged
        RefreshCharacterPool()
    End Sub
#End Region

    '公式生成
#Region "公式生成"
    Private Sub TypeFormula(itemNumber)

        ' Int of Rnd times the length gives an index from 0 to Length-1; for a pool of 3, Rnd*3
        ' lies in [0,3) and gives 0, 1 or 2. An empty pool would make Substring fail, which is why
        ' the click handler rejects it.
        Dim poolIndex As Object = Int(Rnd() * CharacterPool.Length) '根据随机语言长度
        Dim poolChar = CharacterPool.Substring(poolIndex, 1) '取总语言字符串中的一个字符
        Dim firstNumber = RoundNum(CInt(FirstCountTextBox.Text), CInt(FirstSizeTextBox.Text)) '整数
        Dim secondNumber = RoundNum(CInt(SecondSizeTextBox.Text), CInt(SecondCountTextBox.Text)) '小数

        ' Only when the drawn character equals the fourth option's text are the operands passed
        ' through DivisionOperands.
        If poolChar = StringTable.Lookup(401800658) Then
            Dim pair As Object = DivisionOperands(firstNumber, secondNumber)
            firstNumber = pair(0)
            secondNumber = pair(1)
        End If

        Dim formula As Object = firstNumber.ToString() + poolChar + secondNumber.ToString() + StringTable.Lookup(401782252)
        WordApp.Selection.TypeText(formula)

        With WordApp.Selection
            .MoveRight(Unit:=WdUnits.wdCharacter, Count:=1)
        End With

    End Sub
#End Region

    '算数数字
#Region "算数数字"
    '求模运算
    Private Function DivisionOperands(ByVal dividend, divisor)
        ' Keeps the pair when it divides evenly, or when the dividend is prime after showing a
        ' toast; any other pair becomes 1 and 2.
        If dividend Mod divisor = 0 Then
            Return {dividend, divisor}
        ElseIf IsPrime(dividend) Then
            ShowToast(IsPrime(dividend), StringTable.Lookup(401783296))
            Return {dividend, divisor}
        Else
            Return {1, 2}
        End If
    End Function

    '质数计算
    Private Function IsPrime(number As Integer)
        Dim factor As Integer
        ' Trial division; for a number of 2 or less the loop never runs and True is returned.
        For factor = 2 To number - 1
            ' For 9, factor 3 divides evenly, so False comes back before 4 is tried.
            If number Mod factor = 0 Then
                Return False
            End If
        Next
        Return True
    End Function

#End Region

    '编号按钮
#Region "编号按钮"
    Private Sub GenerateButton_Click(E As Object, R As EventArgs) Handles GenerateButton.Click

        CustomUndoRecord.StartCustomRecord(StringTable.Lookup(401800677))
        ' Stops with a toast when no option is checked, closing the undo record first.
        If CharacterPool.Length < 1 Then
            ShowToast(StringTable.Lookup(401800595), StringTable.Lookup(401783296))
            CustomUndoRecord.EndCustomRecord()
            Exit Sub
        End If

        If WordApp.Selection.Information(WdInformation.wdWithInTable) = True Then
            ShowToast(StringTable.Lookup(401800624), StringTable.Lookup(401783296))
            CustomUndoRecord.EndCustomRecord()
            Exit Sub
        End If

        ' CInt raises an exception on text that is not numeric.
        Dim itemCount As Integer = CInt(ItemCountTextBox.Text)
        Dim perRow As Integer = CInt(ItemsPerTableTextBox.Text)
        ' Rounds up so leftover items get a row; 10 items at 4 per row gives 2.5, which becomes 3
        ' rows.
        Dim rowCount As Double = Math.Ceiling(itemCount / perRow)
        WordApp.ActiveDocument.Tables.Add(WordApp.Selection.Range,
                                          rowCount,
                                          perRow)

        Dim itemNumber As Object
        For itemNumber = 1 To itemCount
            Call TypeFormula(itemNumber)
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
        ' Returns a whole number from the second argument up to the first; RoundNum(10, 3) gives
        ' Int of Rnd*8, which is 0 to 7, plus 3, so 3 to 10.
        Return Int(Rnd() * (ZhengShu - XiaoShu + 1)) + XiaoShu
    End Function

#End Region

    'Window_Loaded
#Region "Window_Loaded"
    Private Sub TableBuilderForm_Load(E As Object, R As EventArgs) Handles Me.Load

    End Sub
#End Region

End Class
