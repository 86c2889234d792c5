' Splits the active worksheet into one sheet per distinct value found in a user-chosen column.
' Either the whole sheet is copied and pruned, or new sheets are built row by row. Both ribbon
' handlers follow the same flow. They ask for the key column, the header row and the number of
' trailing summary rows, find the last used row, and collect the distinct keys in first-seen
' order. They then fill each per-key sheet while a loading indicator shows progress. Screen
' updating is off during the work, and each Finally block restores it and closes the indicator
' even when the split throws.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel
Imports JalneVel

Partial Public Class Excel
    ''' <summary>
    ''' Makes a full copy of the active sheet for each key, then deletes from each copy the data
    ''' rows whose key differs. Header and summary rows stay on every copy.
    ''' </summary>
    Public Async Sub SplitByCopyingSheet(control As IRibbonControl)
        If ShuoMingShu.OpenHelpForTag(control) Then Return

        If InvokeHostWithFlag(StringTable.Lookup(401770501), False) Then

            ExcelApp.ScreenUpdating = False

            Try
                Dim activePage As Object = ExcelApp.ActiveSheet

                Dim sheetPreStr = JalneVel.BKInput.ShowInput(StringTable.Lookup(401770894), StringTable.Lookup(401772356), String.Empty)
                Dim sheetFirstNo = JalneVel.BKMath.Str2Int(JalneVel.BKInput.ShowInput(StringTable.Lookup(401772322), StringTable.Lookup(401772356), 1))
                Dim summaryRows = JalneVel.BKMath.Str2Int(JalneVel.BKInput.ShowInput(StringTable.Lookup(401770740), StringTable.Lookup(401772356), 0))

                ' The last cell of the used range gives the bottom row. Every row range below is
                ' measured from it.
                Dim lastRow As Object = activePage.Cells.SpecialCells(XlCellType.xlCellTypeLastCell).Row
                Loading.ShowLoading(StringTable.Lookup(401770946))
                Dim target = New List(Of String)()
                ' Data rows run from the row after sheetFirstNo to the last used row minus the
                ' summary rows (summaryRows). For example, a header in row 1, a last row of 100 and 2
                ' summary rows give rows 2 to 98.
                For i = sheetFirstNo + 1 To lastRow - summaryRows
                    Dim sheetName = activePage.Range(sheetPreStr & i).Value
                    ' Each distinct value, in first-seen order, gets one sheet named after it. A row
                    ' with an empty cell names no sheet and is left off every copy.
                    If sheetName Is Nothing Then Continue For
                    If Not target.Contains(sheetName) Then
                        target.Add(sheetName)
                        ' The copy is placed after the current last sheet, so the next line can
                        ' reach it as the last sheet. Excel rejects a duplicate or invalid name by
                        ' throwing, which ends the run in the Catch block. Sheets made before that
                        ' point remain.
                        activePage.Copy(After:=ExcelApp.ActiveWorkbook.Sheets(ExcelApp.ActiveWorkbook.Sheets.Count))
                        CType(ExcelApp.ActiveWorkbook.Sheets(ExcelApp.ActiveWorkbook.Sheets.Count), Worksheet).Name = sheetName
                    End If

                    ' The first pass fills 0 to 10 percent. With header row 1, last row 100 and 2
                    ' summary rows, row 98 gives 98/97*10, which rounds to 10.
                    Loading.ShowLoading(String.Format(StringTable.Lookup(401770982), CInt(i / (lastRow - summaryRows - sheetFirstNo) * 10)))
                Next
                Dim progressCount = 0

                For Each sheetName In target
                    Dim currentSheet = ExcelHelpers.FindWorksheetByName(sheetName)
                    currentSheet.Activate()
                    ' Rows are deleted from the bottom up so that deleting one row does not shift
                    ' the rows still to be checked.
                    For row As Integer = lastRow - summaryRows To sheetFirstNo + 1 Step -1
                        If currentSheet.Range(sheetPreStr & row).Value <> sheetName Then
                            currentSheet.Range(sheetPreStr & row).EntireRow.Delete()
                        End If
                    Next

                    progressCount += 1
                    ' The second pass fills 10 to 100 percent. With 4 sheets, finishing the second
                    ' gives 2/4*90+10 = 55.
                    Loading.ShowLoading(String.Format(StringTable.Lookup(401770982), CInt(progressCount / target.Count * 90 + 10)))
                Next

                CToast.Success(StringTable.Lookup(401770911))
            Catch e As Exception
                Log.Err(e, True)
            Finally
                Loading.CloseLoading()
                ExcelApp.ScreenUpdating = True
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Adds an empty sheet for each key, gives it the header range, then appends each matching data
    ''' row below its last filled row. Summary rows are appended to every sheet at the end.
    ''' </summary>
    Public Async Sub SplitByCopyingRows(control As IRibbonControl)
        If ShuoMingShu.OpenHelpForTag(control) Then Return

        If InvokeHostWithFlag(StringTable.Lookup(401770501), False) Then

            ExcelApp.ScreenUpdating = False
            Try
                Dim activePage As Object = ExcelApp.ActiveSheet

                Dim sheetPreStr = JalneVel.BKInput.ShowInput(StringTable.Lookup(401770545), StringTable.Lookup(401772356), String.Empty)
                Dim sheetFirstNo = JalneVel.BKMath.Str2Int(JalneVel.BKInput.ShowInput(StringTable.Lookup(401772322), StringTable.Lookup(401772356), 1))
                ' The header range is built from a fixed string and the header row number. It is
                ' pasted into each new sheet.
                Dim nameRange As Range = activePage.Range(StringTable.Lookup(401770701) & CStr(sheetFirstNo))

                Dim summaryRows = JalneVel.BKMath.Str2Int(JalneVel.BKInput.ShowInput(StringTable.Lookup(401770740), StringTable.Lookup(401772356), 0))

                Dim lastRow As Object = activePage.Cells.SpecialCells(XlCellType.xlCellTypeLastCell).Row

                ' Covers the summary rows. With last row 100 and 2 summary rows it spans 99 to
                ' 100. It is only used when summaryRows is above 0.
                Dim dataRange As Range = activePage.Range((lastRow - summaryRows) + 1 & StringTable.Lookup(401770970) & lastRow)

                Loading.ShowLoading(StringTable.Lookup(401770946))
                Dim target = New List(Of String)()
                For i = sheetFirstNo + 1 To lastRow - summaryRows
                    Dim sheetName = activePage.Range(sheetPreStr & i).Value
                    ' A row with an empty cell names no sheet and is copied to none.
                    If sheetName Is Nothing Then Continue For
                    If Not target.Contains(sheetName) Then
                        target.Add(sheetName)
                        Dim newSheet = ExcelApp.Sheets.Add(After:=ExcelApp.ActiveWorkbook.Sheets(ExcelApp.ActiveWorkbook.Sheets.Count))
                        newSheet.Name = sheetName
                        ' The clipboard holds one range, so the header must be pasted before the
                        ' row copy below replaces it.
                        nameRange.Copy()
                        newSheet.Range(StringTable.Lookup(401772045)).PasteSpecial(XlPasteType.xlPasteAll)
                    End If

                    activePage.Range(StringTable.Lookup(401770582) & sheetPreStr & StringTable.Lookup(401770582) & i).EntireRow.Copy()
                    Dim currentSheet = ExcelHelpers.FindWorksheetByName(sheetName)
                    ' Looks upward from a fixed cell to the last filled row, so each pasted row
                    ' lands one row below the previous one.
                    Dim targetLastRow = currentSheet.Range(StringTable.Lookup(401770995)).End(XlDirection.xlUp).Row
                    currentSheet.Range(StringTable.Lookup(401772049) & targetLastRow + 1).PasteSpecial(XlPasteType.xlPasteAll, )

                    ' The row pass fills 0 to 90 percent of the progress.
                    Loading.ShowLoading(String.Format(StringTable.Lookup(401770982), CInt(i / (lastRow - sheetFirstNo - summaryRows) * 90)))
                Next

                If (summaryRows > 0) Then
                    Dim progressCount = 0
                    ' The summary rows are copied once, and the same clipboard contents are pasted
                    ' into every sheet.
                    dataRange.Copy()
                    For Each sheetName In target
                        Dim currentSheet = ExcelHelpers.FindWorksheetByName(sheetName)
                        Dim targetLastRow = currentSheet.Range(StringTable.Lookup(401770995)).End(XlDirection.xlUp).Row
                        currentSheet.Range(StringTable.Lookup(401772049) & targetLastRow + 1).PasteSpecial(XlPasteType.xlPasteAll, )

                        progressCount += 1
                        ' Appending the summary rows fills 90 to 100 percent. With 5 sheets, the
                        ' first gives 1/5*10+90 = 92.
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
