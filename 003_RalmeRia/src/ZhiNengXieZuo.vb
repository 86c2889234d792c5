' Runs an AI writing feature in Word. Each entry point toggles the shared Writing flag and
' refreshes the ribbon. When starting, it stores prompt text in a shared field and runs a
' dispatched command on a worker thread. A call made while Writing is True only clears the flag
' and returns, so one button serves as both start and stop. The writing entry points first move
' the cursor past the source paragraph and type string-table text, so output lands below the
' source. A shared dictionary maps string-table keys to preset prompts.
Imports System.Threading
Imports Microsoft.Office.Interop

Public Class ZhiNengXieZuo
    ''' <summary>
    ''' Holds a Boolean in an Object and is tested late-bound with If Writing. It is public so other
    ''' code can read the running state.
    ''' </summary>
    Public Shared Writing As Object = False

    Private Shared PromptText As Object = String.Empty
    Private Shared ReplyText As Object = String.Empty

    Private Shared ahkInvoke As Thread = Nothing
    ''' <summary>
    ''' Captured once during shared initialisation, from whichever thread first touches the class;
    ''' it can be Nothing.
    ''' </summary>
    Private Shared UiContext As SynchronizationContext = SynchronizationContext.Current

    ''' <summary>
    ''' 预设提示词
    ''' </summary>
    Public Shared AiPrompts As New Dictionary(Of String, String) From {
        {StringTable.Lookup(401793097), StringTable.Lookup(401762087)},
        {StringTable.Lookup(401793133), StringTable.Lookup(401760506)},
        {StringTable.Lookup(401793025), StringTable.Lookup(401760349)},
        {StringTable.Lookup(401793061), StringTable.Lookup(401760270)},
        {StringTable.Lookup(401793497), StringTable.Lookup(401760767)},
        {StringTable.Lookup(401793533), StringTable.Lookup(401760676)},
        {StringTable.Lookup(401793425), StringTable.Lookup(401760517)},
        {StringTable.Lookup(401793461), StringTable.Lookup(401761012)},
        {StringTable.Lookup(401793449), StringTable.Lookup(401760849)},
        {StringTable.Lookup(401793357), StringTable.Lookup(401760826)},
        {StringTable.Lookup(401793407), StringTable.Lookup(401761265)},
        {StringTable.Lookup(401793385), StringTable.Lookup(401761204)},
        {StringTable.Lookup(401793307), StringTable.Lookup(401761141)},
        {StringTable.Lookup(401793333), StringTable.Lookup(401761036)},
        {StringTable.Lookup(401793319), StringTable.Lookup(401767665)},
        {StringTable.Lookup(401793745), StringTable.Lookup(401767564)},
        {StringTable.Lookup(401793731), StringTable.Lookup(401767515)},
        {StringTable.Lookup(401793789), StringTable.Lookup(401767442)},
        {StringTable.Lookup(401793775), StringTable.Lookup(401767471)},
        {StringTable.Lookup(401793676), StringTable.Lookup(401767834)},
        {StringTable.Lookup(401793720), StringTable.Lookup(401767745)},
        {StringTable.Lookup(401793108), StringTable.Lookup(401767692)}
        }

    Private Shared Sub InsertText(text As String)
        ' TypeText inserts at the cursor and leaves the cursor after the inserted text.
        WordApp.Selection.TypeText(text)
    End Sub


    Friend Shared Sub InvokeAiCall()
        ' No arguments are passed, so the prompt can reach the command only through shared fields
        ' such as PromptText.
        CommandDispatch.GetInvoker().Invoke(CommandDispatch.GetTarget(), ">Rh2O$OR1R", Nothing)
    End Sub


    '会话
    Public Shared Async Sub QuickXieZuo(prompt2 As Object)
        Try
            ' A second click while running stops instead of starting, then refreshes the ribbon so
            ' the button reflects the new state.
            If Writing Then
                Writing = False
                RibbonUi.Invalidate()
                Exit Sub
            Else
                Writing = True
                RibbonUi.Invalidate()
            End If
            ' The given prompt is used as is; nothing is read from the document.
            PromptText = prompt2

            ' Task.Run moves the dispatched call off the calling thread. Its exceptions return
            ' through Await into the Catch below, since an Async Sub has no task for callers to
            ' observe.
            Await Task.Run(Sub()
                               InvokeAiCall()
                           End Sub)
        Catch ex As Exception
            JalneVel.Log.Err(ex, True)
        End Try
    End Sub

    '写作
    Public Shared Async Sub StartWriting()
        Try
            If Writing Then
                Writing = False
                RibbonUi.Invalidate()
                Exit Sub
            Else
                Writing = True
                RibbonUi.Invalidate()
            End If
            '获取的选中段落(插入点和无选区情况获取的段落全文，普通选中获取的是选中文字)
            If WordApp.Selection.Type = Word.WdSelectionType.wdSelectionIP Or WordApp.Selection.Type = Word.WdSelectionType.wdNoSelection Then
                ' An insertion point or no selection uses the trimmed text of the first paragraph;
                ' a real selection uses the trimmed selected text.
                PromptText = WordApp.Selection.Paragraphs.Item(1).Range.Text.Trim
            Else
                PromptText = WordApp.Selection.Text.Trim
            End If

            ' Selects the last paragraph touched, then moves right one character, so typing starts
            ' after the source paragraph instead of overwriting it.
            WordApp.Selection.Paragraphs(WordApp.Selection.Paragraphs.Count).Range.Select()
            WordApp.Selection.MoveRight(Unit:=Word.WdUnits.wdCharacter, Count:=1)
            ' The same string is typed twice and the cursor stepped back one character, leaving it
            ' between the two insertions.
            WordApp.Selection.TypeText(StringTable.Lookup(401739892))
            WordApp.Selection.TypeText(StringTable.Lookup(401739892))
            WordApp.Selection.MoveLeft(Unit:=Word.WdUnits.wdCharacter, Count:=1)

            Await Task.Run(Sub()
                               InvokeAiCall()
                           End Sub)
        Catch ex As Exception
            JalneVel.Log.Err(ex, True)
        End Try
    End Sub

    '读取提示词后写作
    Public Shared Async Sub StartWritingWithPrompt(prompt2 As Object)
        Try
            JalneVel.Ini.Gets(StringTable.Lookup(401748689), StringTable.Lookup(401762059), String.Empty, String.Empty, String.Empty)

            ' Same toggle as the other entry points: a call while running only stops.
            If Writing Then
                Writing = False
                RibbonUi.Invalidate()
                Exit Sub
            Else
                Writing = True
                RibbonUi.Invalidate()
            End If
            '获取的选中段落(插入点和无选区情况获取的段落全文，普通选中获取的是选中文字)
            If WordApp.Selection.Type = Word.WdSelectionType.wdSelectionIP Or WordApp.Selection.Type = Word.WdSelectionType.wdNoSelection Then
                PromptText = WordApp.Selection.Paragraphs.Item(1).Range.Text.Trim
            Else
                PromptText = WordApp.Selection.Text.Trim
            End If

            ' The prompt is prepended with no separator: prompt "P" and paragraph "text" give
            ' "Ptext".
            PromptText = prompt2 & PromptText

            WordApp.Selection.Paragraphs(WordApp.Selection.Paragraphs.Count).Range.Select()
            WordApp.Selection.MoveRight(Unit:=Word.WdUnits.wdCharacter, Count:=1)
            ' Only one string is typed here, and the cursor is not moved back as in StartWriting.
            WordApp.Selection.TypeText(StringTable.Lookup(401739892))
            ' Runs the dispatched command off the calling thread; failures return through Await
            ' into the Catch below.
            Await Task.Run(Sub()
                               InvokeAiCall()
                           End Sub)
        Catch ex As Exception
            JalneVel.Log.Err(ex, True)
        End Try
    End Sub

    '普通写作
    Private Shared Sub InsertPlainText(text As String)
        ' Behaves exactly like InsertText: types at the cursor through Selection.TypeText.
        WordApp.Selection.TypeText(text)
    End Sub


End Class
