Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel
Imports JalneVel

Partial Public Class Excel
    Public Async Sub SplitByCopyingSheet(control As IRibbonControl)
        If ShuoMingShu.OpenHelpForTag(control) Then Return

        If InvokeHostWithFlag(StringTable.Lookup(401770501), False) Then

            ExcelApp.ScreenUpdating = False

            Try
                Dim activePage As Object = ExcelApp.ActiveSheet

                Dim sheetPreStr = JalneVel.BKInput.ShowInput(StringTable.Lookup(401770894), StringTable.Lookup(401772356), String.Empty)
                Dim sheetFirstNo = JalneVel.BKMath.Str2Int(JalneVel.BKInput.ShowInput(StringTable.Lookup(401772322), StringTable.Lookup(401772356), 1))
                Dim sheetNum = JalneVel.BKMath.Str2Int(JalneVel.BKInput.ShowInput(StringTable.Lookup(401770740), StringTable.Lookup(401772356), 0))

                Dim PagesCount As Object = activePage.Cells.SpecialCells(XlCellType.xlCellTypeLastCell).Row
                Loading.ShowLoading(StringTable.Lookup(401770946))
                Dim target = New List(Of String)()
                ' Data rows run from the row after sheetFirstNo to the last used row minus the
                ' sheetNum summary rows. For example, a header in row 1, a last row of 100 and 2
                ' summary rows give rows 2 to 98.
                For i = sheetFirstNo + 1 To PagesCount - sheetNum
                    Dim shirtNum = activePage.Range(sheetPreStr & i).Value
                    ' Each distinct value, in first-seen order, gets one sheet named after it. A row
                    ' with an empty cell names no sheet and is left off every copy.
                    If shirtNum Is Nothing Then Continue For
                    If Not target.Contains(shirtNum) Then
                        target.Add(shirtNum)
                        ' The copy is placed last, so the last sheet is always the new copy when
                        ' it is renamed.
                        activePage.Copy(After:=ExcelApp.ActiveWorkbook.Sheets(ExcelApp.ActiveWorkbook.Sheets.Count))
                        CType(ExcelApp.ActiveWorkbook.Sheets(ExcelApp.ActiveWorkbook.Sheets.Count), Worksheet).Name = shirtNum
                    End If

                    ' The first pass fills 0–10% of the progress and the deletion pass fills the
                    ' remaining 90%.
                    Loading.ShowLoading(String.Format(StringTable.Lookup(401770982), CInt(i / (PagesCount - sheetNum - sheetFirstNo) * 10)))
                Next
                Dim progressCount = 0

                For Each shirtNo In target
                    Dim currentSheet = ExcelHelpers.FindWorksheetByName(shirtNo)
                    currentSheet.Activate()
                    ' Walk upward so deleting a row never shifts rows that are still to be
                    ' checked. Only the data rows are checked, so the header rows and the trailing
                    ' summary rows stay on every copy.
                    For row As Integer = PagesCount - sheetNum To sheetFirstNo + 1 Step -1
                        If currentSheet.Range(sheetPreStr & row).Value <> shirtNo Then
                            currentSheet.Range(sheetPreStr & row).EntireRow.Delete()
                        End If
                    Next

                    progressCount += 1
                    Loading.ShowLoading(String.Format(StringTable.Lookup(401770982), CInt(progressCount / target.Count * 90 + 10)))
                Next

                CToast.Success(StringTable.Lookup(401770911))
            Catch e As Exception
                Log.Err(e, True)
            Finally
                ' Runs even on failure, so the loading dialog closes and screen updating is
                ' restored.
                Loading.CloseLoading()
                ExcelApp.ScreenUpdating = True
            End Try

        End If
    End Sub

    Public Async Sub SplitByCopyingRows(control As IRibbonControl)
        If ShuoMingShu.OpenHelpForTag(control) Then Return

        If InvokeHostWithFlag(StringTable.Lookup(401770501), False) Then

            ExcelApp.ScreenUpdating = False
            Try
                Dim activePage As Object = ExcelApp.ActiveSheet

                Dim sheetPreStr = JalneVel.BKInput.ShowInput(StringTable.Lookup(401770545), StringTable.Lookup(401772356), String.Empty)
                Dim sheetFirstNo = JalneVel.BKMath.Str2Int(JalneVel.BKInput.ShowInput(StringTable.Lookup(401772322), StringTable.Lookup(401772356), 1))
                Dim nameRange As Range = activePage.Range(StringTable.Lookup(401770701) & CStr(sheetFirstNo))

                Dim sheetNum = JalneVel.BKMath.Str2Int(JalneVel.BKInput.ShowInput(StringTable.Lookup(401770740), StringTable.Lookup(401772356), 0))

                Dim PagesCount As Object = activePage.Cells.SpecialCells(XlCellType.xlCellTypeLastCell).Row

                ' The summary range is fixed before any sheets are added, while the active sheet
                ' is still the source.
                Dim dataRange As Range = activePage.Range((PagesCount - sheetNum) + 1 & StringTable.Lookup(401770970) & PagesCount)

                Loading.ShowLoading(StringTable.Lookup(401770946))
                Dim target = New List(Of String)()
                For i = sheetFirstNo + 1 To PagesCount - sheetNum
                    Dim shirtNum = activePage.Range(sheetPreStr & i).Value
                    ' A row with an empty cell names no sheet and is copied to none.
                    If shirtNum Is Nothing Then Continue For
                    If Not target.Contains(shirtNum) Then
                        target.Add(shirtNum)
                        Dim newSheet = ExcelApp.Sheets.Add(After:=ExcelApp.ActiveWorkbook.Sheets(ExcelApp.ActiveWorkbook.Sheets.Count))
                        newSheet.Name = shirtNum
                        ' The header row at sheetFirstNo is pasted once, when the sheet is
                        ' created.
                        nameRange.Copy()
                        newSheet.Range(StringTable.Lookup(401772045)).PasteSpecial(XlPasteType.xlPasteAll)
                    End If

                    activePage.Range(StringTable.Lookup(401770582) & sheetPreStr & StringTable.Lookup(401770582) & i).EntireRow.Copy()
                    Dim currentSheet = ExcelHelpers.FindWorksheetByName(shirtNum)
                    Dim targetLastLow = currentSheet.Range(StringTable.Lookup(401770995)).End(XlDirection.xlUp).Row
                    currentSheet.Range(StringTable.Lookup(401772049) & targetLastLow + 1).PasteSpecial(XlPasteType.xlPasteAll, )

                    ' Row copying fills 0–90% of the progress, and appending the summary fills the
                    ' last 10%.
                    Loading.ShowLoading(String.Format(StringTable.Lookup(401770982), CInt(i / (PagesCount - sheetFirstNo - sheetNum) * 90)))
                Next

                If (sheetNum > 0) Then
                    Dim progressCount = 0
                    ' Copy once and paste the same clipboard contents into every split sheet.
                    dataRange.Copy()
                    For Each shirtNo In target
                        Dim currentSheet = ExcelHelpers.FindWorksheetByName(shirtNo)
                        Dim targetLastLow = currentSheet.Range(StringTable.Lookup(401770995)).End(XlDirection.xlUp).Row
                        currentSheet.Range(StringTable.Lookup(401772049) & targetLastLow + 1).PasteSpecial(XlPasteType.xlPasteAll, )

                        progressCount += 1
                        Loading.ShowLoading(String.Format(StringTable.Lookup(401770982), CInt(progressCount / target.Count * 10 + 90)))
                    Next
                End If
                CToast.Success(StringTable.Lookup(401770911))
            Catch e As Exception
                Log.Err(e, True)
            Finally
                Loading.CloseLoading()
                ExcelApp.ScreenUpdating = True
            End Try

        End If
    End Sub

End Class
