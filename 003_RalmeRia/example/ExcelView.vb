Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>Excel's part: a stand-in workbook whose active sheet a grid shows and edits, its sheets as tabs, and Save….</summary>
Public Class ExcelView
    Inherits DocumentView

    ''' <summary>
    ''' The add-in is handed this object through App, and every cell, selection and save goes
    ''' through it.
    ''' </summary>
    Private ReadOnly workbookApp As New Excel.Application()
    ''' <summary>
    ''' The grid is a fixed window onto A1:L40. Turning off AllowUserToAddRows stops the grid from
    ''' adding a blank 41st row that has no sheet row behind it.
    ''' </summary>
    Private ReadOnly Grid As New DataGridView With {.Dock = DockStyle.Fill, .ColumnCount = 12, .RowCount = 40,
        .AllowUserToAddRows = False, .RowHeadersWidth = 56}
    Private ReadOnly sheetBar As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True}
    Private ReadOnly saveButton As New Button With {.Text = "Save…", .AutoSize = True}
    ''' <summary>
    ''' While ShowDocument sets the grid's selection, this flag stops SelectCells from pushing that
    ''' selection back onto the sheet.
    ''' </summary>
    Private showing As Boolean

    Public Sub New()
        Text = "Book1"
        For c = 0 To Grid.ColumnCount - 1
            ' Column 0 gets A and column 11 gets L; the letters run only up to Z.
            Grid.Columns(c).HeaderText = ChrW(AscW("A"c) + c)
            ' If the user sorted a column, grid rows would no longer match sheet rows one for one.
            Grid.Columns(c).SortMode = DataGridViewColumnSortMode.NotSortable
        Next
        Me.Controls.Add(Grid)
        ' The controls dock in reverse order of adding, so the sheet bar takes the bottom and the
        ' grid fills the rest.
        Me.Controls.Add(sheetBar)
        AddHandler Grid.CellEndEdit, AddressOf StoreCell
        AddHandler Grid.SelectionChanged, AddressOf SelectCells
        AddHandler saveButton.Click, Sub()
                                         Using dialog As New SaveFileDialog
                                             If dialog.ShowDialog() = DialogResult.OK Then workbookApp.ActiveWorkbook.SaveAs(dialog.FileName)
                                         End Using
                                     End Sub
        ' Adding a workbook makes ActiveWorkbook and ActiveSheet exist before the host first calls
        ' ShowDocument.
        workbookApp.Workbooks.Add()
    End Sub

    Public Overrides ReadOnly Property App As Object
        Get
            Return workbookApp
        End Get
    End Property

    Public Overrides ReadOnly Property ProgId As String
        Get
            Return "RalmeRia.Excel"
        End Get
    End Property

    Public Overrides ReadOnly Property RibbonId As String
        Get
            Return "Microsoft.Excel.Workbook"
        End Get
    End Property

    ''' <summary>Shows the active sheet's cells, its selection and the workbook's sheets.</summary>
    Public Overrides Sub ShowDocument()
        showing = True
        Dim sheet As Excel.Worksheet = workbookApp.ActiveSheet
        For r = 1 To Grid.RowCount
            Grid.Rows(r - 1).HeaderCell.Value = CStr(r)
            For c = 1 To Grid.ColumnCount
                Dim cell = CType(sheet.Cells(r, c), Excel.Range)
                Grid(c - 1, r - 1).Value = cell.Value
                ' No colour, or white (&HFFFFFF), gives Color.Empty so that the grid's default is
                ' used. Any other colour is read as an OLE BGR value, for example &H0000FF gives
                ' red.
                Grid(c - 1, r - 1).Style.BackColor = If(cell.Interior.Color Is Nothing OrElse CInt(cell.Interior.Color) = &HFFFFFF, Color.Empty, ColorTranslator.FromOle(CInt(cell.Interior.Color)))
            Next
        Next
        Grid.ClearSelection()
        For Each cell As Excel.Range In workbookApp.Selection
            ' Selected cells outside the 12×40 window are skipped, because they have no grid cell.
            If cell.Row <= Grid.RowCount AndAlso cell.Column <= Grid.ColumnCount Then Grid(cell.Column - 1, cell.Row - 1).Selected = True
        Next
        sheetBar.Controls.Clear()
        For Each s As Excel.Worksheet In workbookApp.ActiveWorkbook.Worksheets
            ' Each worksheet gets its own button, and the active sheet's button is drawn flat to
            ' mark it.
            Dim tab As New Button With {.Text = s.Name, .AutoSize = True, .FlatStyle = If(s Is sheet, FlatStyle.Flat, FlatStyle.Standard)}
            Dim target = s
            AddHandler tab.Click, Sub()
                                      target.Activate()
                                      ShowDocument()
                                  End Sub
            sheetBar.Controls.Add(tab)
        Next
        ' Clear removed the Save button too, so it is added again after the tabs and ends up last
        ' on the bar.
        sheetBar.Controls.Add(saveButton)
        showing = False
    End Sub

    Private Sub StoreCell(sender As Object, e As DataGridViewCellEventArgs)
        ' Grid indices start at 0 and sheet indices start at 1: grid row 2, column 0 is written to
        ' Cells(3, 1), which is A3.
        CType(workbookApp.ActiveSheet.Cells(e.RowIndex + 1, e.ColumnIndex + 1), Excel.Range).Value = Grid(e.ColumnIndex, e.RowIndex).Value
    End Sub

    ''' <summary>Selects on the sheet the rectangle that the grid's selected cells span.</summary>
    Private Sub SelectCells(sender As Object, e As EventArgs)
        If showing OrElse Grid.SelectedCells.Count = 0 Then Return
        Dim cells = Grid.SelectedCells.Cast(Of DataGridViewCell)()
        Dim sheet As Excel.Worksheet = workbookApp.ActiveSheet
        ' The smallest and largest row and column give the range that spans every selected cell.
        ' Selecting B2 and D5 selects all of B2:D5, cells in between included.
        sheet.Range(sheet.Cells(cells.Min(Function(c) c.RowIndex) + 1, cells.Min(Function(c) c.ColumnIndex) + 1),
                    sheet.Cells(cells.Max(Function(c) c.RowIndex) + 1, cells.Max(Function(c) c.ColumnIndex) + 1)).Select()
    End Sub
End Class
