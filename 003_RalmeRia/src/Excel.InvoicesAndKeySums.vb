' These are two ribbon commands that work on the active worksheet. The first lets the user pick
' image or PDF files and runs JalneVel.OCR.VatInvoice on each one. It writes one row per file
' below the sheet's existing data, placing each recognised field under the matching header. The
' second groups the active sheet's rows by the value in a key column and copies each key's first
' row to a new sheet. For later rows with the same key, the chosen columns are added into that
' first row when numeric and appended as text otherwise.
Imports System.Windows.Forms
Imports AntdUI
Imports Microsoft.Office.Core
Imports JalneVel

Partial Public Class Excel

    Public Async Sub HecbYzrkdHd(control As IRibbonControl)
        ' When the help lookup returns True the command ends here, before any dialog opens.
        If ShuoMingShu.OpenHelpForTag(control) Then Exit Sub
        If Not InvokeHostWithFlag(control.Id, False) Then Exit Sub
        Try
            Dim ofd As New OpenFileDialog()
            ofd.Title = "选择要录入的文件"
            ofd.Filter = "jpg/jpeg|*.jpg;*.jpeg|PNG文件|*.PNG|PDF文件|*.pdf|所有文件|*.jpg;*.jpeg;*.PNG;*.pdf"
            ofd.Multiselect = True
            If ofd.ShowDialog() = DialogResult.OK Then
                Dim ws As Microsoft.Office.Interop.Excel.Worksheet = ExcelApp.ActiveSheet

                Dim tiqu As Boolean = True
                If MessageBox.Show("是否同时抽取文件名称中的金额?" & vbCrLf & "比如文件名" & ChrW(&H201C) & "金额(98765.00).pdf" & ChrW(&H201D), "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                    tiqu = False
                End If
                Dim tbn() As String = {"科目", "摘要", "凭证号", "日期", "往来单位", "税务编码", "规格", "数量", "单位", "单价", "金额", "税率", "税额", "价税合计", "付款方全称", "付款方账号", "收款方全称", "收款方账号", "原币", "对方往来单位编号", "对方往来单位品名", "对方往来单位数量", "对方往来单位单价"}
                Loading.ShowLoading("准备处理请稍后")
                ' This finds the last filled row by searching upward in column A; a sheet with A1
                ' empty counts as zero rows, so the header lands on row 1.
                Dim tRow As Integer = ExcelApp.ActiveSheet.Cells(ExcelApp.ActiveSheet.Rows.Count, "A").End(Microsoft.Office.Interop.Excel.XlDirection.xlUp).Row
                If tRow = 1 AndAlso ExcelApp.ActiveSheet.Range("A1").Value = String.Empty Then tRow = 0
                '头
                If tiqu Then
                    Dim headerCol As Integer = 1
                    tRow += 1
                    For Each t As String In tbn
                        ws.Range(ExcelHelpers.NumberToColumnName(headerCol) & tRow).Value = t
                        headerCol += 1
                    Next
                End If
                'main
                tRow += 1
                Dim s As Integer = 1
                For Each fn As String In ofd.FileNames
                    Loading.ShowLoading(String.Format("正在处理 {0}/{1}", s, ofd.FileNames.Count()))
                    Dim isPdf As Boolean = False
                    ' The file type is judged only by its last three characters,
                    ' case-insensitively.
                    If UCase(fn.Substring(fn.Length - 3)) = "PDF" Then
                        isPdf = True
                    End If
                    Dim InvoiceInfo As Dictionary(Of String, String) = JalneVel.OCR.VatInvoice(fn, isPdf)
                    ' The file name goes into column A, but a recognised 科目 value is written
                    ' afterwards and replaces it.
                    ws.Range("A" & tRow).Value = IO.Path.GetFileName(fn)
                    For Each it As KeyValuePair(Of String, String) In InvoiceInfo
                        ' The column number is the key's position in tbn plus one, so a key not in
                        ' tbn gives 0 and is skipped.
                        Dim iIndex As Integer = Array.IndexOf(tbn, it.Key) + 1
                        If iIndex > 0 Then
                            ' Columns 4, 8 and 9 are 日期, 数量 and 单位; they are set to text so Excel
                            ' keeps the recognised strings as they are.
                            If iIndex = 4 Or iIndex = 8 Or iIndex = 9 Then
                                ws.Range(ExcelHelpers.NumberToColumnName(iIndex) & tRow).NumberFormat = "@"
                            End If
                            ws.Range(ExcelHelpers.NumberToColumnName(iIndex) & tRow).Value = it.Value
                        End If
                    Next
                    ' With the amount asked for, one written in the file name as 金额(98765.00) goes
                    ' to the 金额 column, over a recognised one.
                    Dim je = System.Text.RegularExpressions.Regex.Match(IO.Path.GetFileName(fn), "金额[(（]([\d,.]+)[)）]")
                    ' 金额 is at index 10 of tbn, so it goes to column 11. For example, a file named
                    ' 金额(1,234.50).pdf puts 1234.50 there.
                    If tiqu AndAlso je.Success Then ws.Range(ExcelHelpers.NumberToColumnName(Array.IndexOf(tbn, "金额") + 1) & tRow).Value = je.Groups(1).Value.Replace(",", String.Empty)
                    tRow += 1
                    s += 1
                Next
                JalneVel.CToast.Success("数据录入完成")
            End If
        Catch ex As Exception
            Log.Err(ex, True)
        Finally
            ' The loading indicator is closed on every path, including after errors.
            Loading.CloseLoading()
        End Try
    End Sub

    Public Async Sub HsyqCxzs(control As IRibbonControl)
        If ShuoMingShu.OpenHelpForTag(control) Then Exit Sub
        If Not InvokeHostWithFlag(StringTable.Lookup(401772514), False) Then Exit Sub
        Try
            Dim fb = ExcelApp.ActiveSheet
            Dim keyCol As String = BKInput.ShowInput(StringTable.Lookup(401772447), "信息", String.Empty)
            ' An empty key column cancels the command, and Finally still closes the loading
            ' indicator.
            If keyCol = String.Empty Then Exit Sub
            Dim dialog As String = BKInput.ShowInput("请指定需要顺序推公式的列", "信息", String.Empty)
            If TypeName(dialog) = "Boolean" AndAlso Not CBool(dialog) Then Exit Sub
            ' Split with no delimiter splits on spaces, so the columns are entered
            ' space-separated, for example "C D".
            Dim sumCols() As String = Split(dialog)
            Dim st As Integer = BKMath.Str2Int(BKInput.ShowInput("请指定起点", "信息", 1))
            If st = 0 Then Exit Sub
            Dim ss As Microsoft.Office.Interop.Excel.Range = fb.Range("A" & st)
            Dim eo As Integer = BKMath.Str2Int(BKInput.ShowInput("请指定终点默认最后1行", "信息", 0))
            If TypeName(eo) = "Boolean" AndAlso eo = 0 Then Exit Sub

            Dim ltrow = fb.Cells.SpecialCells(Microsoft.Office.Interop.Excel.XlCellType.xlCellTypeLastCell).Row

            Loading.ShowLoading("正在完善工作表")
            Dim keyRows = New Dictionary(Of String, Integer)
            Dim newWs = ExcelApp.ActiveWorkbook.Sheets.Add(After:=ExcelApp.ActiveWorkbook.Sheets(ExcelApp.ActiveWorkbook.Sheets.Count))
            newWs.Name = fb.Name & StringTable.Lookup(401770676)
            ' Only the column A cell of the start row is copied to A1 of the new sheet.
            ss.Copy()
            newWs.Range("A1").PasteSpecial(Microsoft.Office.Interop.Excel.XlPasteType.xlPasteAll)
            ' Rows after the start row are read up to the sheet's last used row minus the end
            ' value. For example, a start of 1, a last row of 100 and an end of 0 reads rows 2 to
            ' 100.
            For i = st + 1 To ltrow - eo Step 1
                Dim per = fb.Range(keyCol & i).Value
                ' A row with an empty key cell has no group and is skipped.
                If per Is Nothing Then Continue For
                If Not keyRows.ContainsKey(per) Then
                    Trace.WriteLine(per)
                    fb.Range(StringTable.Lookup(401770582) & keyCol & StringTable.Lookup(401770582) & i).EntireRow.Copy()
                    ' Each new key is pasted one row below the last filled cell of the key column
                    ' on the new sheet, and keyRows remembers that row for later sums.
                    Dim lrow = ExcelHelpers.GetLastFilledRow(newWs, keyCol)
                    Trace.WriteLine(lrow)
                    newWs.Range("A" & lrow + 1).PasteSpecial(Microsoft.Office.Interop.Excel.XlPasteType.xlPasteAll)
                    keyRows.Add(per, lrow + 1)
                Else
                    ' 顺序推
                    For Each col As String In sumCols
                        Dim keptValue As Object = newWs.Range(col & keyRows(per)).Value
                        Dim cv As Object = fb.Range(col & i).Value
                        Dim newValue As Object
                        Dim dpv As Double
                        ' 尝试将值转换为数值类型
                        If Double.TryParse(cv, dpv) Then
                            ' 如果转换成功，则执行加法操作
                            newValue = Convert.ToDouble(keptValue) + dpv
                        Else
                            newValue = keptValue & cv
                        End If
                        newWs.Range(col & keyRows(per)).Value = newValue
                    Next
                End If
                ' The percentage shown is the row number divided by the number of rows in the
                ' range.
                Loading.ShowLoading(String.Format("正在处理 {0}%", CInt(i / (ltrow - eo - st) * 100)))
            Next
            JalneVel.CToast.Success("指定列顺序推完成")

        Catch ex As Exception
            Log.Err(ex, True)
        Finally
            Loading.CloseLoading()
        End Try
    End Sub
End Class
