' Reads text from the active Word document or PowerPoint shape aloud through the Cognitive
' Services speech SDK, or renders it to a WAV file. ApplyVoice turns the chosen voice into
' LanguagePrefix and fills the style and role lists, whose selected values (StyleText,
' PrefixString) and the slider speed are merged into an SSML template by GetssmlString.
' SpeakButton_Click builds a speaker-bound synthesizer with SpeechConfig, takes text from GetWord,
' splits it into sentences with ForeachList and speaks them in order, highlighting each in Word
' with Word_Sel_SelectionText. SynthesizeToFile uses its own file-bound synthesizer instead. Every
' choice is written to the ini store as it changes and read back in Speech_Load.
Imports System.Runtime.InteropServices
Imports JalneVel
Imports Microsoft.CognitiveServices.Speech
Imports Microsoft.CognitiveServices.Speech.Audio
Imports Microsoft.Office.Interop
''' <summary>
''' The instance fields below are the state shared by all handlers. Every ini read and write in the
''' class passes the same first lookup key, so all saved choices sit together.
''' </summary>
Public Class Speech
    ''' <summary>
    ''' SetLastError is requested, but the static constructor never reads the error, so a failed
    ''' load is silent.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="LoadLibrary", SetLastError:=True)>
    Private Shared Function LoadLibrary(fileName As String) As IntPtr
    End Function
    ''' <summary>
    ''' Loads the native speech libraries from the folder matching the process bitness before any
    ''' synthesizer is created, so the SDK finds them already in the process. Return values are
    ''' ignored, so a missing file is not reported here. kernel32 is Windows' own: elsewhere nothing is preloaded.
    ''' </summary>
    Shared Sub New()
        If Environment.OSVersion.Platform <> PlatformID.Win32NT Then Return
        ' The folder must match the bitness of the process, because a 32-bit process cannot load
        ' 64-bit libraries or the other way round.
        If Environment.Is64BitProcess Then
            ' AppPath is joined to the subfolder with no separator in between, so AppPath must
            ' already end with a backslash.
            LoadLibrary(JalneVel.Info.AppPath & "x64\Microsoft.CognitiveServices.Speech.core.dll")
            LoadLibrary(JalneVel.Info.AppPath & "x64\SpeechSDK-Windows.dll")
        Else
            LoadLibrary(JalneVel.Info.AppPath & "x86\Microsoft.CognitiveServices.Speech.core.dll")
            LoadLibrary(JalneVel.Info.AppPath & "x86\SpeechSDK-Windows.dll")
        End If
    End Sub
    ''' <summary>
    ''' Read again from the ini store on every SpeechConfig and SynthesizeToFile call, so a key
    ''' entered while the form is open is picked up on the next run. An empty key stops synthesis
    ''' with a toast.
    ''' </summary>
    Dim Key As String = String.Empty
    ''' <summary>
    ''' Used together with Key in both FromSubscription calls.
    ''' </summary>
    Dim Region As String = StringTable.Lookup(401781880)  ' Replace with your own subscription region
    ''' <summary>
    ''' Replaced by SpeechConfig on each click that starts reading. No AudioConfig is passed, so it
    ''' plays through the default speaker, unlike the file-bound synthesizer in SynthesizeToFile.
    ''' </summary>
    Public SpeechSynthesizer As SpeechSynthesizer
    ''' <summary>
    ''' Cancel is called from the stop branch of SpeakButton_Click and from FormClosing. The reading
    ''' loop checks the token between sentences.
    ''' </summary>
    Dim cancellationTokenSource As Threading.CancellationTokenSource  ' 声明
    ''' <summary>
    ''' Holds the part of the Word document still to be searched. It is set to Nothing at the start
    ''' of each reading so the first search starts again at the current selection.
    ''' </summary>
    Dim wrApp As Microsoft.Office.Interop.Word.Range
    ''' <summary>
    ''' Filled by GetWord and read by ForeachList and SynthesizeToFile. GetWord resets it first, so
    ''' after a failed lookup it stays empty and callers stop at their empty check.
    ''' </summary>
    Dim SelectText As String = String.Empty
    ''' <summary>
    ''' Rebuilt by ForeachList for each reading. SpeakButton_Click uses its Count for the progress
    ''' fraction.
    ''' </summary>
    Dim ListText As New List(Of String)
    ''' <summary>
    ''' An SSML template whose placeholders GetssmlString replaces. The template is never changed
    ''' itself, so each sentence starts from the same text.
    ''' </summary>
    Dim ssmlString As String = StringTable.Lookup(401791861)
    ''' <summary>
    ''' Decides whether SpeakButton starts or stops. It is set by SpeakButton_Click and cleared by
    ''' the stop branch, the Finally block and ShowSynthesisResult.
    ''' </summary>
    Dim IsSpeaking As Boolean = False
    ''' <summary>
    ''' Its keys are the texts the style list shows and its values are what StyleText holds.
    ''' StyleSelect_SelectedValueChanged and Speech_Load look up shown text here.
    ''' </summary>
    Dim LanguageDictionary As New Dictionary(Of String, String) From {
        {StringTable.Lookup(401790068), StringTable.Lookup(401790073)},
        {StringTable.Lookup(401790062), StringTable.Lookup(401789971)},
        {StringTable.Lookup(401789957), StringTable.Lookup(401789966)},
        {StringTable.Lookup(401790002), StringTable.Lookup(401789991)},
        {StringTable.Lookup(401789992), StringTable.Lookup(401790429)},
        {StringTable.Lookup(401790411), StringTable.Lookup(401790456)},
        {StringTable.Lookup(401790443), StringTable.Lookup(401790364)},
        {StringTable.Lookup(401790338), StringTable.Lookup(401790391)},
        {StringTable.Lookup(401790372), StringTable.Lookup(401790293)},
        {StringTable.Lookup(401790299), StringTable.Lookup(401790284)},
        {StringTable.Lookup(401790307), StringTable.Lookup(401790236)},
        {StringTable.Lookup(401790218), StringTable.Lookup(401790247)},
        {StringTable.Lookup(401790685), StringTable.Lookup(401790662)},
        {StringTable.Lookup(401790711), StringTable.Lookup(401790712)},
        {StringTable.Lookup(401790696), StringTable.Lookup(401790623)},
        {StringTable.Lookup(401790606), StringTable.Lookup(401790655)},
        {StringTable.Lookup(401790638), StringTable.Lookup(401790547)},
        {StringTable.Lookup(401790540), StringTable.Lookup(401790577)},
        {StringTable.Lookup(401790561), StringTable.Lookup(401790570)},
        {StringTable.Lookup(401790495), StringTable.Lookup(401790476)},
        {StringTable.Lookup(401790526), StringTable.Lookup(401790499)},
        {StringTable.Lookup(401790941), StringTable.Lookup(401790918)},
        {StringTable.Lookup(401790964), StringTable.Lookup(401790969)},
        {StringTable.Lookup(401790956), StringTable.Lookup(401790865)},
        {StringTable.Lookup(401790855), StringTable.Lookup(401790856)},
        {StringTable.Lookup(401790905), StringTable.Lookup(401790894)},
        {StringTable.Lookup(401790789), StringTable.Lookup(401790798)},
        {StringTable.Lookup(401790844), StringTable.Lookup(401790817)},
        {StringTable.Lookup(401790741), StringTable.Lookup(401790750)},
        {StringTable.Lookup(401790732), StringTable.Lookup(401790769)},
        {StringTable.Lookup(401790762), StringTable.Lookup(401789145)},
        {StringTable.Lookup(401789129), StringTable.Lookup(401789176)},
        {StringTable.Lookup(401789084), StringTable.Lookup(401789057)},
        {StringTable.Lookup(401789107), StringTable.Lookup(401789092)},
        {StringTable.Lookup(401789098), StringTable.Lookup(401789019)},
        {StringTable.Lookup(401789043), StringTable.Lookup(401789024)},
        {StringTable.Lookup(401788952), StringTable.Lookup(401788981)}
    }
    ''' <summary>
    ''' Stays Nothing until Speech_Load builds it from LanguageDictionary. FillStyleSelect uses it
    ''' to turn the values in a voice's style list into the texts shown.
    ''' </summary>
    Dim LanguageDictionaryDir As Dictionary(Of String, String) = Nothing
    ''' <summary>
    ''' Does for the role list what LanguageDictionary does for styles. The keys are shown in
    ''' RoleSelect and the values go into PrefixString.
    ''' </summary>
    Dim srcDictionary As New Dictionary(Of String, String) From {
        {StringTable.Lookup(401789397), StringTable.Lookup(401789406)},
        {StringTable.Lookup(401789376), StringTable.Lookup(401789429)},
        {StringTable.Lookup(401789438), StringTable.Lookup(401789419)},
        {StringTable.Lookup(401789312), StringTable.Lookup(401789373)},
        {StringTable.Lookup(401789352), StringTable.Lookup(401789273)},
        {StringTable.Lookup(401789258), StringTable.Lookup(401789307)},
        {StringTable.Lookup(401789290), StringTable.Lookup(401789191)},
        {StringTable.Lookup(401789244), StringTable.Lookup(401789225)},
        {StringTable.Lookup(401789636), StringTable.Lookup(401789641)}
    }
    ''' <summary>
    ''' Built in Speech_Load from srcDictionary. FillRoleSelect uses it to turn values into shown
    ''' texts.
    ''' </summary>
    Dim srcDictionaryDir As Dictionary(Of String, String) = Nothing
    ''' <summary>
    ''' Every entry here needs a matching Case in ApplyVoice, otherwise choosing it disables
    ''' style and role.
    ''' </summary>
    Dim ListPrefix As New List(Of String) From {
        "中文 (台灣)",
        StringTable.Lookup(401789591),
        StringTable.Lookup(401789580),
        StringTable.Lookup(401789605),
        StringTable.Lookup(401789614),
        StringTable.Lookup(401789523),
        StringTable.Lookup(401789508),
        StringTable.Lookup(401789513),
        StringTable.Lookup(401789554),
        StringTable.Lookup(401789543),
        StringTable.Lookup(401789544),
        StringTable.Lookup(401789469),
        StringTable.Lookup(401789446),
        StringTable.Lookup(401789451),
        StringTable.Lookup(401789500),
        StringTable.Lookup(401789473),
        StringTable.Lookup(401789482),
        StringTable.Lookup(401789919),
        StringTable.Lookup(401789888),
        StringTable.Lookup(401789941),
        StringTable.Lookup(401789950),
        StringTable.Lookup(401789923),
        StringTable.Lookup(401789844),
        StringTable.Lookup(401789849),
        StringTable.Lookup(401789826),
        StringTable.Lookup(401789881),
        StringTable.Lookup(401789780),
        StringTable.Lookup(401789763),
        StringTable.Lookup(401789822),
        StringTable.Lookup(401789717),
        StringTable.Lookup(401789696)
    }
    ''' <summary>
    ''' ApplyVoice replaces this when a listed voice is chosen. Until then, and for a voice no Case
    ''' matches, GetssmlString uses the current value.
    ''' </summary>
    Dim LanguagePrefix As String = StringTable.Lookup(401789755)
    ''' <summary>
    ''' Empty means GetssmlString leaves out the language fragment.
    ''' </summary>
    Dim StyleText As String = String.Empty
    ''' <summary>
    ''' Empty means GetssmlString leaves out the voice fragment.
    ''' </summary>
    Dim PrefixString As String = String.Empty
    ''' <summary>
    ''' Kept as text, and 100 is the neutral value: GetssmlString writes the slider value minus 100.
    ''' For example, 130 gives 30 and 80 gives -20.
    ''' </summary>
    Dim SliderValue As String = CStr(100)
    ''' <summary>
    ''' Returns False without a key or on any exception. The exception is logged rather than
    ''' rethrown, so SpeakButton_Click only needs to check the Boolean.
    ''' </summary>
    Private Function SpeechConfig() As Boolean
        Try
            Key = JalneVel.Ini.Gets(StringTable.Lookup(401783332), StringTable.Lookup(401781832), String.Empty, String.Empty, String.Empty)
            If Key = String.Empty Then
                Module1.ShowToast(StringTable.Lookup(401791995), StringTable.Lookup(401783296))
                Return False
            End If
            Dim config = Microsoft.CognitiveServices.Speech.SpeechConfig.FromSubscription(Key, Region)
            ' SynthesizeToFile sets the same numeric format, so spoken and saved audio are
            ' requested the same way.
            config.OutputFormat = 8
            SpeechSynthesizer = New SpeechSynthesizer(config)
            ' Created together with the synthesizer, so FormClosing, which checks only
            ' SpeechSynthesizer, always finds a source to cancel.
            cancellationTokenSource = New Threading.CancellationTokenSource ' 初始化
            Return True

        Catch ex As Exception
            JalneVel.Log.Err(ex, False)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' The derived dictionaries must exist before ApplyVoice runs, because FillStyleSelect and FillRoleSelect
    ''' call ContainsKey on them.
    ''' </summary>
    Private Sub Speech_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' VoiceSelect lists voices in ListPrefix order, and ApplyVoice must match these exact
        ' strings.
        For Each item As String In ListPrefix
            VoiceSelect.Items.Add(item)
        Next   ' 设置下拉框的数据源
        '初始化字典
        LanguageDictionaryDir = JalneVel.BKConvert.DictionaryK2V(LanguageDictionary)
        srcDictionaryDir = JalneVel.BKConvert.DictionaryK2V(srcDictionary)
        Dim LastSelect As String = JalneVel.Ini.Gets(StringTable.Lookup(401783332), StringTable.Lookup(401783342), String.Empty, String.Empty, String.Empty)
        If LastSelect <> String.Empty Then
            ' This line runs only when the first read returned a value, so the literal default
            ' passed here does not come into play.
            VoiceSelect.Text = JalneVel.Ini.Gets(StringTable.Lookup(401783332), StringTable.Lookup(401783342), "中文 (台灣)", String.Empty, String.Empty)
            ' ApplyVoice refills both lists and resets StyleText and PrefixString to the first
            ' items. The saved style and role below must therefore be applied after it, or they
            ' would be overwritten.
            ApplyVoice(VoiceSelect.Text)
        End If
        ' The style is restored after ApplyVoice has refilled the list. The saved text must be a
        ' key of LanguageDictionary, or the indexer throws.
        Dim LastSelect2 As String = JalneVel.Ini.Gets(StringTable.Lookup(401783332), StringTable.Lookup(401746947), String.Empty, String.Empty, String.Empty)
        If LastSelect2 <> String.Empty Then
            Me.StyleSelect.Text = JalneVel.Ini.Gets(StringTable.Lookup(401783332), StringTable.Lookup(401746947), String.Empty, String.Empty, String.Empty)
            StyleText = LanguageDictionary(Me.StyleSelect.Text)
        End If

        ' The role is restored the same way, and the saved text must be a key of srcDictionary.
        Dim LastSelect3 As String = JalneVel.Ini.Gets(StringTable.Lookup(401783332), StringTable.Lookup(401746999), String.Empty, String.Empty, String.Empty)
        If LastSelect3 <> String.Empty Then
            Me.RoleSelect.Text = JalneVel.Ini.Gets(StringTable.Lookup(401783332), StringTable.Lookup(401746999), String.Empty, String.Empty, String.Empty)
            PrefixString = srcDictionary(Me.RoleSelect.Text)
        End If

        ' The saved speed is applied only when it differs from the default string the read falls
        ' back to. In that case both the slider and SliderValue take it.
        Dim LastSlider As String = JalneVel.Ini.Gets(StringTable.Lookup(401783332), StringTable.Lookup(401747000), StringTable.Lookup(401746989), String.Empty, String.Empty)
        If LastSlider <> StringTable.Lookup(401746989) Then
            Me.SpeedSlider.Value = JalneVel.BKMath.Str2Int(JalneVel.Ini.Gets(StringTable.Lookup(401783332), StringTable.Lookup(401747000), StringTable.Lookup(401746989), String.Empty, String.Empty))
            SliderValue = CStr(Me.SpeedSlider.Value)
        End If
        ' Export inserts audio into a PowerPoint slide, so it is enabled only when a PowerPoint
        ' instance is present when the form loads.
        If Module1.PowerPointApp IsNot Nothing Then
            ExportButton.Enabled = True
        Else
            ExportButton.Enabled = False
        End If
    End Sub
    Private Sub TitleBar_Click(sender As Object, e As EventArgs) Handles TitleBar.Click
    End Sub
    ''' <summary>
    ''' The event argument is late bound, and its Value is taken as the voice text.
    ''' </summary>
    Private Sub SelectLanguage(sender As Object, e As Object) Handles VoiceSelect.SelectedValueChanged
        ApplyVoice(e.Value)
    End Sub
    ''' <summary>
    ''' Each Case sets LanguagePrefix plus two list strings for the voice: Language for styles and
    ''' PrefixList for roles. Items in each list are separated by commas or "、". The choice is
    ''' saved, and then both combos are refilled. If voiceName matches no Case, LanguagePrefix keeps
    ''' its previous value and both lists come out empty and disabled.
    ''' </summary>
    Private Sub ApplyVoice(ByVal voiceName As String)
        Dim Language As String = String.Empty
        Dim PrefixList As String = String.Empty
        ' 使用 Select Case 语句根据不同的字符串值赋值
        Select Case voiceName
            ' Voices with no styles or roles end up with both combos disabled, and StyleText and
            ' PrefixString become empty.
            Case "中文 (台灣)"
                LanguagePrefix = StringTable.Lookup(401783772)
                StyleText = String.Empty
                PrefixList = String.Empty
            Case StringTable.Lookup(401789591)
                LanguagePrefix = StringTable.Lookup(401747415)
                StyleText = String.Empty
                PrefixList = String.Empty
            Case StringTable.Lookup(401789580)
                LanguagePrefix = StringTable.Lookup(401747452)
                StyleText = String.Empty
                PrefixList = String.Empty
            Case StringTable.Lookup(401789605)
                LanguagePrefix = StringTable.Lookup(401747352)
                Language = StringTable.Lookup(401747378)
                PrefixList = String.Empty
            Case StringTable.Lookup(401789614)
                LanguagePrefix = StringTable.Lookup(401747220)
                Language = StringTable.Lookup(401789991)
                PrefixList = String.Empty
            Case StringTable.Lookup(401789523)
                LanguagePrefix = StringTable.Lookup(401747209)
                Language = StringTable.Lookup(401747232)
                PrefixList = StringTable.Lookup(401747475)
            Case StringTable.Lookup(401789508)
                LanguagePrefix = StringTable.Lookup(401747849)
                Language = StringTable.Lookup(401747875)
                PrefixList = String.Empty
            Case StringTable.Lookup(401789513)
                LanguagePrefix = StringTable.Lookup(401747836)
                Language = StringTable.Lookup(401789991)
                PrefixList = String.Empty
            Case StringTable.Lookup(401789554)
                LanguagePrefix = StringTable.Lookup(401747731)
                Language = StringTable.Lookup(401747764)
                PrefixList = String.Empty
            Case StringTable.Lookup(401789543)
                LanguagePrefix = StringTable.Lookup(401745964)
                Language = StringTable.Lookup(401746375)
                PrefixList = String.Empty
            Case StringTable.Lookup(401789544)
                LanguagePrefix = StringTable.Lookup(401746272)
                Language = StringTable.Lookup(401746181)
                PrefixList = String.Empty
            Case StringTable.Lookup(401789469)
                LanguagePrefix = StringTable.Lookup(401746662)
                Language = String.Empty
                PrefixList = String.Empty
            Case StringTable.Lookup(401789446)
                LanguagePrefix = StringTable.Lookup(401746584)
                Language = String.Empty
                PrefixList = String.Empty
            Case StringTable.Lookup(401789451)
                LanguagePrefix = StringTable.Lookup(401746610)
                Language = String.Empty
                PrefixList = String.Empty
            Case StringTable.Lookup(401789500)
                LanguagePrefix = StringTable.Lookup(401746516)
                Language = String.Empty
                PrefixList = String.Empty
            Case StringTable.Lookup(401789473)
                LanguagePrefix = StringTable.Lookup(401746510)
                Language = StringTable.Lookup(401746528)
                PrefixList = String.Empty
            Case StringTable.Lookup(401789482)
                LanguagePrefix = StringTable.Lookup(401746937)
                Language = StringTable.Lookup(401790769)
                PrefixList = String.Empty
            Case StringTable.Lookup(401789919)
                LanguagePrefix = StringTable.Lookup(401746832)
                Language = StringTable.Lookup(401746826)
                PrefixList = String.Empty
            Case StringTable.Lookup(401789888)
                LanguagePrefix = StringTable.Lookup(401746751)
                Language = StringTable.Lookup(401745110)
                PrefixList = String.Empty
            Case StringTable.Lookup(401789941)
                LanguagePrefix = StringTable.Lookup(401745053)
                Language = StringTable.Lookup(401745077)
                PrefixList = StringTable.Lookup(401745398)
            Case StringTable.Lookup(401789950)
                LanguagePrefix = StringTable.Lookup(401745333)
                Language = StringTable.Lookup(401745327)
                PrefixList = String.Empty
            Case StringTable.Lookup(401789923)
                LanguagePrefix = StringTable.Lookup(401745208)
                Language = StringTable.Lookup(401745616)
                PrefixList = StringTable.Lookup(401747475)
            Case StringTable.Lookup(401789844)
                LanguagePrefix = StringTable.Lookup(401745503)
                Language = StringTable.Lookup(401745527)
                PrefixList = StringTable.Lookup(401745818)
            Case StringTable.Lookup(401789849)
                LanguagePrefix = StringTable.Lookup(401745757)
                Language = String.Empty
                PrefixList = String.Empty
            Case StringTable.Lookup(401789826)
                LanguagePrefix = StringTable.Lookup(401745780)
                Language = String.Empty
                PrefixList = String.Empty
            Case StringTable.Lookup(401789881)
                LanguagePrefix = StringTable.Lookup(401745684)
                Language = String.Empty
                PrefixList = String.Empty
            Case StringTable.Lookup(401789780)
                LanguagePrefix = StringTable.Lookup(401745716)
                Language = String.Empty
                PrefixList = String.Empty
            Case StringTable.Lookup(401789763)
                LanguagePrefix = StringTable.Lookup(401744081)
                Language = String.Empty
                PrefixList = String.Empty
            Case StringTable.Lookup(401789822)
                LanguagePrefix = StringTable.Lookup(401744114)
                Language = String.Empty
                PrefixList = String.Empty
            Case StringTable.Lookup(401789717)
                LanguagePrefix = StringTable.Lookup(401744029)
                Language = String.Empty
                PrefixList = String.Empty
            Case StringTable.Lookup(401789696)
                LanguagePrefix = StringTable.Lookup(401744057)
                Language = String.Empty
                PrefixList = String.Empty
        End Select
        ' The voice is saved before the lists are refilled, so Speech_Load restores it first and
        ' the saved style and role afterwards.
        JalneVel.Ini.Sets(StringTable.Lookup(401783332), StringTable.Lookup(401783342), voiceName, String.Empty, True)
        FillStyleSelect(Language)
        FillRoleSelect(PrefixList)
    End Sub
    ''' <summary>
    ''' For example, "a、b" becomes "a,b" and splits into "a" and "b". Each part that is a key of
    ''' LanguageDictionaryDir is shown as its mapped text, and each other part is shown unchanged.
    ''' StyleText becomes "a", the raw first part.
    ''' </summary>
    Private Sub FillStyleSelect(ByVal _Language As String)
        StyleSelect.Items.Clear()   '清空数据

        If _Language = String.Empty Then
            Me.StyleSelect.Text = String.Empty
            Me.StyleSelect.Enabled = False   '设置下拉框的不可用
        Else
            Me.StyleSelect.Enabled = True   '设置下拉框的可用
        End If

        '使用逗号分隔 Language 字符串
        _Language = _Language.Replace("、"c, ","c)
        ' An empty input still gives one empty part, so the disabled combo holds a single empty
        ' item.
        Dim stringArray As String() = _Language.Split(","c)
        '遍历数组并添加到 ComboBox
        For Each item As String In stringArray
            ' A part missing from the dictionary is shown as it is, so its value and shown text
            ' are the same.
            If LanguageDictionaryDir.ContainsKey(item) Then
                item = LanguageDictionaryDir(item)  '语言代码
            End If
            StyleSelect.Items.Add(item)
        Next

        ' Split always returns at least one element, so Items(0) exists. StyleText takes its code,
        ' not the name shown. Empty input yields a single empty item, and StyleText becomes empty,
        ' which GetssmlString treats as no language setting.
        Me.StyleSelect.Text = Me.StyleSelect.Items(0)
        StyleText = stringArray(0)
    End Sub
    ''' <summary>
    ''' Works like FillStyleSelect, but uses srcDictionaryDir and sets PrefixString. A voice with no
    ''' roles leaves a disabled combo with one empty item.
    ''' </summary>
    Private Sub FillRoleSelect(ByVal PrefixStr As String)
        RoleSelect.Items.Clear()   '清空数据

        If PrefixStr = String.Empty Then
            Me.RoleSelect.Text = String.Empty
            Me.RoleSelect.Enabled = False   '设置下拉框的不可用
        Else
            Me.RoleSelect.Enabled = True   '设置下拉框的可用
        End If
        '使用逗号分隔 Language 字符串
        PrefixStr = PrefixStr.Replace("、"c, ","c)
        ' Both "、" and "," separate entries, because the first is rewritten to the second before
        ' splitting.
        Dim stringArray As String() = PrefixStr.Split(","c)
        '遍历数组并添加到 ComboBox
        For Each item As String In stringArray
            ' A value missing from srcDictionaryDir is shown unchanged.
            If srcDictionaryDir.ContainsKey(item) Then
                item = srcDictionaryDir(item)  '语言代码
            End If
            RoleSelect.Items.Add(item)
        Next

        ' Split always returns at least one element, so Items(0) exists. PrefixString takes its
        ' value, not the name shown. Empty input leaves PrefixString empty, and no voice setting
        ' is written.
        Me.RoleSelect.Text = Me.RoleSelect.Items(0)
        PrefixString = stringArray(0)
    End Sub
    ''' <summary>
    ''' Called only by SynthesizeToFile. It maps the result reason to a toast, writes any
    ''' cancellation details to the trace output, and then clears IsSpeaking whatever the reason
    ''' was.
    ''' </summary>
    Private Sub ShowSynthesisResult(ByVal ssml As SpeechSynthesisResult)
        Select Case ssml.Reason
            Case ResultReason.Canceled
                CToast.Success(StringTable.Lookup(401781767))
                Dim cancellation = SpeechSynthesisCancellationDetails.FromResult(ssml)
                If ssml.Reason = ResultReason.Canceled Then
                    Trace.WriteLine($"CANCELED: ErrorDetails={cancellation.ErrorDetails}")
                End If
            Case ResultReason.SynthesizingAudioCompleted
                CToast.Success(StringTable.Lookup(401781780))
            Case Else
                CToast.Err(StringTable.Lookup(401781814))
        End Select
        ' Cleared even though the file path never set it, so a file synthesis that ends during a
        ' spoken reading also ends that loop at its next IsSpeaking check.
        IsSpeaking = False
    End Sub
    ''' <summary>
    ''' Word is checked before PowerPoint, so when both are present the text always comes from Word.
    ''' PowerPoint failures only show a toast and leave SelectText empty.
    ''' </summary>
    Private Sub GetWord()
        SelectText = String.Empty
        If Module1.WordApp IsNot Nothing Then
            Dim WordSelectionRange As Microsoft.Office.Interop.Word.Range = Module1.WordApp.Selection.Range
            ' A non-empty selection is read as it is. A bare cursor falls to the Else branch.
            If WordSelectionRange.Start <> WordSelectionRange.End Then
                SelectText = WordSelectionRange.Text   ' 获取选中的文本
            Else
                With Module1.WordApp.Selection.Range
                    ' Extending to wdStory reads from the cursor to the end of the main text. For
                    ' example, a cursor placed mid-document reads the rest of the document.
                    .MoveEnd(Microsoft.Office.Interop.Word.WdUnits.wdStory) '调整范围到文档末尾
                    SelectText = .Text    ' 获取选中的文本
                End With
            End If
        ElseIf Module1.PowerPointApp IsNot Nothing Then
            ' Only a shape selection is accepted, and with several shapes selected only the first
            ' one is read.
            If Module1.PowerPointApp.ActiveWindow.Selection.Type = Microsoft.Office.Interop.PowerPoint.PpSelectionType.ppSelectionShapes Then
                Dim selectedShape As Microsoft.Office.Interop.PowerPoint.Shape = Module1.PowerPointApp.ActiveWindow.Selection.ShapeRange(1)
                If Not selectedShape.HasTextFrame Then
                    Module1.ShowToast(StringTable.Lookup(401799832), StringTable.Lookup(401783296))
                    Exit Sub
                End If
                Dim textRange As Microsoft.Office.Interop.PowerPoint.TextRange = selectedShape.TextFrame.TextRange
                SelectText = textRange.Text
            Else
                Module1.ShowToast(StringTable.Lookup(401799789), StringTable.Lookup(401783296))
            End If
        End If

    End Sub
    ''' <summary>
    ''' Splits SelectText into pieces that end just after each delimiter, and each piece is trimmed.
    ''' For example, "Hi。OK?" gives "Hi。" and "OK?". Text after the last delimiter becomes a final
    ''' piece. Text that ends in a delimiter adds a final empty piece, because the search starts at
    ''' Length and returns -1. Two delimiters in a row give a piece that holds only the second one.
    ''' </summary>
    Private Sub ForeachList()
        ListText.Clear()
        Dim str As String = String.Empty
        '设置分句的符号,可自行增加
        Dim endSymbols As Char() = {"。"c, "?"c, "？"c, "!"c, "！"c, vbCr, vbCrLf, "："c, ":"c}
        Dim startIndex As Integer = 0
        Dim index As Integer = 0
        ' Empty SelectText never enters the loop and leaves ListText empty. Both callers stop
        ' before that can happen.
        While index < SelectText.Length
            index = SelectText.IndexOfAny(endSymbols, startIndex)
            If index = -1 Then
                ' 添加最后一个片段
                str = SelectText.Substring(startIndex).Trim()
                ListText.Add(str)
                Exit While
            End If

            ' The length includes the delimiter itself: a delimiter at index 5 with startIndex 0
            ' takes 6 characters.
            str = SelectText.Substring(startIndex, index - startIndex + 1).Trim()
            ListText.Add(str)
            startIndex = index + 1
        End While
    End Sub
    ''' <summary>
    ''' Each fragment is built only when its source is set, and otherwise it replaces its
    ''' placeholder with an empty string. The text placeholder is replaced last, so placeholder-like
    ''' text inside the document is never substituted. The text is XML-escaped so &amp;, &lt; and
    ''' &gt; cannot break the SSML.
    ''' </summary>
    Private Function GetssmlString(ByVal _Document As String) As Object
        Dim Lang As String = String.Empty
        Dim Voice As String = String.Empty
        Dim Sped As String = String.Empty

        '朗读文本时的语言
        If StyleText <> String.Empty Then
            Lang = String.Format(StringTable.Lookup(401743984), StyleText)
        End If
        '语音包
        If PrefixString <> String.Empty Then
            Voice = String.Format(StringTable.Lookup(401743970), PrefixString)
        End If
        'Sped
        If SliderValue <> String.Empty Then
            ' The template fragment gets the offset from 100. For example, a slider at 120
            ' produces 20.
            Sped = String.Format(StringTable.Lookup(401743901), CDbl(SliderValue) - 100)
        End If
        Return ssmlString.Replace(StringTable.Lookup(401743887), LanguagePrefix).Replace(StringTable.Lookup(401743935), Lang).Replace(StringTable.Lookup(401743917), Voice).Replace(StringTable.Lookup(401744336), Sped).Replace(StringTable.Lookup(401744327), System.Security.SecurityElement.Escape(_Document))
    End Function
    ''' <summary>
    ''' Highlights the sentence being spoken by searching forward in wrApp. After each match wrApp
    ''' is narrowed to begin after it, so a sentence that appears twice is found at its next place.
    ''' Callers must check that WordApp is set.
    ''' </summary>
    Private Sub Word_Sel_SelectionText(ByVal _LanguageText As String)
        If wrApp Is Nothing Then
            ' When the active target is the active document, the search runs from the selection
            ' start to the end of the document. Otherwise the range comes from a late-bound
            ' property read on the target.
            If Module1.GetActiveWordTarget() Is Module1.WordApp.ActiveDocument Then
                wrApp = Module1.WordApp.Selection.Range '获取当前激活的 Document 中选定的区域
                wrApp.SetRange(wrApp.Start, Module1.WordApp.ActiveDocument.Content.End)    ' 设置范围
            Else
                wrApp = CType(CallByName(Module1.GetActiveWordTarget(), StringTable.Lookup(401744330), CallType.Get), Microsoft.Office.Interop.Word.Range)
            End If
        End If
        ' 定位文字
        With wrApp.Find
            ' Word searches for at most 255 characters, so a longer sentence is found by its start
            ' and selected whole.
            .Text = Strings.Left(_LanguageText, 255)
            .Forward = True '向下搜索
            .Wrap = Microsoft.Office.Interop.Word.WdFindWrap.wdFindStop
            .Format = False
            .MatchCase = False
            .MatchWholeWord = False
            .MatchWildcards = False
            .MatchSoundsLike = False   '设置为True，则可以搜索发音与设置内容相似的词语，如设置为”size”，还会搜索到“sighs”。
            .MatchAllWordForms = False    ' 设为True，则搜索时，会替换同根词，如搜索”sit”，还将搜索到”sits”，”sat” 及”sitting”
            ' If the sentence is not found, nothing is selected. The search region stays as Find
            ' left it.
            If .Execute() Then
                Dim startIndex As Integer = wrApp.Start
                ' The end comes from the full sentence length, not the length that was searched.
                ' For example, a match at 40 for a 300-character sentence selects 40 to 340, and
                ' the next search starts at 340. This assumes the document holds the trimmed
                ' sentence character for character.
                Dim endIndex As Integer = startIndex + _LanguageText.Length
                ' 更新 wrApp 的范围以包含找到的文本
                wrApp.SetRange(startIndex, endIndex)
                wrApp.Select()
                ' 重新定位 wrApp 到文档的全文范围
                wrApp.SetRange(endIndex, Module1.WordApp.ActiveDocument.Content.End)
            End If
        End With
    End Sub
    ''' <summary>
    ''' The shown text is saved, not the value, and Speech_Load turns it back into a value through
    ''' LanguageDictionary. Empty or unknown texts, such as items shown unchanged, leave StyleText
    ''' and the ini entry untouched.
    ''' </summary>
    Private Sub StyleSelect_SelectedValueChanged(sender As Object, e As Object) Handles StyleSelect.SelectedValueChanged
        If e.Value <> String.Empty And LanguageDictionary.ContainsKey(e.Value) Then
            StyleText = LanguageDictionary(e.Value)
            JalneVel.Ini.Sets(StringTable.Lookup(401783332), StringTable.Lookup(401746947), e.Value, String.Empty, True)
        End If
    End Sub
    ''' <summary>
    ''' Mirrors the style handler: the shown role is saved, and PrefixString takes its srcDictionary
    ''' value. Unknown texts are ignored.
    ''' </summary>
    Private Sub RoleSelect_SelectedValueChanged(sender As Object, e As Object) Handles RoleSelect.SelectedValueChanged
        If e.Value <> String.Empty And srcDictionary.ContainsKey(e.Value) Then
            PrefixString = srcDictionary(e.Value)
            JalneVel.Ini.Sets(StringTable.Lookup(401783332), StringTable.Lookup(401746999), e.Value, String.Empty, True)
        End If
    End Sub
    ''' <summary>
    ''' The integer is stored as text in SliderValue. GetssmlString converts it back with CDbl.
    ''' </summary>
    Private Sub SpeedSlider_ValueChanged(sender As Object, e As AntdUI.IntEventArgs) Handles SpeedSlider.ValueChanged
        SliderValue = e.Value
        JalneVel.Ini.Sets(StringTable.Lookup(401783332), StringTable.Lookup(401747000), e.Value, String.Empty, True)
    End Sub
    Private Async Sub StopSpeaking()
        '先停止朗读
        Await SpeechSynthesizer.StopSpeakingAsync
        SpeakButton.Text = "重置"
        IsSpeaking = False
    End Sub
    ''' <summary>
    ''' Cancel stops the loop before the next sentence, and StopSpeakingAsync cuts the current
    ''' audio. Being Async Sub, the handler returns at the Await, so closing does not wait for the
    ''' stop to finish.
    ''' </summary>
    Private Async Sub Speech_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If SpeechSynthesizer IsNot Nothing Then
            cancellationTokenSource.Cancel()
            Await SpeechSynthesizer.StopSpeakingAsync
        End If
    End Sub
    ''' <summary>
    ''' Uses its own synthesizer bound to a WAV file, separate from the speaker-bound one, and
    ''' speaks the whole of SelectText, not the sentence list. With a Nothing path the file goes to
    ''' a temp folder and is opened afterwards. With a given path it is only written. It returns
    ''' Nothing on every path.
    ''' </summary>
    Private Async Function SynthesizeToFile(ByVal FilePath As String) As Task(Of Word.Task)
        Key = JalneVel.Ini.Gets(StringTable.Lookup(401783332), StringTable.Lookup(401781832), String.Empty, String.Empty, String.Empty)
        If Key = String.Empty Then
            Module1.ShowToast(StringTable.Lookup(401791995), StringTable.Lookup(401783296))
            Return Nothing
        End If
        Dim config = Microsoft.CognitiveServices.Speech.SpeechConfig.FromSubscription(Key, Region)
        config.OutputFormat = 8
        Dim OutputPath As String
        If FilePath Is Nothing Then
            ' The temp file name is built from a prefix, the current time in a fixed format, and
            ' an extension.
            Dim FileName As String = StringTable.Lookup(401783781) & DateTime.Now.ToString(StringTable.Lookup(401783790)) & StringTable.Lookup(401783680)
            OutputPath = JalneVel.BKFile.CreateTempDir() & FileName
        Else
            OutputPath = FilePath
        End If
        Dim OutputConfig = AudioConfig.FromWavFileOutput(OutputPath)
        Dim Synthesizer = New SpeechSynthesizer(config, OutputConfig)
        ' Both are released before the file is opened or inserted, so it is complete and no longer held.
        Try
            ShowSynthesisResult(Await Synthesizer.SpeakSsmlAsync(GetssmlString(SelectText)))
        Finally
            Synthesizer.Dispose()
            OutputConfig.Dispose()
        End Try
        If FilePath Is Nothing Then
            ' The finished file is handed to Process.Start with its path appended to an argument
            ' string. This happens only for the temp-file case.
            Process.Start(StringTable.Lookup(401771247), StringTable.Lookup(401797956) & OutputPath)
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' One button both starts and stops. While speaking, it cancels the loop and stops the audio.
    ''' Otherwise it creates a fresh synthesizer and reads the current text sentence by sentence.
    ''' </summary>
    Private Async Sub SpeakButton_Click(sender As Object, e As EventArgs) Handles SpeakButton.Click
        If IsSpeaking And SpeechSynthesizer IsNot Nothing Then
            cancellationTokenSource.Cancel() '中断循环
            ' The token is cancelled first, so the loop exits at its check after the current
            ' sentence returns instead of moving on.
            Await SpeechSynthesizer.StopSpeakingAsync
            SpeakButton.Text = "重置"
            IsSpeaking = False
            Exit Sub
        ElseIf Not SpeechConfig() Then
            Exit Sub
        End If
        IsSpeaking = True
        SpeakButton.Text = StringTable.Lookup(401791932)

        ' Clearing wrApp makes the first Word search start at the selection the user has now.
        wrApp = Nothing     ' 重置wordWritingTool范围
        NewFormFunctions.SetProgressValue(SpeakProgress, 0 / ListText.Count)  ' 进度条

        ' An empty result covers every failure in GetWord, including no host, no shape and no text
        ' frame. The state is restored before exiting.
        GetWord()
        If SelectText = String.Empty Then
            Module1.ShowToast(StringTable.Lookup(401791905), StringTable.Lookup(401783296))
            SpeakButton.Text = "重置"
            IsSpeaking = False
            Exit Sub
        End If
        '遍历每个分句，进行朗读
        ForeachList()

        ' A new source for each run, so a cancel left over from an earlier run cannot end this
        ' one.
        cancellationTokenSource = New Threading.CancellationTokenSource
        Dim cancellationToken = cancellationTokenSource.Token
        Dim i As Integer = 1
        Try
            ' Each piece is highlighted in Word, then spoken and awaited, so sentences play
            ' strictly in order.
            For Each Sin As String In ListText
                If cancellationToken.IsCancellationRequested Then
                    Exit For     ' 停止朗读
                End If
                Trace.WriteLine(Sin)
                ' 显示朗读内容
                If Module1.WordApp IsNot Nothing Then Word_Sel_SelectionText(Sin)

                '转换音频 
                Dim result = Task.Run(Async Function()
                                          Await SpeechSynthesizer.SpeakSsmlAsync(GetssmlString(Sin))
                                      End Function, cancellationToken)
                Await result

                ' Checked after the await, so a stop during a sentence does not move the progress
                ' bar on.
                If cancellationToken.IsCancellationRequested Then
                    Exit For     ' 停止朗读
                End If
                '进度条
                NewFormFunctions.SetProgressValue(SpeakProgress, i / ListText.Count)
                i = i + 1
                ' IsSpeaking is also cleared by ShowSynthesisResult, so a file synthesis that ends
                ' meanwhile stops this loop too.
                If IsSpeaking = False Then
                    Exit For
                End If
            Next
        Catch IsC As OperationCanceledException
            JalneVel.Log.Err(IsC, True)
        Finally
            ' Runs on every exit, whether finished, cancelled or thrown, so the button and the
            ' state always return to idle.
            SpeakButton.Text = "重置"
            IsSpeaking = False
        End Try
    End Sub
    ''' <summary>
    ''' Whitespace-only text is rejected here, a stricter check than the exact-empty check in
    ''' SpeakButton_Click. The result is written to a temp WAV and opened.
    ''' </summary>
    Private Async Sub ReadSelectionButton_Click(sender As Object, e As EventArgs) Handles ReadSelectionButton.Click
        GetWord()
        If SelectText.Trim = String.Empty Then
            Module1.ShowToast(StringTable.Lookup(401791836), StringTable.Lookup(401783296))
            Exit Sub
        End If
        Await SynthesizeToFile(Nothing)
    End Sub
    ''' <summary>
    ''' The audio is written to a temp file with a fixed name and embedded in the current slide at
    ''' 100, 100 points.
    ''' </summary>
    Private Async Sub ExportButton_Click(sender As Object, e As EventArgs) Handles ExportButton.Click
        GetWord()
        If SelectText.Trim = String.Empty Then
            Module1.ShowToast(StringTable.Lookup(401791836), StringTable.Lookup(401783296))
            Exit Sub
        End If
        ' 检查是否为文本形状
        If Module1.PowerPointApp.ActiveWindow.Selection.Type = Microsoft.Office.Interop.PowerPoint.PpSelectionType.ppSelectionShapes Then
            Dim selectedShape As Microsoft.Office.Interop.PowerPoint.Shape = Module1.PowerPointApp.ActiveWindow.Selection.ShapeRange(1)
            If Not selectedShape.HasTextFrame Then
                Module1.ShowToast(StringTable.Lookup(401799832), StringTable.Lookup(401783296))
                Exit Sub
            End If

            Dim textRange As Microsoft.Office.Interop.PowerPoint.TextRange = selectedShape.TextFrame.TextRange
            Dim text As String = textRange.Text
            Dim OSrc As String = JalneVel.BKFile.CreateTempDir() & StringTable.Lookup(401799869)
            ' A given path means SynthesizeToFile writes the file but does not open it.
            Await SynthesizeToFile(OSrc)
            ' The file is embedded rather than linked, so the presentation does not depend on the
            ' temp file. Without a key no file was written, and there is nothing to insert.
            If IO.File.Exists(OSrc) Then Module1.PowerPointApp.ActiveWindow.View.Slide.Shapes.AddMediaObject2(OSrc, LinkToFile:=Microsoft.Office.Core.MsoTriState.msoFalse, SaveWithDocument:=Microsoft.Office.Core.MsoTriState.msoTrue, Left:=100, Top:=100, Width:=-1, Height:=-1)
        Else
            Module1.ShowToast(StringTable.Lookup(401799789), StringTable.Lookup(401783296))
        End If
    End Sub
End Class
