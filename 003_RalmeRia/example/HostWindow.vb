Imports System.Xml.Linq
Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>
''' Does Excel's part for the add-in: a stand-in workbook whose active sheet a grid shows and edits,
''' the add-in's ribbon as buttons, and its task panes on the right.
''' </summary>
Public Class HostWindow
    Inherits Form

    Public ReadOnly App As New Excel.Application()
    Public AddIn As Object
    Public ReadOnly Grid As New DataGridView With {.Dock = DockStyle.Fill, .ColumnCount = 12, .RowCount = 40,
        .AllowUserToAddRows = False, .RowHeadersWidth = 56}
    Private ReadOnly ribbonBar As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True, .Padding = New Padding(2)}
    Private ReadOnly sheetBar As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True}
    Private ReadOnly status As New Label With {.Dock = DockStyle.Bottom, .Height = 20}
    Private ReadOnly buttons As New List(Of KeyValuePair(Of Button, XElement))
    Private ReadOnly ribbonControls As New Dictionary(Of Button, RibbonControl)
    Private showing As Boolean

    <STAThread>
    Public Shared Sub Main()
        Application.EnableVisualStyles()
        Application.Run(New HostWindow())
    End Sub

    Public Sub New()
        Text = "Book1 - example host"
        Size = New Size(1280, 760)
        For c = 0 To Grid.ColumnCount - 1
            Grid.Columns(c).HeaderText = ChrW(AscW("A"c) + c)
            Grid.Columns(c).SortMode = DataGridViewColumnSortMode.NotSortable
        Next
        Me.Controls.Add(Grid)
        Me.Controls.Add(ribbonBar)
        Me.Controls.Add(sheetBar)
        Me.Controls.Add(status)
        ' As in Office, an error inside an add-in's window does not end the host: it is shown in the status line.
        AddHandler Application.ThreadException, Sub(sender, e) status.Text = e.Exception.Message
        AddHandler Grid.CellEndEdit, AddressOf StoreCell
        AddHandler Grid.SelectionChanged, AddressOf SelectCells
        App.Workbooks.Add()
    End Sub

    ''' <summary>As Office does, loads the add-in once its window is there.</summary>
    Protected Overrides Sub OnLoad(e As EventArgs)
        Connect()
        ShowSheet()
        MyBase.OnLoad(e)
    End Sub

    ''' <summary>Loads the add-in as Office does: creates it by its ProgId and calls its start-up in order.</summary>
    Private Sub Connect()
        Reflection.Assembly.Load("RalmeRia")
        AddIn = CreateObject("RalmeRia.Excel")
        Dim custom As Array = New Object() {}
        AddIn.OnConnection(App, 0, New Microsoft.Office.Core.COMAddIn(), custom)
        AddIn.CTPFactoryAvailable(New TaskPaneFactory(Me))
        Dim ui = XDocument.Parse(AddIn.GetCustomUI("Microsoft.Excel.Workbook"))
        For Each button In ui.Descendants().Where(Function(e) e.Name.LocalName = "button")
            Dim b As New Button With {.AutoSize = True, .TextImageRelation = TextImageRelation.ImageAboveText, .Tag = button.Attribute("id").Value}
            ribbonControls(b) = New RibbonControl(button.Attribute("id").Value, If(button.Attribute("tag")?.Value, String.Empty))
            AddHandler b.Click, AddressOf ButtonClicked
            buttons.Add(New KeyValuePair(Of Button, XElement)(b, button))
            ribbonBar.Controls.Add(b)
        Next
        CallByName(AddIn, ui.Root.Attribute("onLoad").Value, CallType.Method, New RibbonUI(Me))
        RefreshRibbon()
        AddIn.OnStartupComplete(custom)
    End Sub

    Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
        Dim custom As Array = New Object() {}
        AddIn.OnBeginShutdown(custom)
        AddIn.OnDisconnection(0, custom)
        MyBase.OnFormClosed(e)
    End Sub

    ''' <summary>Asks the add-in's getters for each button's label, image, visibility and state.</summary>
    Public Sub RefreshRibbon()
        For Each pair In buttons
            Dim control = ribbonControls(pair.Key)
            pair.Key.Text = If(CStr(Ask(pair.Value, "getLabel", control)), control.Id)
            pair.Key.Image = TryCast(Ask(pair.Value, "getImage", control), Image)
            pair.Key.Visible = If(Ask(pair.Value, "getVisible", control), True)
            pair.Key.Enabled = If(Ask(pair.Value, "getEnabled", control), True)
        Next
    End Sub

    Private Function Ask(button As XElement, getter As String, control As RibbonControl) As Object
        If button.Attribute(getter) Is Nothing Then Return Nothing
        Return CallByName(AddIn, button.Attribute(getter).Value, CallType.Method, control)
    End Function

    ''' <summary>
    ''' Calls the button's onAction with its control, then shows what it did to the workbook. As in
    ''' Office, an error of the callback does not stop the host: it is shown in the status line.
    ''' </summary>
    Public Sub ButtonClicked(sender As Object, e As EventArgs)
        Dim button = DirectCast(sender, Button)
        status.Text = String.Empty
        Try
            CallByName(AddIn, buttons.First(Function(p) p.Key Is button).Value.Attribute("onAction").Value, CallType.Method, ribbonControls(button))
        Catch ex As Exception
            status.Text = $"{button.Tag}: {If(ex.InnerException, ex).Message}"
        End Try
        ShowSheet()
    End Sub

    Public Sub AddPane(pane As Control)
        Me.Controls.Add(pane)
        pane.BringToFront()
        Grid.BringToFront()
    End Sub

    ''' <summary>Shows the active sheet's cells, its selection and the workbook's sheets.</summary>
    Public Sub ShowSheet()
        showing = True
        Dim sheet As Excel.Worksheet = App.ActiveSheet
        For r = 1 To Grid.RowCount
            Grid.Rows(r - 1).HeaderCell.Value = CStr(r)
            For c = 1 To Grid.ColumnCount
                Dim cell = CType(sheet.Cells(r, c), Excel.Range)
                Grid(c - 1, r - 1).Value = cell.Value
                Grid(c - 1, r - 1).Style.BackColor = If(cell.Interior.Color Is Nothing OrElse CInt(cell.Interior.Color) = &HFFFFFF, Color.Empty, ColorTranslator.FromOle(CInt(cell.Interior.Color)))
            Next
        Next
        Grid.ClearSelection()
        For Each cell As Excel.Range In App.Selection
            If cell.Row <= Grid.RowCount AndAlso cell.Column <= Grid.ColumnCount Then Grid(cell.Column - 1, cell.Row - 1).Selected = True
        Next
        sheetBar.Controls.Clear()
        For Each s As Excel.Worksheet In App.ActiveWorkbook.Worksheets
            Dim tab As New Button With {.Text = s.Name, .AutoSize = True, .FlatStyle = If(s Is sheet, FlatStyle.Flat, FlatStyle.Standard)}
            Dim target = s
            AddHandler tab.Click, Sub()
                                      target.Activate()
                                      ShowSheet()
                                  End Sub
            sheetBar.Controls.Add(tab)
        Next
        showing = False
    End Sub

    Private Sub StoreCell(sender As Object, e As DataGridViewCellEventArgs)
        CType(App.ActiveSheet.Cells(e.RowIndex + 1, e.ColumnIndex + 1), Excel.Range).Value = Grid(e.ColumnIndex, e.RowIndex).Value
    End Sub

    ''' <summary>Selects on the sheet the rectangle that the grid's selected cells span.</summary>
    Private Sub SelectCells(sender As Object, e As EventArgs)
        If showing OrElse Grid.SelectedCells.Count = 0 Then Return
        Dim cells = Grid.SelectedCells.Cast(Of DataGridViewCell)()
        Dim sheet As Excel.Worksheet = App.ActiveSheet
        sheet.Range(sheet.Cells(cells.Min(Function(c) c.RowIndex) + 1, cells.Min(Function(c) c.ColumnIndex) + 1),
                    sheet.Cells(cells.Max(Function(c) c.RowIndex) + 1, cells.Max(Function(c) c.ColumnIndex) + 1)).Select()
    End Sub
End Class
