' Ribbon button handlers on the partial Excel class: one works out ages from ID numbers in the
' selection, one tests the check character of an 18-character ID, one fills the selection with
' random sample data, and one draws a Gantt-style chart on a new sheet from a three-column
' selection. Each handler first lets ShuoMingShu.OpenHelpForTag take the click and stops if it
' does. The age and chart handlers also stop unless Module1.InvokeHostWithFlag returns True. Every
' handler reads and writes through ExcelApp and its current Selection.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports System.Net.Http
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Xml.Linq
Imports System.Xml.XPath
Imports AntdUI
Imports JalneVel
Imports Newtonsoft
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Drawing


Partial Public Class Excel
    ''' <summary>
    ''' Writes one age per selected ID into a target range picked with an input box, keeping each
    ''' result on the row that matches the source cell's position in the selection.
    ''' </summary>
    Public Sub Button_cardid_4(Control As Microsoft.Office.Core.IRibbonControl)
        If ShuoMingShu.OpenHelpForTag(Control) Then

            Exit Sub
        End If
        If Not Module1.InvokeHostWithFlag(StringTable.Lookup(401769734), False) Then
            Exit Sub
        End If
        Dim x As String
        Dim SELECT_SHEET_RANGE As Object = Module1.ExcelApp.Selection
        If SELECT_SHEET_RANGE Is Nothing Then
            Exit Sub
        End If
        ' Type 8 makes InputBox return a Range the user picks on the sheet.
        Dim cfgRg As Object = ExcelApp.InputBox("请输入第一行单元格行号：", StringTable.Lookup(401770160), , , , , , 8)
        Dim iRow = 0
        ' A cancelled input box gives False instead of a Range.
        If TypeOf cfgRg Is Microsoft.Office.Interop.Excel.Range Then
            Dim multiRowTarget = 0
            ' A multi-row target must have at least as many rows as the selection, and result n
            ' then goes to its row n. A one-row target only supplies a starting cell, and results
            ' run down from it.
            If cfgRg.Rows.Count > 1 Then
                If cfgRg.Rows.Count < SELECT_SHEET_RANGE.Rows.Count Then
                    Module1.ShowToast("行号必须大于第一行！", "提示")
                    Exit Sub
                Else
                    multiRowTarget = 1
                End If

            End If
            iRow = 1
            ' iRow also advances for empty and short cells, so results stay aligned with their
            ' source rows.
            For Each cel As Microsoft.Office.Interop.Excel.Range In SELECT_SHEET_RANGE
                If cel.Value IsNot Nothing Then
                    x = cel.Value.ToString.Trim
                    Dim age As String = "18"
                    If x.Length > 14 Then
                        ' An 18-character ID carries the birth date as digits 7–14 (year, month,
                        ' day). Values of 14 characters or fewer are left untouched. An old
                        ' 15-digit ID has a two-digit year of the 1900s, so 19 is put before it.
                        If x.Length = 15 Then x = x.Substring(0, 6) & "19" & x.Substring(6)
                        ' These string-to-Integer assignments rely on implicit conversion, so
                        ' non-digit characters in the date part raise an error.
                        Dim year As Integer = x.Substring(6, 4)
                        Dim month As Integer = x.Substring(10, 2)
                        Dim day As Integer = x.Substring(12, 2)
                        Dim year1 As Integer = Format(Now(), "yyyy")
                        Dim month1 As Integer = Format(Now(), "MM")
                        Dim day1 As Integer = Format(Now(), "dd")
                        age = year1 - year
                        ' The year difference drops by one until this year's birthday: born on the
                        ' 15th of the current month and today is the 10th, 34 becomes 33.
                        If month1 < month Or (month1 = month And day1 < day) Then
                            age = age - 1
                        End If
                        If multiRowTarget = 1 Then
                            ' The value is written through ExcelApp.Selection below, so the
                            ' destination cell is activated first.
                            cfgRg.Rows(iRow).Activate()
                        Else
                            ' Reads properties of cfgRg by names held in StringTable and uses the
                            ' resulting text as an address on the active sheet. The next line
                            ' keeps its column and moves down iRow - 1 rows, so the first selected
                            ' cell maps to the target's own row.
                            Dim curRow As Microsoft.Office.Interop.Excel.Range = ExcelApp.ActiveSheet.Range(CallByName(CallByName(cfgRg, StringTable.Lookup(401779188), CallType.Get), StringTable.Lookup(401770035), CallType.Get, StringTable.Lookup(401770582), ""))
                            ExcelApp.ActiveSheet.Range(ExcelHelpers.NumberToColumnName(curRow.Column) & (curRow.Row + iRow - 1)).Activate()
                        End If
                        ExcelApp.Selection.Value = age
                    End If
                End If
                iRow = iRow + 1
            Next
        End If
    End Sub
    ''' <summary>
    ''' Tests the standard ID check character. It weights the first 17 digits, takes the sum mod 11
    ''' and maps 0 to 1, 1 to 0, 2 to X and any other k to 12 - k, so 3 gives 9 and 10 gives 2.
    ''' </summary>
    Public Function IsIdCardValid(ByVal idCard As String) As Boolean
        ' 去除身份证号码中的空格
        idCard = idCard.ToString.Trim

        ' 检查身份证号码长度是否为18位
        If idCard.Length <> 18 Then
            ' Leading and trailing blanks are trimmed first, so they do not affect the length
            ' test.
            Return False
        End If

        ' 检查身份证号码是否都是数字
        For i As Integer = 0 To 16
            If Not Char.IsDigit(idCard(i)) Then
                Return False
            End If
        Next

        ' 检查身份证号码的最后一位校验位
        Dim factors() As Integer = {7, 9, 10, 5, 8, 4, 2, 1, 6, 3, 7, 9, 10, 5, 8, 4, 2}
        Dim sum As Integer = 0
        For i As Integer = 0 To 16
            sum += Integer.Parse(idCard(i)) * factors(i)
        Next
        Dim chkCode As Integer = sum Mod 11
        Dim chk As Char
        If chkCode = 0 Then
            chk = "1"
        ElseIf chkCode = 1 Then
            chk = "0"
        ElseIf chkCode = 2 Then
            chk = "X"
        Else
            chk = (12 - chkCode).ToString
        End If
        ' UCase lets a lowercase x match the X check character.
        If UCase(idCard(17)) = chk Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Fills every selected cell with one fresh random value of the kind named by the button's Id.
    ''' An Id not listed here leaves the cells unchanged.
    ''' </summary>
    Public Sub Button_suiji(Control As Microsoft.Office.Core.IRibbonControl)
        If ShuoMingShu.OpenHelpForTag(Control) Then

            Exit Sub
        End If
        For Each myRange As Microsoft.Office.Interop.Excel.Range In ExcelApp.Selection
            Select Case (Control.Id)
                Case "xingming"
                    myRange.Value = MyRandom.SJ_XingMing(2)
                Case "shenfenzheng"
                    ' Text format stops Excel from storing the long digit string as a number.
                    myRange.NumberFormat = "@"
                    myRange.Value = MyRandom.SJ_ID()
                Case "dianhua"
                    myRange.Value = MyRandom.SJ_phone()
                Case "xueli"
                    myRange.Value = MyRandom.SJ_xueli()
                Case "sheng"
                    myRange.Value = MyRandom.SJ_shengfen()
            End Select
        Next
    End Sub
    ''' <summary>
    ''' The selection must be exactly three columns: name, start date, end date. A new sheet gets
    ''' the names in column A, a coloured bar per task and date labels in row 1.
    ''' </summary>
    Public Sub Button_gantetu(Control As Microsoft.Office.Core.IRibbonControl)
        If ShuoMingShu.OpenHelpForTag(Control) Then

            Exit Sub
        End If
        If Not Module1.InvokeHostWithFlag(Control.Id, False) Then
            Exit Sub
        End If
        Dim SELECT_SHEET_RANGE As Microsoft.Office.Interop.Excel.Range
        SELECT_SHEET_RANGE = ExcelApp.Selection
        Dim hang As Integer = SELECT_SHEET_RANGE.Rows.Count
        If SELECT_SHEET_RANGE.Columns.Count <> 3 Then
            Module1.ShowToast("选择区域只能是三列", "提示")
            Exit Sub
        End If
        Dim i As Integer
        Dim j As Integer
        Dim sht As Object
        ' Sheets.Add makes the new sheet active, and the bar loop below writes through
        ' ActiveSheet, so it lands on this sheet.
        sht = ExcelApp.Sheets.Add
        Dim hang_ming = SELECT_SHEET_RANGE.Columns(1).Value
        ' A one-cell Value is a scalar, while a multi-cell Value is a 1-based two-dimensional
        ' array, hence the two branches here and for the dates.
        If hang = 1 Then
            sht.Range("A1").Value = hang_ming
            sht.Range("A1").ColumnWidth = 20
            sht.Range("A1").HorizontalAlignment = Microsoft.Office.Core.XlConstants.xlCenter
        Else
            For i = 1 To UBound(hang_ming)
                sht.Range("A" & (i + 1)).Value = hang_ming(i, 1)
                sht.Range("A" & (i + 1)).ColumnWidth = 20
                sht.Range("A" & (i + 1)).HorizontalAlignment = Microsoft.Office.Core.XlConstants.xlCenter
            Next
        End If
        sht.Range("B1:EZ1").ColumnWidth = 30
        Dim kaishi As New List(Of Date)
        Dim jieshu As New List(Of Date)
        Dim start_date As Date
        Dim end_date As Date
        If hang = 1 Then
            kaishi.Add(CDate(SELECT_SHEET_RANGE.Columns(2).Value))
            jieshu.Add(CDate(SELECT_SHEET_RANGE.Columns(3).Value))
            start_date = kaishi.Item(0)
            end_date = jieshu.Item(0)
        Else
            Dim start_2 = SELECT_SHEET_RANGE.Columns(2).Value
            Dim end_3 = SELECT_SHEET_RANGE.Columns(3).Value
            ' Seeded from the first row, then widened to the earliest non-empty start and the
            ' latest end.
            start_date = start_2(1, 1)
            end_date = end_3(1, 1)
            For i = 1 To UBound(SELECT_SHEET_RANGE.Columns(2).Value)
                Dim liebiao2 As Object = SELECT_SHEET_RANGE.Columns(2).Value
                Dim liebiao3 As Object = SELECT_SHEET_RANGE.Columns(3).Value
                ' Empty cells arrive as Nothing and become Date.MinValue in these lists, marking
                ' rows the drawing loop skips.
                kaishi.Add(liebiao2(i, 1))
                jieshu.Add(liebiao3(i, 1))
                ' And binds tighter than Or, so a start is taken when none is set yet or it is
                ' earlier, in both cases only if the row actually has a date.
                If start_date.Equals(Date.MinValue) And Not CDate(liebiao2(i, 1)).Equals(Date.MinValue) Or DateDiff("d", start_date, liebiao2(i, 1)) < 0 And Not CDate(liebiao2(i, 1)).Equals(Date.MinValue) Then
                    start_date = liebiao2(i, 1)
                End If
                If DateDiff("d", end_date, liebiao3(i, 1)) > 0 Then
                    end_date = liebiao3(i, 1)
                End If
            Next
        End If
        Dim chai = DateDiff("d", start_date, end_date)
        Dim chukuan As Integer = 20
        If chai < 20 Then
            chukuan = 10
        End If
        ' Columns per day: the chart spans about 20 columns, or 10 when the range is under 20
        ' days. For example, 40 days gives 0.5, so a 10-day task fills 5 cells. Tasks all on one
        ' day count as a range of one day.
        Dim columnsPerDay As Double = chukuan / Math.Max(chai, 1)
        For i = 0 To kaishi.Count - 1
            ' Rows missing either date get no bar.
            If kaishi(i).Equals(Date.MinValue) Or jieshu(i).Equals(Date.MinValue) Then
            Else
                ' Lengths and offsets are day counts scaled to columns and rounded to whole cells.
                ' At 0.5 columns per day, a task starting 10 days after the overall start gets
                ' offset 5.
                Dim chaiduan As Integer = DateDiff("d", kaishi(i), jieshu(i)) * columnsPerDay
                Dim huixu As Integer = DateDiff("d", start_date, kaishi(i)) * columnsPerDay
                ' Each channel falls in 50 to 199, avoiding near-black and near-white bars.
                Dim 颜色 = RGB(Int(Rnd() * 150 + 50), Int(Rnd() * 150 + 50), Int(Rnd() * 150) + 50)
                For j = 1 To chaiduan
                    ' Task i uses row i + 2, matching its name in column A. Column offset + 1 is B
                    ' for a task that starts on the overall start date.
                    CType(ExcelApp.ActiveSheet.Cells(i + 1 + 1, huixu + j + 1), Microsoft.Office.Interop.Excel.Range).Interior.Color = 颜色
                Next
                ' Start and end dates are written in row 1 above the bar's first and last cells. A
                ' later task writing the same column replaces the earlier label.
                With CType(ExcelApp.ActiveSheet.Cells(1, huixu + 2), Microsoft.Office.Interop.Excel.Range)
                    .Value = kaishi(i)
                    .EntireColumn.AutoFit()
                End With
                With CType(ExcelApp.ActiveSheet.Cells(1, huixu + 1 + chaiduan), Microsoft.Office.Interop.Excel.Range)
                    .Value = jieshu(i)
                    .EntireColumn.AutoFit()
                End With
            End If
        Next
        CToast.Success("操作成功")
    End Sub
End Class
