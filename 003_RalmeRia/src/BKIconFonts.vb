''' <summary>
''' Lets the user choose three icon-font colours, loading them from INI settings when the form opens
''' and writing them back on save. On load, each colour is read as comma-separated R,G,B text, using
''' the default when the value is empty, and shown in a colour picker. Saving writes the three
''' values, then a background task recolours every icon in FontIcon.FontIconsSVG once per SVG
''' category and advances the progress bar. It then marks the button as saved and invalidates the
''' ribbon, and a flag turns away further clicks while a save is in progress.
''' </summary>
Public Class BKIconFonts
    Private Sub BKIconFonts_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim losk As String
        Dim losi As String
        losk = JalneVel.Ini.Gets(sGroup:=UserMove.SECTIONICONFONT, sItem:=UserMove.COLORSKIN, sDefault:=UserMove.COLORDEFAULT)
        losi = JalneVel.Ini.Gets(sGroup:=UserMove.SECTIONICONFONT, sItem:=UserMove.COLORINPUT, sDefault:=UserMove.COLORDEFAULT)
        Dim losn As String
        losn = JalneVel.Ini.Gets(sGroup:=UserMove.SECTIONICONFONT, sItem:=UserMove.COLORKEY, sDefault:=UserMove.COLORDEFAULT)

        ' An empty value is treated like a missing one, so each Split below gets at least the
        ' default text.
        If losk = String.Empty Then
            losk = UserMove.COLORDEFAULT
        End If
        If losi = String.Empty Then
            losi = UserMove.COLORDEFAULT
        End If
        If losn = String.Empty Then
            losn = UserMove.COLORDEFAULT
        End If

        Dim losCSV() As String
        losCSV = losk.Split(",")
        ' The string parts are converted to integers for the colour, and alpha is fixed at 255, so
        ' "10,20,30" gives an opaque colour with R=10, G=20, B=30.
        ButtonSkinColor.Value = Color.FromArgb(255, losCSV(0), losCSV(1), losCSV(2))
        losCSV = losi.Split(",")
        ButtonInputColor.Value = Color.FromArgb(255, losCSV(0), losCSV(1), losCSV(2))
        losCSV = losn.Split(",")
        ButtonKeyColor.Value = Color.FromArgb(255, losCSV(0), losCSV(1), losCSV(2))
    End Sub

    Private aSaveMsg As Boolean = False

    Private Async Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click
        If aSaveMsg Then
            Module1.ShowToast("　　已经在保存本图标字体样式设置\t\t\t\t你又点了保存图标字体样式设置\t　\t　你这么喜欢保存本图标字体样式设置吗？", "")
            Return
        End If
        ' The flag takes the value SetButtonState returns, and that value decides whether later
        ' clicks are turned away.
        aSaveMsg = NewFormFunctions.SetButtonState(ButtonOK, NewFormFunctions.ButtonState.Working, "请稍候")
        JalneVel.Ini.Sets(UserMove.SECTIONICONFONT, UserMove.COLORSKIN, $"{ButtonSkinColor.Value.R}{UserMove.COLORCSV}{ButtonSkinColor.Value.G}{UserMove.COLORCSV}{ButtonSkinColor.Value.B}", , True)
        JalneVel.Ini.Sets(UserMove.SECTIONICONFONT, UserMove.COLORINPUT, $"{ButtonInputColor.Value.R}{UserMove.COLORCSV}{ButtonInputColor.Value.G}{UserMove.COLORCSV}{ButtonInputColor.Value.B}", , True)
        JalneVel.Ini.Sets(UserMove.SECTIONICONFONT, UserMove.COLORKEY, $"{ButtonKeyColor.Value.R}{UserMove.COLORCSV}{ButtonKeyColor.Value.G}{UserMove.COLORCSV}{ButtonKeyColor.Value.B}", , True)
        Dim loCategory() As String = New String() {UserMove.SVGFileRandInput, UserMove.SVGFileMIMI, UserMove.SVGFileShortcut}
        ' The count is multiplied by three because the loop below covers three categories; with 10
        ' icons, progress runs from 1/30 up to 30/30.
        Dim losMax As Integer = FontIcon.FontIconsSVG.Count * 3
        Dim losCur As Integer = 1
        Await Task.Run(Sub()
                           For Each lo As String In loCategory
                               ' The category is passed through the shared Module1.ProductName and
                               ' read back on the next lines.
                               Module1.ProductName = lo
                               For Each keyValuePair As KeyValuePair(Of String, String) In FontIcon.FontIconsSVG()
                                   FontIcon.SetFontColor(keyValuePair.Key, CStr(Module1.ProductName))

                                   NewFormFunctions.SetProgressValue(ProgressBarSideIcon, losCur / losMax)
                                   losCur = losCur + 1
                               Next
                           Next
                       End Sub)

        aSaveMsg = NewFormFunctions.SetButtonState(ButtonOK, NewFormFunctions.ButtonState.EndWork, "已保存")

        ' Invalidation comes after the background task is awaited, so the redraw uses the
        ' recoloured icons.
        Module1.RibbonUi.Invalidate()
    End Sub

    Protected Overrides Sub WndProc(ByRef m As Message)
        ' The base handler runs first, so the result set below replaces the default answer for
        ' message 132.
        MyBase.WndProc(m)
        If (m.Msg = 132) Then
            m.Result = CType(2, IntPtr)
            Return
        End If
    End Sub


End Class
