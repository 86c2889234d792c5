''' <summary>
''' Shows an editable table of replacement rules bound to replaceRows. The constructor defines the
''' columns, seeds one blank rule and opens two of its cells for editing. Each confirm click appends
''' another blank rule numbered by the list count, binds the list again and opens the new row's
''' cells.
''' </summary>
Public Class SuperReplace

    Private replaceRows As New List(Of ReplaceRow)

    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Dim cols = New AntdUI.ColumnCollection From {
            New AntdUI.Column(StringTable.Lookup(401744208), StringTable.Lookup(401744199)) With {.Width = 120, .Align = AntdUI.ColumnAlign.Right},
            New AntdUI.Column(StringTable.Lookup(401744244), StringTable.Lookup(401744251)) With {.Width = 120, .Align = AntdUI.ColumnAlign.Right}
        }
        cols.Add(New AntdUI.ColumnSwitch(
                 StringTable.Lookup(401744232),
                 StringTable.Lookup(401744156), AntdUI.ColumnAlign.Right) With {
                 .Width = 80,
                 .Call = Function(val, rec, rowI, colI)
                             ' The switch column's callback pauses two seconds and then returns
                             ' the value it was given unchanged.
                             Threading.Thread.Sleep(2000)
                             Return val
                         End Function})
        cols.Add(New AntdUI.Column(StringTable.Lookup(401744129),
                                          StringTable.Lookup(401744138)) With {.Width = 60, .Align = AntdUI.ColumnAlign.Right})
        GetDataTable.Columns = cols
        ' The first rule gets index 0, and the confirm button continues the numbering from there.
        replaceRows.Add(New ReplaceRow("", "", False, 0, StringTable.Lookup(401744191)))
        Me.GetDataTable.DataSource = replaceRows

        GetDataTable.EditMode = AntdUI.TEditMode.Click
        GetDataTable.EnterEditMode(1, 1)
        GetDataTable.EnterEditMode(1, 2)
    End Sub

    Private Sub GetConfirmButton_Click(sender As Object, e As EventArgs) Handles GetConfirmButton.Click
        ' replaceRows.Count taken before the add keeps the indices at 0, 1, 2 in row order.
        replaceRows.Add(New ReplaceRow("", "", False, replaceRows.Count, StringTable.Lookup(401744191)))
        ' The same list is assigned again so the table is handed the grown set of rows.
        Me.GetDataTable.DataSource = replaceRows
        ' After the add, replaceRows.Count is the new row's number, for example row 2 for the second rule.
        GetDataTable.EnterEditMode(replaceRows.Count, 1)
        GetDataTable.EnterEditMode(replaceRows.Count, 2)
        GetDataTable.EnterEditMode(replaceRows.Count, 0)
    End Sub

    Private Sub SuperReplace_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

End Class
