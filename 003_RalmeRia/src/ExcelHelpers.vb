' Wraps Excel interop tasks for the rest of the program: starting an application, adding
' workbooks, finding sheets, converting between column letters and numbers, and locating a
' column's last filled row. Several helpers fall back to the shared application in Module1, so it
' must be set before they run. The two column conversions are inverses: 28 maps to "AB" and back.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Web

Friend NotInheritable Class ExcelHelpers


    '判断是否存在指定名的表单
    Private Shared Function SheetExists(ByVal sheetName As Object) As Boolean
        Try
            ' Indexing a sheet that does not exist throws, and the Catch turns that into False.
            Dim ws As Object = RalmeRia.Module1.ExcelApp.ActiveWorkbook.Sheets(sheetName)
            Return True
        Catch
            Return False
        End Try
    End Function

    '新建excel实例
    Friend Shared Function CreateExcelApplication() As Microsoft.Office.Interop.Excel.Application
        Return New Microsoft.Office.Interop.Excel.Application()
    End Function

    '新建工作簿,返回新book对象
    Friend Shared Function AddWorkbook(ByVal xlApp As Microsoft.Office.Interop.Excel.Application) As Microsoft.Office.Interop.Excel.Workbook
        If xlApp Is Nothing Then
            xlApp = RalmeRia.Module1.ExcelApp
        End If
        Return xlApp.Workbooks.Add(Reflection.Missing.Value)
    End Function

    Public Shared Function NumberToColumnName(ByVal columnIndex)
        Dim dividend = columnIndex
        Dim columnName As String = String.Empty


        While dividend > 0
            ' Subtracting 1 makes each letter 1 to 26 with no zero digit: 28 gives modulo 1 ("B"),
            ' then dividend 1 gives "A", so "AB".
            Dim modulo = (dividend - 1) Mod 26
            columnName = Chr(Asc("A") + modulo) & columnName
            '除法运算应该使用整数除法 \
            dividend = (dividend - 1) \ 26
        End While

        Return columnName
    End Function

    '把列名转成index 
    Public Shared Function ColumnNameToNumber(ByVal columnString As String) As Integer
        Dim columnIndex As Integer = 0
        Dim factor As Integer = 1

        columnString = columnString.ToUpper()
        For pos As Integer = columnString.Length - 1 To 0 Step -1

            ' Reading right to left, "AB" gives B=2 plus A=1 times 26, which is 28.
            Dim digit As Integer = Convert.ToInt32(columnString(pos)) - Convert.ToInt32("A"c) + 1

            columnIndex += digit * factor

            factor *= 26
        Next

        Return columnIndex
    End Function

    Friend Shared Function FindWorksheetByName(ByVal sheetname As String) As Microsoft.Office.Interop.Excel.Worksheet
        Dim ws As Microsoft.Office.Interop.Excel.Worksheet = Nothing
        ' Looks only in the active workbook of the shared application, and returns Nothing if no
        ' name matches.
        For Each sh As Microsoft.Office.Interop.Excel.Worksheet In RalmeRia.Module1.ExcelApp.Worksheets
            If sh.Name = sheetname Then
                ws = sh
                Exit For
            End If
        Next
        Return ws
    End Function

    '获取最后一行的索引
    Friend Shared Function GetLastFilledRow(ByVal sheet As Object, ByVal column As String) As Object
        ' Jumps upward from the column's bottom cell to its last non-empty cell, so an empty
        ' column yields row 1.
        Return sheet.Cells(sheet.Rows.Count, column).End(Microsoft.Office.Interop.Excel.XlDirection.xlUp).Row
    End Function



End Class
