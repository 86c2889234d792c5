' Shows the format entries from RalmeRia.TypeSet in an editable grid and writes the whole grid to
' ActivitySet.ini. On load, each entry fills one row: its fields go into columns 0 to 9, and Align
' becomes a text label. Then the cells listed in lockedCells are made read-only and gray. The save
' button and the end of any cell edit both write every cell in the same way. The first six rows
' can't be deleted.
Imports JalneVel

Friend NotInheritable Class GridForm

    ''' <summary>
    ''' Row and column pairs for cells users may not edit: column 0 of rows 0 to 5, and column 1 of
    ''' rows 0 to 2.
    ''' </summary>
    Private lockedCells(,) As Integer = {{0, 0}, {0, 1}, {1, 0}, {1, 1}, {2, 0}, {2, 1}, {3, 0}, {4, 0}, {5, 0}}

    Public Sub New()

        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub SaveButton_Click(sender As Object, e As EventArgs) Handles SaveButton.Click
        ' Each cell value is followed by a tab and each row by CRLF, and empty cells write
        ' nothing, so a row of "A", empty, "3" becomes A, tab, tab, 3, tab, CRLF.
        Dim content As String = String.Empty
        For Each row As DataGridViewRow In Me.DataGrid.Rows
            For Each cell As DataGridViewCell In row.Cells
                Dim value As String = String.Empty
                If cell.Value IsNot Nothing Then
                    value = cell.Value.ToString
                End If
                content &= value & vbTab
            Next
            content &= vbCrLf
        Next

        ' The built text goes to JalneVel.Ini.Sets under 规格 in ActivitySet.ini.
        JalneVel.Ini.Sets("ActivitySet.ini", "规格", content, String.Empty, True)

    End Sub

    Private Sub GridForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' types is late-bound, so Length, Name and the other members are resolved at run time.
        Dim types As Object = RalmeRia.TypeSet.GetTypes(False)
        If types.Length > 0 Then
            ' The loop stops at Length - 2, so the final element gets no row; with three elements,
            ' only rows 0 and 1 are filled.
            For index As Object = 0 To types.Length - 2
                Me.DataGrid.Rows.Add()
                ' Each column shows the TypeSet field at its own position.
                Me.DataGrid.Rows(index).Cells(0).Value = types(index).Name
                Me.DataGrid.Rows(index).Cells(1).Value = types(index).Reg
                Me.DataGrid.Rows(index).Cells(2).Value = types(index).NameEast
                Me.DataGrid.Rows(index).Cells(3).Value = types(index).NameOther
                Me.DataGrid.Rows(index).Cells(4).Value = types(index).Size
                Me.DataGrid.Rows(index).Cells(5).Value = types(index).LineHeight
                Me.DataGrid.Rows(index).Cells(6).Value = types(index).Bold
                Me.DataGrid.Rows(index).Cells(7).Value = types(index).Italic
                ' Any Align other than 0 or 1 shows as 全颜色, and the text must match a NinthColumn
                ' item.
                If types(index).Align = 0 Then
                    Me.DataGrid.Rows(index).Cells(8).Value = "原色"
                ElseIf types(index).Align = 1 Then
                    Me.DataGrid.Rows(index).Cells(8).Value = "填充"
                Else
                    Me.DataGrid.Rows(index).Cells(8).Value = "全颜色"
                End If
                Me.DataGrid.Rows(index).Cells(9).Value = types(index).Indent
            Next
            ' The nine pairs in lockedCells are visited in turn, and this runs only when types was
            ' not empty.
            For i As Integer = 0 To 8
                Me.DataGrid.Rows(Me.lockedCells(i, 0)).Cells(Me.lockedCells(i, 1)).ReadOnly = True
                Me.DataGrid.Rows(Me.lockedCells(i, 0)).Cells(Me.lockedCells(i, 1)).Style.BackColor = Color.LightGray
            Next
        End If
    End Sub

    Private Sub DataGrid_UserDeletingRow(sender As Object, e As DataGridViewRowCancelEventArgs) Handles DataGrid.UserDeletingRow
        ' Rows 0 to 5 are the rows that hold locked cells, so these entries can't be removed.
        If e.Row.Index < 6 Then
            JalneVel.CToast.Err("无法删除格式要求")
            e.Cancel = True
        End If
    End Sub

    Private Sub DataGrid_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles DataGrid.CellEndEdit
        ' Writing after every edit keeps the stored text current without the save button, in the
        ' same format as SaveButton_Click.
        Dim content As String = String.Empty
        For Each row As DataGridViewRow In Me.DataGrid.Rows
            For Each cell As DataGridViewCell In row.Cells
                Dim value As String = String.Empty
                If cell.Value IsNot Nothing Then
                    value = cell.Value.ToString
                End If
                content &= value & vbTab
            Next
            content &= vbCrLf
        Next

        JalneVel.Ini.Sets("ActivitySet.ini", "规格", content, String.Empty, True)

    End Sub

    Private Sub DataGrid_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles DataGrid.DataError
        ' Cancelling stops the operation that raised the data error.
        e.Cancel = True
    End Sub
End Class
