' Keeps a semi-transparent, click-through window over Excel's sheet area that highlights the
' current selection. StartSpotLight(False) sets IsActive and calls AttachMask. On first use
' AttachMask builds the mask form and a timer, then puts the form inside an Excel child window. On
' each timer tick Tm_Tick reads the selection, and UpdateRange sizes the mask to UsableSheetArea
' and passes it the selection rectangle from CellLocationObj. That rectangle is estimated from
' points converted to screen pixels, then snapped to the real gridlines by walking pixel by pixel
' with RangeFromPoint. StartSpotLight(True) stops the timer and drops the form, so the next start
' builds both again.
Imports System.Runtime.InteropServices

Partial Public Class SpotLight

    <DllImport("user32.dll", EntryPoint:="FindWindowEx", SetLastError:=True)>
    Private Shared Function FindWindowEx(ByVal p0 As IntPtr, ByVal p1 As IntPtr, ByVal p2 As String, ByVal p3 As String) As IntPtr
    End Function

    <DllImport("gdi32.dll", EntryPoint:="GetDeviceCaps")>
    Private Shared Function GetDeviceCaps(ByVal p0 As IntPtr, ByVal p1 As Integer) As Integer
    End Function

    <DllImport("user32.dll", EntryPoint:="GetDC")>
    Private Shared Function GetDC(ByVal p0 As IntPtr) As IntPtr
    End Function

    <DllImport("user32.dll", EntryPoint:="ReleaseDC")>
    Private Shared Function ReleaseDC(ByVal p0 As IntPtr, ByVal p1 As IntPtr) As Boolean
    End Function

    <DllImport("user32.dll", EntryPoint:="GetWindowRect", SetLastError:=True)>
    Private Shared Function GetWindowRect(ByVal p0 As IntPtr, ByRef p1 As CellBounds) As Boolean
    End Function

    <DllImport("user32", EntryPoint:="SetWindowLong")>
    Private Shared Function SetWindowLong(ByVal p0 As IntPtr, ByVal p1 As Integer, ByVal p2 As UInteger) As UInteger
    End Function

    <DllImport("user32", EntryPoint:="GetWindowLong")>
    Private Shared Function GetWindowLong(ByVal p0 As IntPtr, ByVal p1 As Integer) As UInteger
    End Function

    <DllImport("user32.dll", EntryPoint:="SetParent")>
    Private Shared Function SetParent(ByVal p0 As IntPtr, ByVal p1 As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' Shared flag, True between a start call and a stop call of StartSpotLight.
    ''' </summary>
    Friend Shared IsActive As Boolean = False

    ''' <summary>
    ''' Nothing whenever the spotlight is off; AttachMask uses that to decide whether to build a new
    ''' form and timer.
    ''' </summary>
    Public MaskForm As frmMask = Nothing
    Public RefreshTimer As Timer = Nothing
    ''' <summary>
    ''' Timer interval in milliseconds; Tm_Tick copies a changed value onto the running timer on its
    ''' next tick.
    ''' </summary>
    Public rate% = 50
    ''' <summary>
    ''' Default highlight colour; GetColor replaces it from the settings file before every redraw.
    ''' </summary>
    Public col As Color = Color.FromArgb(255, 255, 0)
    ''' <summary>
    ''' Opacity the mask takes once a selection is drawn; the form starts at 0, so nothing shows
    ''' before the first tick.
    ''' </summary>
    Public opt! = 0.3

    Public FillMode As SpotLightType = SpotLightType.FillBoth

    ''' <summary>
    ''' 获取工作表窗口的可用区域
    ''' </summary>
    ''' <returns></returns>
    Private Shared Function UsableSheetArea() As Rectangle
        ' The origin comes from the window rect of a child window under Excel's main window. The
        ' size is the active window's usable size in points times DPI over points per inch, for
        ' example 720 points at 96 DPI and 72 points per inch gives 960 pixels.
        Dim res As New CellBounds()
        Dim handle As IntPtr
        handle = GetDC(IntPtr.Zero)
        ' GetDeviceCaps indexes 88 and 90 return the screen's horizontal and vertical pixels per
        ' inch.
        Dim dpiX As Long = GetDeviceCaps(handle, 88)
        Dim dpiY As Long = GetDeviceCaps(handle, 90)
        ReleaseDC(IntPtr.Zero, handle)
        handle = FindWindowEx(CType(ExcelApp.Hwnd, IntPtr), IntPtr.Zero, StringTable.Lookup(401744383), String.Empty)
        ' GetWindowRect fills the four integers as left, top, right, bottom, so Width and Height
        ' hold edges here; only Left and Top are used.
        GetWindowRect(handle, res)
        Dim pointsPerInch As Double = ExcelApp.InchesToPoints(1)
        Dim pxHeight = ExcelApp.ActiveWindow.UsableHeight * dpiY / pointsPerInch
        Dim pxWidth = ExcelApp.ActiveWindow.UsableWidth * dpiX / pointsPerInch
        Return New Rectangle(res.Left, res.Top, CInt(pxWidth), CInt(pxHeight))
    End Function

    Private Sub MakeClickThrough(ByVal p0 As IntPtr)
        ' Index -20 is the extended style; adding transparent (&H20) and layered (&H80000) to the
        ' existing bits lets mouse clicks pass through the mask to the cells.
        Dim r As UInt32 = GetWindowLong(p0, -20)
        SetWindowLong(p0, -20, r Or &H20 Or &H80000)
    End Sub

    Private Shared Function CellLocationObj(tar As Microsoft.Office.Interop.Excel.Range) As CellBounds
        Dim res As New CellBounds()
        Dim handle As IntPtr
        handle = GetDC(IntPtr.Zero)
        Dim dpiX As Integer = GetDeviceCaps(handle, 88)
        Dim dpiY As Integer = GetDeviceCaps(handle, 90)
        ReleaseDC(IntPtr.Zero, handle)
        Dim h4 = ExcelApp.InchesToPoints(1)
        Dim w4 = ExcelApp.InchesToPoints(1)
        ' Divisor from points to screen pixels at the current zoom: at 96 DPI, 72 points per inch
        ' and 100% zoom it is 0.75, so a cell at 150 points lands 200 pixels from the sheet
        ' origin.
        h4 = h4 / dpiX * (100 / ExcelApp.ActiveWindow.Zoom)
        w4 = w4 / dpiY * (100 / ExcelApp.ActiveWindow.Zoom)
        ' The estimate is offset from the screen pixel of sheet point 0 and only seeds the edge
        ' search below.
        Dim left% = ExcelApp.ActiveWindow.PointsToScreenPixelsX(0) + CInt(CDbl(tar.Left) / h4)
        Dim Top% = ExcelApp.ActiveWindow.PointsToScreenPixelsY(0) + CInt(CDbl(tar.Top) / w4)
        res.Left = FindColumnEdge(tar.Column, left, Top)
        res.Top = FindRowEdge(tar.Row, left, Top)
        ' Width and Height hold the right and bottom screen edges for now, snapped to where the
        ' next column and row begin, and become sizes again below.
        res.Width = res.Left + CInt(CSng(tar.Width) / h4)
        res.Height = res.Top + CInt(CSng(tar.Height) / h4)
        res.Width = FindColumnEdge(tar.Column + tar.Columns.Count, res.Width, Top)
        res.Height = FindRowEdge(tar.Row + tar.Rows.Count, left, res.Height)
        res.Width -= res.Left
        res.Height -= res.Top
        Return res
    End Function

    ''' <summary>
    ''' 计算单元格区域相对于工作表窗口的位置
    ''' </summary>
    ''' <param name="Target"></param>
    ''' <returns></returns>
    Public Shared Function CellLocation(Target As Microsoft.Office.Interop.Excel.Range) As Rectangle
        Dim sa = UsableSheetArea()
        Dim po = CellLocationObj(Target)
        ' A range larger than the visible area is clipped to it, and the position is made relative
        ' to the area, for example a left of 500 with the area at 300 gives 200.
        po.Width = If(po.Width >= sa.Width, sa.Width, po.Width)
        po.Height = If(po.Height >= sa.Height, sa.Height, po.Height)
        Return New Rectangle(po.Left - sa.Left, po.Top - sa.Top, po.Width, po.Height)

    End Function

    ''' <summary>
    ''' Returns the screen x where column p0 begins on row p2, starting from guess p1; column 1 and
    ''' points with no cell return p1 unchanged. From inside column p0 or later it steps left until
    ''' it leaves them and backs up one pixel, so a column starting at 200 with a guess at 205 gives
    ''' 200. From an earlier column it steps right and returns the pixel just before column p0.
    ''' </summary>
    Private Shared Function FindColumnEdge(p0%, p1%, p2%) As Integer
        If p0 = 1 Then
            Return p1
        End If
        Dim c As Microsoft.Office.Interop.Excel.Range = TryCast(ExcelApp.ActiveWindow.RangeFromPoint(p1, p2), Microsoft.Office.Interop.Excel.Range)
        If c Is Nothing Then
            Return p1
        End If
        If c.Column >= p0 Then
            Do
                p1 -= 1
                c = ExcelApp.ActiveWindow.RangeFromPoint(p1, p2)
            Loop While c IsNot Nothing AndAlso c.Column >= p0
            p1 += 1
        Else
            Do
                p1 += 1
                c = ExcelApp.ActiveWindow.RangeFromPoint(p1, p2)
            Loop While c IsNot Nothing AndAlso c.Column < p0
            p1 -= 1
        End If
        Return p1
    End Function

    ''' <summary>
    ''' Same search as FindColumnEdge along the y axis at screen x p1, returning a y value.
    ''' </summary>
    Private Shared Function FindRowEdge(p0%, p1%, p2%) As Integer
        If p0 = 1 Then
            Return p2
        End If
        Dim c As Microsoft.Office.Interop.Excel.Range = TryCast(ExcelApp.ActiveWindow.RangeFromPoint(p1, p2), Microsoft.Office.Interop.Excel.Range)
        If c Is Nothing Then
            Return p2
        End If
        If c.Row >= p0 Then
            Do
                p2 -= 1
                c = ExcelApp.ActiveWindow.RangeFromPoint(p1, p2)
            Loop While c IsNot Nothing AndAlso c.Row >= p0
            p2 += 1
        Else
            Do
                p2 += 1
                c = ExcelApp.ActiveWindow.RangeFromPoint(p1, p2)
            Loop While c IsNot Nothing AndAlso c.Row < p0
            p2 -= 1
        End If
        Return p2
    End Function

    Private Sub AttachMask(ByVal Target As Microsoft.Office.Interop.Excel.Workbook)
        ' Without a current spotlight instance nothing is attached.
        If Excel.CurrentSpotLight Is Nothing Then Return
        If MaskForm Is Nothing Then
            MaskForm = New frmMask With {
                .ShowInTaskbar = False
            }
            MakeClickThrough(MaskForm.Handle)
            ' The form starts invisible and topmost; UpdateRange raises its opacity once there is
            ' a selection to draw.
            MaskForm.Opacity = 0
            MaskForm.TopMost = True
            RefreshTimer = New Timer() With {
            .Interval = rate
            }
            MaskForm.Show()
            Dim h1 As IntPtr, h2 As IntPtr
            h1 = FindWindowEx(CType(ExcelApp.Hwnd, IntPtr), IntPtr.Zero, StringTable.Lookup(401744383), Nothing)
            h2 = FindWindowEx(h1, IntPtr.Zero, StringTable.Lookup(401744354), Nothing)
            ' The mask becomes a child of the window two levels below Excel's main window, so it
            ' moves with the sheet area.
            SetParent(MaskForm.Handle, h2)
            ' Removing before adding keeps a single Tm_Tick subscription on the timer.
            RemoveHandler RefreshTimer.Tick, AddressOf Tm_Tick
            AddHandler RefreshTimer.Tick, AddressOf Tm_Tick
            RefreshTimer.Start()
            Return
        End If
        Dim h11 As IntPtr, h12 As IntPtr
        ' On later calls the existing form is only placed under the current child window again.
        h11 = FindWindowEx(CType(ExcelApp.Hwnd, IntPtr), IntPtr.Zero, StringTable.Lookup(401744383), Nothing)
        h12 = FindWindowEx(h11, IntPtr.Zero, StringTable.Lookup(401744354), Nothing)
        SetParent(MaskForm.Handle, h12)
    End Sub

    ''' <summary>
    ''' Lays the highlight over the active workbook's sheet, or with stopping True takes it away.
    ''' </summary>
    Public Sub StartSpotLight(stopping As Boolean)
        If stopping Then
            If RefreshTimer IsNot Nothing Then RefreshTimer.Stop()
            If MaskForm IsNot Nothing Then MaskForm.Close()
            ' Setting MaskForm to Nothing makes the next start build a fresh form and timer in
            ' AttachMask.
            MaskForm = Nothing
            IsActive = False
        Else
            IsActive = True
            AttachMask(ExcelApp.ActiveWorkbook)
        End If
    End Sub

    Private Sub EndSpotLight(ByVal Target As Microsoft.Office.Interop.Excel.Workbook, ByRef Cancel As Boolean)
        ' Does nothing when no mask exists; Cancel is never changed.
        If MaskForm Is Nothing Then Return
        StartSpotLight(True)
    End Sub

    Public Sub Tm_Tick(ByVal sender As Object, ByVal e As EventArgs)
        ' While Excel's active window is minimized the mask is hidden and nothing is redrawn.
        If ExcelApp.ActiveWindow.WindowState = Microsoft.Office.Interop.Excel.XlWindowState.xlMinimized Then
            MaskForm.Opacity = 0
            Return
        End If
        Dim sel As Microsoft.Office.Interop.Excel.Range
        ' Selections that are not cell ranges yield Nothing and leave the previous highlight in
        ' place.
        sel = TryCast(ExcelApp.Selection, Microsoft.Office.Interop.Excel.Range)
        If sel IsNot Nothing Then
            UpdateRange(sel)
        End If
        If RefreshTimer.Interval <> rate Then
            RefreshTimer.Interval = rate
        End If
    End Sub

    Private Sub UpdateRange(ByVal Target As Microsoft.Office.Interop.Excel.Range)
        Try
            If MaskForm IsNot Nothing Then
                ' Any exception here, including colour text GetColor cannot parse, skips the rest
                ' of this redraw; the timer tries again on the next tick.
                GetColor()
                Dim max = UsableSheetArea()
                MaskForm.Opacity = opt
                Dim area = CellLocationObj(Target)
                ' The mask covers the whole usable sheet area, while the selection rectangle is
                ' clipped to it and passed on with the colour and fill mode.
                MaskForm.Location = New Point(0, 0)
                MaskForm.Size = New Size(max.Width, max.Height)
                area.Width = If(area.Width >= max.Width, max.Width, area.Width)
                area.Height = If(area.Height >= max.Height, max.Height, area.Height)
                MaskForm.MaxRec = max
                MaskForm.CalcRec = New Rectangle(area.Left, area.Top, area.Width, area.Height)
                MaskForm.UpdateRange(col, FillMode)
            End If
        Catch ex As Exception
            ex.Data.Clear()
        End Try
    End Sub

    Private Sub GetColor()
        ' Splits a comma-separated setting and reads the first three parts as red, green and blue,
        ' so 0,128,255 gives that colour; fewer than three parts or non-numeric parts throw.
        Dim parts As String() = JalneVel.Ini.Gets(StringTable.Lookup(401783281), StringTable.Lookup(401776271), StringTable.Lookup(401744288), String.Empty, String.Empty).Split(New Char() {","c})
        Me.col = Color.FromArgb(CInt(parts(0)), CInt(parts(1)), CInt(parts(2)))
    End Sub

    ''' <summary>
    ''' Four integers in Win32 RECT order so GetWindowRect can fill it; Width and Height mean sizes
    ''' or edges depending on the step.
    ''' </summary>
    Private Structure CellBounds

        Public Left As Integer

        Public Top As Integer

        Public Width As Integer

        Public Height As Integer

    End Structure

    ''' <summary>
    ''' Passed unchanged through FillMode to the mask form's UpdateRange.
    ''' </summary>
    Public Enum SpotLightType
        FillBoth
        FillRow
        FillColumn
    End Enum


End Class
