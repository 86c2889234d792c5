Imports System.IO
Imports JalneVel

' Each Excel ribbon job of the add-in, clicked in the example host on the stand-in workbook.
Public Class ExcelJobsTests
    ''' <summary>
    ''' Writes each inner array as a row, starting at A1: element (r, c) goes to cell (r+1, c+1).
    ''' The lambda returns True only because Run takes a Function. Fill returns the same run, so a
    ''' test can write data and use the run in one Using.
    ''' </summary>
    Private Shared Function Fill(run As HostRun, ParamArray rows As Object()()) As HostRun
        run.Run(Function()
                    For r = 0 To rows.Length - 1
                        For c = 0 To rows(r).Length - 1
                            ' Text is typed as text, as a user keeps an ID number from becoming a number.
                            If TypeOf rows(r)(c) Is String Then run.Host.App.ActiveSheet.Cells(r + 1, c + 1).NumberFormat = "@"
                            run.Host.App.ActiveSheet.Cells(r + 1, c + 1).Value = rows(r)(c)
                        Next
                    Next
                    Return True
                End Function)
        Return run
    End Function

    <Fact>
    Public Sub AutoSaveIsStoredAndTheRestartedAddInSavesOnItsInterval()
        ' The first run stores the autosave setting through the baocun prompts. Disposing it ends
        ' that add-in, so the second HostRun starts fresh and has to read the setting back.
        Using run As New HostRun()
            run.Click("baocun", "A1", "1")
        End Using
        Using run As New HostRun()
            ' The loop saves only a workbook whose full name holds the looked-up marker.
            Dim file = Path.Combine(Path.GetTempPath(), "401771364.xlsx")
            run.Run(Function()
                        run.Host.App.ActiveWorkbook.SaveAs(file)
                        Return True
                    End Function)
            ' The file is deleted right after SaveAs, so only a later save by the add-in can make
            ' it exist again. The loop waits up to 50 × 100 ms = 5 s for that.
            IO.File.Delete(file)
            For i = 1 To 50
                If IO.File.Exists(file) Then Exit For
                Threading.Thread.Sleep(100)
            Next
            Assert.True(IO.File.Exists(file))
        End Using
    End Sub

    <Fact>
    Public Sub CardId1MarksInvalidIdNumbers()
        Dim valid = MyRandom.SJ_ID()
        ' The second row keeps the first 17 characters and changes the last one: it becomes "1",
        ' or "2" if the last character already was "1". For example, "…7" becomes "…1", so its
        ' check character always differs from the valid one.
        Using run = Fill(New HostRun(), {valid}, {valid.Substring(0, 17) & If(valid(17) = "1"c, "2", "1")})
            Auth.Auths("401769734") = 1
            run.Click("cardid_1", "A1:A2")
            ' The valid ID keeps a white fill, while the altered ID is marked RGB(255,204,255).
            Assert.Equal(RGB(255, 255, 255), CInt(run.Cell("A1").Interior.Color))
            Assert.Equal(RGB(255, 204, 255), CInt(run.Cell("A2").Interior.Color))
        End Using
    End Sub

    <Fact>
    Public Sub CardId4GivesTheAgeBeforeAndAfterTheBirthday()
        ' The lambda builds an 18-character ID: 6 + 8 + 4 characters. Someone born one day after
        ' the date 30 years ago has not had their birthday yet, so C1 must be 29. Someone born
        ' exactly 30 years ago today gives 30. The third row has 6 + 6 + 3 = 15 digits.
        Dim id = Function(born As Date) "110101" & born.ToString("yyyyMMdd") & "123X"
        ' An old 15-digit ID gives the year as two digits.
        Dim old = "110101" & Today.AddYears(-30).ToString("yyMMdd") & "123"
        Using run = Fill(New HostRun(), {id(Today.AddYears(-30).AddDays(1))}, {id(Today.AddYears(-30))}, {old})
            Auth.Auths("401769734") = 1
            run.Click("cardid_4", "A1:A3", "C1:C3")
            Assert.Equal(29, CInt(run.Cell("C1").Value))
            Assert.Equal(30, CInt(run.Cell("C2").Value))
            Assert.Equal(30, CInt(run.Cell("C3").Value))
        End Using
    End Sub

    <Fact>
    Public Sub IdButtonsStopQuietlyWhenTheTargetIsCancelled()
        Using run = Fill(New HostRun(), {MyRandom.SJ_ID()})
            Auth.Auths("401769734") = 1
            ' Answering "Cancel" to each button's second prompt must stop the job. The assertion
            ' checks this: the host's status label stays empty, meaning no callback error
            ' occurred.
            For Each button In {"cardid_2", "cardid_3", "cardid_4"}
                run.Click(button, "A1", "Cancel")
                ' The host's status line shows an error of the callback.
                Assert.Equal("", run.Run(Function() run.Host.Controls.OfType(Of Label)().Single().Text))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub GanttChartDrawsEachTaskOnANewSheet()
        Using run = Fill(New HostRun(), {"设计", #1/1/2026#, #1/11/2026#}, {"施工", #1/11/2026#, #1/21/2026#})
            Auth.Auths("gantetu") = 1
            run.Click("gantetu", "A1:C2")
            ' The chart goes on a new sheet. Row 1 holds the dates, so the second task is on row
            ' 3. B1 shows 1/1 and L1 shows 1/11, which is ten columns further. The first task
            ' fills K2 (1/10) but not L2, its end date. The second task fills L3, its start date.
            Assert.Equal("Sheet2", run.Run(Function() CStr(run.Host.App.ActiveSheet.Name)))
            Assert.Equal("施工", run.Cell("A3").Value)
            Assert.Equal(#1/11/2026#, CDate(run.Cell("L1").Value))
            Dim white = RGB(255, 255, 255)
            Assert.NotEqual(white, CInt(run.Cell("K2").Interior.Color))
            Assert.Equal(white, CInt(run.Cell("L2").Interior.Color))
            Assert.NotEqual(white, CInt(run.Cell("L3").Interior.Color))
        End Using
        ' Tasks that all start and end on one day.
        Using run = Fill(New HostRun(), {"设计", #1/5/2026#, #1/5/2026#}, {"施工", #1/5/2026#, #1/5/2026#})
            Auth.Auths("gantetu") = 1
            run.Click("gantetu", "A1:C2")
            ' When every task starts and ends on 1/5, the first date column B still shows 1/5.
            ' This checks that the date header starts at the earliest start date, even when all
            ' the spans are zero days long.
            Assert.Equal(#1/5/2026#, CDate(run.Cell("B1").Value))
        End Using
    End Sub

    <Fact>
    Public Sub InvoiceFilesBecomeRowsWithTheRecognisedFields()
        Dim file = Path.Combine(Path.GetTempPath(), "金额(98765.00).pdf")
        ' The file holds only a PDF header line, so the 98765.00 in its name is the one source of
        ' the amount that the test controls. K1 must be that field's header and A2 the file name.
        IO.File.WriteAllText(file, "%PDF-1.4")
        Using run As New HostRun()
            Auth.Auths("HecbYzrkdHd") = 1
            run.Click("HecbYzrkdHd", "A1", file, "Yes")
            Assert.Equal("金额", run.Cell("K1").Value)
            Assert.Equal("金额(98765.00).pdf", run.Cell("A2").Value)
            Assert.Equal(98765.0, CDbl(run.Cell("K2").Value))
        End Using
    End Sub

    <Fact>
    Public Sub InvoiceAmountIsTakenFromTheFileNameWhenAskedFor()
        Dim file = Path.Combine(Path.GetTempPath(), "金额(98765.00).pdf")
        IO.File.WriteAllText(file, "%PDF-1.4")
        Using run As New HostRun()
            ' A recognition that reads no field of the invoice: the stand-in's glyph service answers {} when asked for no word.
            Ini.Sets("API_SERVER", "OCR", HostRun.Services & "api/WebApiWordSvg.ashx", "", True)
            Auth.Auths("HecbYzrkdHd") = 1
            run.Click("HecbYzrkdHd", "A1", file, "Yes")
            Assert.Equal(98765.0, CDbl(run.Cell("K2").Value))
        End Using
    End Sub

    <Fact>
    Public Sub SplitByCopyingSheetMakesASheetForEachValue()
        ' A row without a city belongs to no sheet.
        Using run = Fill(New HostRun(), {"城市", "数"}, {"北京", 1}, {Nothing, 4}, {"上海", 2}, {"北京", 3})
            Auth.Auths("401770501") = 1
            run.Click("SplitByCopyingSheet", "A1", "A", "1", "0")
            Dim sheet = Function(name As String, address As String) run.Run(Function() CType(run.Host.App.ActiveWorkbook.Sheets, IEnumerable).Cast(Of Object)().Single(Function(s) s.Name = name).Range(address).Value)
            ' The 北京 sheet gets the two 北京 rows in their source order, so B3 is 3. The 上海 sheet
            ' gets one row, and the row with no city shows up on neither sheet.
            Assert.Equal({"北京", "北京", Nothing}, {sheet("北京", "A2"), sheet("北京", "A3"), sheet("北京", "A4")})
            Assert.Equal(3.0, sheet("北京", "B3"))
            Assert.Equal({"上海", Nothing}, {sheet("上海", "A2"), sheet("上海", "A3")})
        End Using
    End Sub

    <Fact>
    Public Sub SumByKeySkipsRowsWithAnEmptyKey()
        Using run = Fill(New HostRun(), {"城市", "数"}, {Nothing, 1})
            Auth.Auths("401772514") = 1
            run.Click("HsyqCxzs", "A1", "A", "B", "1", "0")
            ' The only data row has an empty key. The test passes only if the job still reaches
            ' its completion notice instead of stopping on that row.
            Assert.True(HostRun.Told("指定列顺序推完成"))
        End Using
    End Sub

    <Fact>
    Public Sub SpotLightTogglesTheBandOverTheSheet()
        ' CurrentSpotLight is a private shared field of RalmeRia.Excel, read by reflection because
        ' no other shown access reaches it. The band is late-bound, so MaskForm is read without a
        ' cast.
        Dim current = GetType(RalmeRia.Excel).GetField("CurrentSpotLight", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
        Using run As New HostRun()
            ' The band's window is made; laying it over the sheet needs user32's calls, which Mono lacks: the start stops there.
            run.Click("SpotLight", "C5")
            Dim band = current.GetValue(Nothing)
            Assert.NotNull(band.MaskForm)
            ' A second click on the same cell turns the band off: the shared field goes back to
            ' Nothing and the band's MaskForm is cleared.
            run.Click("SpotLight", "C5")
            Assert.Null(current.GetValue(Nothing))
            Assert.Null(band.MaskForm)
        End Using
    End Sub

    <Fact>
    Public Sub GridFormShowsTheSpecificationsAndSavesTheTable()
        ' The specifications as TypeSet reads them; its separators are hidden texts, given back as their numbers here.
        Dim records = Enumerable.Range(0, 6).Select(Function(i) String.Join("401791605", {$"n{i}", $"r{i}", "e", "o", CStr(10 + i), "1.5", "True", "False", "401791154", CStr(i)}) & ";")
        ' Each record has ten fields joined by one separator and ends with ";". The records are
        ' joined by a second separator, and the whole list ends with another ";". Types is reset
        ' so no list left by an earlier test is used.
        Ini.Sets("401799897", "401792880", String.Join("401791612", records) & ";", "", True)
        RalmeRia.TypeSet.Types = Nothing
        Using run As New HostRun()
            run.Click("GridForm", "A1")
            Dim form = run.Run(Function() Application.OpenForms.Cast(Of Form)().Single(Function(f) f.GetType().Name = "GridForm"))
            Dim grid = HostRun.Find(Of DataGridView)(form, "DataGrid")
            Dim row = Function(r As Integer) run.Run(Function() String.Join("|", grid.Rows(r).Cells.Cast(Of DataGridViewCell)().Select(Function(c) c.Value)))
            Assert.Equal("n0|r0|e|o|10|1.5|True|False|填充|0", row(0))
            ' The sixth row's first cell must be read-only.
            Assert.True(run.Run(Function() grid.Rows(5).Cells(0).ReadOnly))
            run.Run(Function()
                        grid.Rows(3).Cells(1).Value = "r3b"
                        HostRun.Find(Of Button)(form, "SaveButton").PerformClick()
                        Return True
                    End Function)
            Dim saved = Ini.Gets("ActivitySet.ini", "规格", "", "", "").Split({vbCrLf}, StringSplitOptions.None)
            Assert.Equal("n0" & vbTab & "r0" & vbTab & "e" & vbTab & "o" & vbTab & "10" & vbTab & "1.5" & vbTab & "True" & vbTab & "False" & vbTab & "填充" & vbTab & "0" & vbTab, saved(0))
            Assert.StartsWith("n3" & vbTab & "r3b" & vbTab, saved(3))
        End Using
    End Sub

    <Fact>
    Public Sub GridFormReadsTheSpecificationsAgainAfterAFailedRead()
        ' The third record's size is no number, so every read of the list fails.
        Dim records = Enumerable.Range(0, 6).Select(Function(i) String.Join("401791605", {$"n{i}", $"r{i}", "e", "o", If(i = 2, "x", CStr(10 + i)), "1.5", "True", "False", "401791154", CStr(i)}) & ";")
        Ini.Sets("401799897", "401792880", String.Join("401791612", records) & ";", "", True)
        RalmeRia.TypeSet.Types = Nothing
        Using run As New HostRun()
            ' The form is opened twice. A failed read must show no records either time, so the
            ' failure leaves no partial list behind for the second opening.
            For Each opening In {1, 2}
                run.Click("GridForm", "A1")
                Dim form = run.Run(Function() Application.OpenForms.Cast(Of Form)().Single(Function(f) f.GetType().Name = "GridForm"))
                Dim grid = HostRun.Find(Of DataGridView)(form, "DataGrid")
                ' Not the records read before the failed one, padded with empty ones.
                Assert.Equal(0, run.Run(Function() grid.Rows.Cast(Of DataGridViewRow)().Count(Function(r) r.Cells(0).Value IsNot Nothing)))
                run.Run(Function()
                            form.Close()
                            Return True
                        End Function)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub AGatedButtonWithoutALicenceOnlyTellsTheUser()
        Using run = Fill(New HostRun(), {"设计", #1/1/2026#, #1/11/2026#})
            ' No licence is set in Auths, so the gate refuses. The workbook keeps its single
            ' sheet, and the user is shown the licence notice.
            run.Click("gantetu", "A1:C1")
            Assert.Equal(1, run.Run(Function() CInt(run.Host.App.ActiveWorkbook.Sheets.Count)))
            Assert.True(HostRun.Told("没有使用此功能的授权。"))
        End Using
    End Sub

    <Fact>
    Public Sub IdCheckDigitRules()
        Using run As New HostRun()
            Dim check = Function(id As String) CBool(run.Host.AddIn.IsIdCardValid(id))
            ' An ID cut to 17 characters is rejected.
            Assert.False(check(MyRandom.SJ_ID().Substring(0, 17)))
            ' Up to 200 generated IDs are tried to find one ending in "X"; First throws if none
            ' does. Its lower-case form must still pass, so the check character is compared
            ' without regard to case.
            Dim x = Enumerable.Range(0, 200).Select(Function(i) MyRandom.SJ_ID()).First(Function(i) i.EndsWith("X"))
            Assert.True(check(x.ToLower()))
        End Using
    End Sub
End Class
