' A translation form that runs machine translation over the paragraphs of the active Word
' document. The two language lists fill two select controls and map each selection back to a
' display name. The form restores the chosen languages and the insertion mode from, and saves them
' to, the Ini store. Button1_Click sends each non-blank paragraph to BKTranslate with those names.
' It then either inserts each result after its paragraph or gathers all results and appends them
' at the end of the document, inside one custom undo record.
Imports System.Runtime.Caching
Imports System.Threading
Imports System.Web
Imports AntdUI
Imports JalneVel
Imports RalmeRia.NewFormFunctions
Imports Newtonsoft.Json

Public Class Translation
    ''' <summary>
    ''' Position matters: the select shows only the codes in this order, so a selected index is
    ''' turned back into a display name by the same position.
    ''' </summary>
    Private 语言 As Dictionary(Of String, String) = New Dictionary(Of String, String) From {
        {"中文", "zh"},
        {"英文", "en"},
        {"意大利语", "it"},
        {"韩语", "ko"},
        {"俄语", "ru"},
        {"西班牙语", "es"},
        {"葡萄牙语", "pt"},
        {"越南语", "vi"},
        {"缅甸语", "my"},
        {"印度尼西亚", "id"},
        {"老挝语", "lo"},
        {"柬埔寨语", "km"},
        {"日语", "ja"},
        {"法语", "fr"},
        {"德语", "de"},
        {"荷兰语", "nl"},
        {"土耳其语", "tr"},
        {"泰国语", "th"},
        {"阿拉伯语", "ar"}
    }
    ''' <summary>
    ''' Same pairs without the first entry, so a code's index here is one lower than in 语言, e.g.
    ''' "ja" is 12 there but 11 here.
    ''' </summary>
    Private 语言2 As Dictionary(Of String, String) = New Dictionary(Of String, String) From {
        {"英文", "en"},
        {"意大利语", "it"},
        {"韩语", "ko"},
        {"俄语", "ru"},
        {"西班牙语", "es"},
        {"葡萄牙语", "pt"},
        {"越南语", "vi"},
        {"缅甸语", "my"},
        {"印度尼西亚", "id"},
        {"老挝语", "lo"},
        {"柬埔寨语", "km"},
        {"日语", "ja"},
        {"法语", "fr"},
        {"德语", "de"},
        {"荷兰语", "nl"},
        {"土耳其语", "tr"},
        {"泰国语", "th"},
        {"阿拉伯语", "ar"}
    }
    ''' <summary>
    ''' These hold display names, not codes, and are passed straight to Translate; the defaults
    ''' match the first entry of each list.
    ''' </summary>
    Private 目标 As String = "中文"
    Private 原语言A As String = "英文"
    '0全文,1逐句
    Private BeginType As Integer = 0

    Public Sub New()
        ' 因为这个调用是设计器所必需的。
        InitializeComponent()
        ' 在 InitializeComponent () 调用之后添加任何初始化。
    End Sub

    Private Function 按值查找键(value As String, dict As Dictionary(Of String, String)) As String
        Dim LINQ_KeyValue_Stru As KeyValuePair(Of String, String)
        ' When no value matches, FirstOrDefault yields a default pair, so the returned key is
        ' Nothing.
        LINQ_KeyValue_Stru = dict.FirstOrDefault(Function(kv) kv.Value = value)
        Return LINQ_KeyValue_Stru.Key
    End Function

    Private Function 获取并选择键(index As Integer, dict As Dictionary(Of String, String)) As String
        ' A negative or too-large index returns an empty string, e.g. -1 gives "".
        If index >= 0 AndAlso index < 语言.Count Then
            ' 获取字典的所有键  
            Dim keys As IEnumerable(Of String) = dict.Keys
            ' 获取第 index 个键
            Dim selectedValue As String = keys.ElementAt(index)
            Return selectedValue
        Else
            Return String.Empty
        End If
    End Function

    Private Function 按值查找索引(value As String, ByVal dict As Dictionary(Of String, String)) As Integer
        ' List.IndexOf returns -1 when the code is not present.
        Return dict.Values.ToList().IndexOf(value)
    End Function

    Private Sub Translation_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' When the host returns False the form is closed.
        Dim IsBakRead As Boolean = InvokeHostWithFlag("翻译", False)
        If Not IsBakRead Then
            Me.Close()
        End If
        For Each item As KeyValuePair(Of String, String) In 语言
            原语言.Items.Add(item.Value)
        Next
        For Each item As KeyValuePair(Of String, String) In 语言2
            目标语言.Items.Add(item.Value)
        Next
        ' The stored setting is a code, so it is turned back into an index, e.g. "ja" selects
        ' index 12.
        If Ini.Gets("Translation", "目标", String.Empty, String.Empty, String.Empty) <> String.Empty Then
            原语言.SelectedIndex = 按值查找索引(Ini.Gets("Translation", "目标", "zh", String.Empty, String.Empty), 语言)
        Else
            原语言.SelectedIndex = 0
        End If
        If Ini.Gets("Translation", "原语言A", String.Empty, String.Empty, String.Empty) <> String.Empty Then
            目标语言.SelectedIndex = 按值查找索引(Ini.Gets("Translation", "原语言A", "en", String.Empty, String.Empty), 语言2)
        Else
            目标语言.SelectedIndex = 0
        End If
        ' A stored 0, or no stored value, picks whole-text mode on Radio2; any other value picks
        ' Radio1.
        If Ini.Gets("Translation", "插入方式", 0, String.Empty, String.Empty) = 0 Then
            Radio2.Checked = 1
            Radio1.Checked = 0
            BeginType = 0
        Else
            Radio1.Checked = 1
            Radio2.Checked = 0
            BeginType = 1
        End If
    End Sub

    Private Sub 原语言_SelectedIndexChanged(sender As Object, e As IntEventArgs) Handles 原语言.SelectedIndexChanged
        目标 = 语言.Keys.ToList()(原语言.SelectedIndex)
        If Ini.Gets("Translation", "目标", "zh", String.Empty, String.Empty) <> 原语言.SelectedValue Then
            Ini.Sets("Translation", "目标", 原语言.SelectedValue, String.Empty, True)
        End If
    End Sub

    Private Sub 目标语言_SelectedIndexChanged(sender As Object, e As IntEventArgs) Handles 目标语言.SelectedIndexChanged
        原语言A = 语言2.Keys.ToList()(目标语言.SelectedIndex)
        If Ini.Gets("Translation", "原语言A", "en", String.Empty, String.Empty) <> 目标语言.SelectedValue Then
            Ini.Sets("Translation", "原语言A", 目标语言.SelectedValue, String.Empty, True)
        End If
    End Sub

    Private Sub Radio1_CheckedChanged(sender As Object, e As BoolEventArgs) Handles Radio1.CheckedChanged
        ' Both radios raise this event; only the one becoming checked updates the mode and the
        ' setting.
        If e.Value Then
            '增量插入
            BeginType = 1
            If Ini.Gets("Translation", "插入方式", 0, String.Empty, String.Empty) <> 1 Then
                Ini.Sets("Translation", "插入方式", 1, String.Empty, True)
            End If
        End If
    End Sub

    Private Sub Radio2_CheckedChanged(sender As Object, e As BoolEventArgs) Handles Radio2.CheckedChanged
        If e.Value Then
            '全文插入
            BeginType = 0
            If Ini.Gets("Translation", "插入方式", 0, String.Empty, String.Empty) <> 0 Then
                Ini.Sets("Translation", "插入方式", 0, String.Empty, True)
            End If
        End If
    End Sub

    Private _button1_is_run As Boolean = False
    Private Async Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' SetButtonState's return value keeps this flag set while a run is in progress, so repeat
        ' clicks are ignored.
        If _button1_is_run Then Return
        Dim appId As String = Ini.Gets("Ini_Translation", "Ini_App_ID", String.Empty, String.Empty, String.Empty)
        Dim key As String = Ini.Gets("Ini_Translation", "Ini_App_Key", String.Empty, String.Empty, String.Empty)
        If appId = String.Empty Or key = String.Empty Then
            ShowToast("翻译引擎没有配置", "Q_Ini")
            Return
        End If
        _button1_is_run = SetButtonState(Button1, ButtonState.Working, "业务文字")
        Dim data As BKTranslate = New BKTranslate(appId, key)
        Dim wd As Object = GetActiveWordTarget()
        Dim translatedParts As List(Of String) = New List(Of String)
        Dim paragraphCount As Integer = CInt(wd.Paragraphs.Count)
        ' Grouping every insertion in one custom record lets a single undo remove the whole
        ' translation; EndCustomRecord below closes it.
        CurrentUndoRecord.StartCustomRecord("翻译")
        ' Paragraphs are walked from last to first, so text inserted after a paragraph never
        ' shifts the indices of paragraphs not yet visited.
        For Current_index = wd.Paragraphs.Count To 1 Step -1
            If CStr(wd.Paragraphs(Current_index).Range.Text).Trim = String.Empty Then
                '空行
                If BeginType = 1 Then
                    '如果是逐句插入，就需要保留空行
                    translatedParts.Add(vbCr)
                End If
                '如果是全文插入就不需要保留空行
                Continue For
            End If
            ' Arguments are the paragraph text, the 原语言 select's display name and the 目标语言
            ' select's display name, in that order.
            Dim currentP_Text = data.Translate(wd.Paragraphs(Current_index).Range.Text, 目标, 原语言A)
            If BeginType = 0 Then
                Dim paragraphEnd = wd.Paragraphs(Current_index).Range
                paragraphEnd.Collapse(Microsoft.Office.Interop.Word.WdCollapseDirection.wdCollapseEnd)
                paragraphEnd.InsertBefore(currentP_Text)
            Else
                translatedParts.Add(currentP_Text)
            End If
            ' Progress counts from the end, e.g. with 10 paragraphs index 10 reports 0.1 and index
            ' 1 reports 1.0; blank paragraphs are skipped before this line.
            Await Task.Run(Sub() SetProgressValue(Progress1, (paragraphCount - Current_index + 1) / paragraphCount))
            ' Waits 200 ms on the calling thread before the next request.
            Thread.Sleep(200)
        Next
        If BeginType = 1 Then
            Dim builder As String = String.Empty
            ' Results were gathered last-to-first, so the reverse loop restores document order:
            ' paragraphs A,B give list [tB,tA] and text tA then tB.
            For i As Integer = translatedParts.Count - 1 To 0 Step -1
                builder &= translatedParts(i)
            Next
            Dim targetEnd = wd.Range
            targetEnd.Collapse(Microsoft.Office.Interop.Word.WdCollapseDirection.wdCollapseEnd)
            targetEnd.InsertBefore(builder)
        End If
        CurrentUndoRecord.EndCustomRecord()
        _button1_is_run = SetButtonState(Button1, ButtonState.EndWork, "UpDate")
    End Sub
    ''' <summary>
    ''' 设置窗口可拖拽
    ''' </summary>
    ''' <param name="m"></param>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        MyBase.WndProc(m)
        ' Message 132 is WM_NCHITTEST; returning 2 (HTCAPTION) makes a press anywhere on the form
        ' act like a press on the title bar.
        If m.Msg = 132 Then
            m.Result = 2
        End If
    End Sub
End Class
