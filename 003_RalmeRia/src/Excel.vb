' Implements an Excel COM add-in: it supplies the ribbon XML, registers a native function library
' at startup, and handles ribbon buttons that convert cell contents, check or extract ID-number
' fields, toggle a highlight band and open a grid form. OnConnection must run first, because it
' stores the Excel Application object in ExcelApp and every later member reads it.
' OnStartupComplete starts a background auto-save thread through AutoSave. That thread and the UI
' thread share the _autoSave fields: the loop runs while _autoSaveRunning is True, and
' StopAutoSave clears the flag and waits for the thread before any new thread is started.
Imports AntdUI
Imports JalneVel
Imports Extensibility
Imports Microsoft.Office
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Data.Common
Imports System.Data.OleDb
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Windows.Forms

<ProgId("RalmeRia.Excel")>
<Guid("BAD5FDCB-3484-4996-8288-A9E705C26E0D")>
Partial Public Class Excel
    Inherits OfficeAddIn

    Implements ICustomTaskPaneConsumer
    Implements IRibbonExtensibility
    Implements IDTExtensibility2

    Public taskPane As CustomTaskPane
    ''' <summary>
    ''' State shared by the UI thread and the auto-save worker. _autoSaveInterval counts passes of
    ''' about one second each. _autoSaveCounter counts passes since the last save. AutoSave and
    ''' StopAutoSave assign these fields while DoAutoSave reads them.
    ''' </summary>
    Dim _autoSaveThread As Thread = Nothing
    Dim _autoSaveRunning As Boolean = False
    Dim _autoSaveInterval As Integer = 0
    Dim _autoSaveCounter As Integer = 0
    ''' <summary>
    ''' Shared, so every instance of the class sees one band; Button_SpotLight uses Nothing to mean
    ''' no band is active.
    ''' </summary>
    Friend Shared CurrentSpotLight As SpotLight = Nothing
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Returns the ribbon XML. When ExcelApp.Version contains the looked-up text, one looked-up
    ''' substring is replaced before returning. Any exception is logged and Nothing is returned.
    ''' </summary>
    Function GetCustomUI(ByVal RibbonID As String) As String Implements IRibbonExtensibility.GetCustomUI
        Trace.WriteLine(StringTable.Lookup(401771151))
        Try
            Dim str As String = ImageResources.get_xmlstr()
            If ExcelApp.Version.Contains(StringTable.Lookup(401771193)) = True Then
                str = str.Replace(StringTable.Lookup(401771170), StringTable.Lookup(401771111))
            End If
            Return str
        Catch ex As Exception
            Log.Err(ex, True)
        End Try
        Return Nothing
    End Function

    Sub OnConnection(ByVal Application As Object, ByVal ConnectMode As ext_ConnectMode, ByVal AddInInst As Object, ByRef custom As Array) Implements IDTExtensibility2.OnConnection
        Trace.WriteLine(StringTable.Lookup(401771064))
        Try
            ' Must come before anything that reads ExcelApp, including the XLL registration and
            ' auto-save started later in OnStartupComplete.
            ExcelApp = CType(Application, Microsoft.Office.Interop.Excel.Application)
            Connected(AddInInst)
        Catch ex As Exception
            Log.Err(ex, True)
        End Try
    End Sub
    Sub OnStartupComplete(ByRef custom As Array) Implements IDTExtensibility2.OnStartupComplete
        Trace.WriteLine(StringTable.Lookup(401771477))
        '载入数字函数
        If Environment.Is64BitProcess Then
            ExcelApp.RegisterXLL(JalneVel.Info.AppPath & StringTable.Lookup(401771469))
        Else
            ExcelApp.RegisterXLL(JalneVel.Info.AppPath & StringTable.Lookup(401771496))
        End If
        ' Called after the XLL is registered, so auto-save starts with the interval stored in the
        ' ini file.
        ReloadAutoSaveSettings()
    End Sub

    Sub OnDisconnection(ByVal RemoveMode As ext_DisconnectMode, ByRef custom As Array) Implements IDTExtensibility2.OnDisconnection
        Trace.WriteLine(StringTable.Lookup(401771445))
        ' The worker is stopped before ExcelApp is cleared, so it is not left polling after the
        ' add-in disconnects.
        StopAutoSave()
        ExcelApp = Nothing
    End Sub

    Public Sub OnAddInsUpdate(ByRef custom As Array) Implements IDTExtensibility2.OnAddInsUpdate
    End Sub

    Public Sub OnBeginShutdown(ByRef custom As Array) Implements IDTExtensibility2.OnBeginShutdown
    End Sub

    Private Sub ReloadAutoSaveSettings()
        AutoSave()
    End Sub
    ''' <summary>
    ''' A positive autoSaveTime takes priority; otherwise the interval is read from the ini file
    ''' with a default of 0. Any running worker is always stopped first, so at most one thread runs.
    ''' An interval of 0 or less leaves auto-save off.
    ''' </summary>
    Sub AutoSave(Optional autoSaveTime As Integer = 0)
        If autoSaveTime > 0 Then
            _autoSaveInterval = autoSaveTime
        Else
            _autoSaveInterval = BKMath.Str2Int(Ini.Gets(StringTable.Lookup(401783281), StringTable.Lookup(401771350), 0, String.Empty, String.Empty))
        End If
        StopAutoSave()
        If _autoSaveInterval > 0 Then
            _autoSaveRunning = True
            _autoSaveThread = New Thread(New ThreadStart(AddressOf DoAutoSave))
            _autoSaveThread.Start()
        End If
    End Sub
    Sub DoAutoSave()
        ' Each pass takes about one second because of the sleep below, so the interval is roughly
        ' in seconds. The loop ends on the first pass after _autoSaveRunning turns False.
        Do While _autoSaveRunning
            Trace.WriteLine(StringTable.Lookup(401771343))
            Try
                ' The counter only advances while a workbook is active, so time with no workbook
                ' open does not count toward the interval.
                If Not ExcelApp Is Nothing AndAlso ExcelApp.ActiveWorkbook IsNot Nothing Then
                    ' Saves only when the workbook's full name contains the looked-up text and the
                    ' counter is a positive multiple of the interval. With interval 5 the counter
                    ' starts at 0 (no save, becomes 1), reaches 5 on the sixth pass, saves, resets
                    ' to 0 and then becomes 1 again, so later saves come every 5 passes.
                    If InStr(ExcelApp.ActiveWorkbook.FullName, StringTable.Lookup(401771364)) > 0 AndAlso (_autoSaveCounter Mod _autoSaveInterval) = 0 AndAlso (_autoSaveCounter > 0) Then
                        ExcelApp.ActiveWorkbook.Save()
                        _autoSaveCounter = 0
                        ExcelApp.StatusBar = StringTable.Lookup(401771372)
                    End If
                    _autoSaveCounter += 1
                End If
            Catch ex As Exception
                Log.Err(ex, True)
            End Try
            Thread.Sleep(1000)
        Loop
    End Sub
    Private Sub StopAutoSave()
        Trace.WriteLine(StringTable.Lookup(401771267))
        _autoSaveRunning = False
        ' Nothing to wait for if no worker was started or it already ended.
        If Not _autoSaveThread Is Nothing AndAlso _autoSaveThread.IsAlive = True Then
            Try
                ' A pass sleeps about one second, so the worker normally notices the cleared flag
                ' well inside 3000 ms; Abort is used only if it is still alive after that wait.
                _autoSaveThread.Join(3000)
                If _autoSaveThread.IsAlive = True Then
                    _autoSaveThread.Abort()
                End If
            Catch ex As Exception
                Log.Err(ex, True)
            Finally
                Trace.WriteLine(_autoSaveThread.ThreadState)
                _autoSaveThread = Nothing
                _autoSaveRunning = False
            End Try
        End If
        ' Reset so a restarted worker counts a full interval before its first save.
        _autoSaveCounter = 0
    End Sub

    Sub Button_baocun(Control As IRibbonControl)
        If ShuoMingShu.OpenHelpForTag(Control) = False Then
            ' Reads the stored interval to prefill the prompt. If the reply is empty, that stored
            ' value is kept as the result.
            Dim ival As Integer = BKMath.Str2Int(Ini.Gets(StringTable.Lookup(401783281), StringTable.Lookup(401771350), 0, String.Empty, String.Empty))
            Dim strAutoSaveTime As String = BKInput.ShowInput(StringTable.Lookup(401771318), StringTable.Lookup(401783296), ival)
            Dim AutoSaveTime As Integer = ival
            If strAutoSaveTime <> String.Empty Then AutoSaveTime = BKMath.Str2Int(strAutoSaveTime)
            ' The value is stored before AutoSave restarts the worker, so the next startup reads
            ' the same interval through ReloadAutoSaveSettings.
            Ini.Sets(StringTable.Lookup(401783281), StringTable.Lookup(401771350), AutoSaveTime, String.Empty, True)
            CToast.Success(StringTable.Lookup(401769699))
            AutoSave(AutoSaveTime)
        End If
    End Sub

    Sub Button_wen_shu(Control As IRibbonControl)
        If ShuoMingShu.OpenHelpForTag(Control) = False Then
            ' Walks every cell of the current selection. A cell is changed only when the looked-up
            ' property read through CallByName is True.
            For Each cell As Object In ExcelApp.Selection
                If CallByName(cell, StringTable.Lookup(401778089), CallType.Get) Then
                    Select Case Control.Id
                        ' The ribbon control Id picks the direction. One case sets the looked-up
                        ' property to one text and rewrites the contents through Val, which keeps
                        ' only the leading number, so "12abc" becomes 12 and "abc" becomes 0. The
                        ' other case sets a different text and rewrites the contents through CStr.
                        Case StringTable.Lookup(401769904)
                            CallByName(cell, StringTable.Lookup(401769810), CallType.Let, StringTable.Lookup(401769802))
                            CallByName(cell, StringTable.Lookup(401772084), CallType.Let, Val(CallByName(cell, StringTable.Lookup(401772084), CallType.Get)))
                        Case StringTable.Lookup(401769891)
                            CallByName(cell, StringTable.Lookup(401769810), CallType.Let, StringTable.Lookup(401772489))
                            CallByName(cell, StringTable.Lookup(401772084), CallType.Let, CStr(CallByName(cell, StringTable.Lookup(401772084), CallType.Get)))
                    End Select
                End If
            Next
            CToast.Success(StringTable.Lookup(401769831))
        End If
    End Sub

    Sub Button_cardid_1(Control As IRibbonControl)
        ' Runs only when no help page was opened for the control and InvokeHostWithFlag with the
        ' looked-up key returns True.
        If ShuoMingShu.OpenHelpForTag(Control) = False AndAlso InvokeHostWithFlag(StringTable.Lookup(401769734), False) = True Then
            For Each cell As Microsoft.Office.Interop.Excel.Range In ExcelApp.Selection
                ' Empty cells keep their fill. Other cells are filled pink when IsIdCardValid
                ' rejects their text and white when it accepts it.
                If cell.Value(Missing.Value) IsNot Nothing Then

                    If IsIdCardValid(cell.Value(Missing.Value).ToString) = False Then
                        cell.Interior.Color = RGB(255, 204, 255)
                    Else
                        cell.Interior.Color = RGB(255, 255, 255)
                    End If
                End If
            Next
            CToast.Success(StringTable.Lookup(401769782))
        End If
    End Sub

    Sub Button_cardid_2(Control As IRibbonControl)
        If ShuoMingShu.OpenHelpForTag(Control) = False AndAlso InvokeHostWithFlag(StringTable.Lookup(401769734), False) = True Then
            Dim CurrentSelect As Object = ExcelApp.Selection
            If CurrentSelect Is Nothing = False Then
                ' Type 8 makes Excel's InputBox return a range the user picks on the sheet, or False
                ' when the user cancels.
                Dim SelectResultRange As Object = ExcelApp.InputBox(StringTable.Lookup(401770195), StringTable.Lookup(401770160), , , , , , 8)
                If TypeOf SelectResultRange Is Microsoft.Office.Interop.Excel.Range Then
                    Dim intAddCol As Integer = 0
                    ' Compares a nested looked-up count of the target range with the same count of
                    ' the current selection. If the target's count is above 1 but below the
                    ' selection's, a toast is shown and nothing is written. If it is above 1 and
                    ' at least as large, each row goes to the tr-th item of the target. If it is 1
                    ' or less, rows are placed below the target's first cell.
                    If CallByName(CallByName(SelectResultRange, StringTable.Lookup(401770151), CallType.Get), StringTable.Lookup(401770155), CallType.Get) > 1 Then
                        If CallByName(CallByName(SelectResultRange, StringTable.Lookup(401770151), CallType.Get), StringTable.Lookup(401770155), CallType.Get) < CallByName(CallByName(CurrentSelect, StringTable.Lookup(401770151), CallType.Get), StringTable.Lookup(401770155), CallType.Get) Then
                            ShowToast(StringTable.Lookup(401770079), StringTable.Lookup(401783296))
                            Exit Sub
                        Else
                            intAddCol = 1
                        End If
                    End If
                    ' tr is the 1-based position in the source selection. It increases after empty
                    ' cells too, so output rows stay aligned with their source rows.
                    Dim tr As Integer = 1
                    For Each tc As Microsoft.Office.Interop.Excel.Range In CurrentSelect
                        If tc.Value(Missing.Value) IsNot Nothing Then
                            Dim strCID As String = tc.Value(Missing.Value).ToString.Trim
                            Dim newValue As String
                            ' Takes characters 7 to 14 (index 6, length 8). Values of 14
                            ' characters or fewer get the looked-up fallback text instead. An old
                            ' 15-digit ID has a two-digit year of the 1900s, so 19 is put before it.
                            If strCID.Length = 15 Then strCID = strCID.Substring(0, 6) & "19" & strCID.Substring(6)
                            ' For the 15-character "123456780101001" the insert gives
                            ' "12345619780101001", and Substring(6, 8) yields "19780101". An
                            ' 18-character value is read as is.
                            If strCID.Length > 14 Then
                                newValue = strCID.Substring(6, 8)
                            Else
                                newValue = StringTable.Lookup(401782244)
                            End If

                            If intAddCol = 1 Then
                                ' Calls the looked-up method on the tr-th item of the target's
                                ' looked-up member.
                                CallByName(CallByName(SelectResultRange, StringTable.Lookup(401770151), CallType.Get, tr), StringTable.Lookup(401769996), CallType.Method)
                            Else
                                ' Otherwise, gets the target's address through looked-up members
                                ' and resolves it on the active sheet. The output cell is then
                                ' built from that cell's column name and its row plus tr minus 1.
                                ' With a target at column 3, row 5, and tr = 3, the address is the
                                ' name of column 3 followed by 7.
                                Dim newRange As Microsoft.Office.Interop.Excel.Range = CallByName(ExcelApp.ActiveSheet, StringTable.Lookup(401772057), CallType.Get, CallByName(CallByName(SelectResultRange, StringTable.Lookup(401779188), CallType.Get), StringTable.Lookup(401770035), CallType.Get, StringTable.Lookup(401770582), String.Empty))
                                CallByName(CallByName(ExcelApp.ActiveSheet, StringTable.Lookup(401772057), CallType.Get, ExcelHelpers.NumberToColumnName(newRange.Column) & (newRange.Row + tr - 1)), StringTable.Lookup(401769996), CallType.Method)
                            End If

                            ' The result is written through ExcelApp.Selection, not through the
                            ' target range object, so it lands wherever the selection is after the
                            ' call above.
                            CallByName(ExcelApp.Selection, StringTable.Lookup(401778089), CallType.Let, newValue)
                        End If
                        tr += 1
                    Next
                End If
            End If
        End If
    End Sub

    Sub Button_cardid_3(Control As IRibbonControl)
        If ShuoMingShu.OpenHelpForTag(Control) = False AndAlso InvokeHostWithFlag(StringTable.Lookup(401769734), False) = True Then
            Dim CurrentSelect As Object = ExcelApp.Selection
            If CurrentSelect Is Nothing = False Then
                ' Same prompt, size check and output placement as Button_cardid_2; only the
                ' computed text differs.
                Dim SelectResultRange As Object = ExcelApp.InputBox(StringTable.Lookup(401770195), StringTable.Lookup(401770160), , , , , , 8)
                If TypeOf SelectResultRange Is Microsoft.Office.Interop.Excel.Range Then
                    Dim intAddCol As Integer = 0
                    If CallByName(CallByName(SelectResultRange, StringTable.Lookup(401770151), CallType.Get), StringTable.Lookup(401770155), CallType.Get) > 1 Then
                        If CallByName(CallByName(SelectResultRange, StringTable.Lookup(401770151), CallType.Get), StringTable.Lookup(401770155), CallType.Get) < CallByName(CallByName(CurrentSelect, StringTable.Lookup(401770151), CallType.Get), StringTable.Lookup(401770155), CallType.Get) Then
                            ShowToast(StringTable.Lookup(401770079), StringTable.Lookup(401783296))
                            Exit Sub
                        Else
                            intAddCol = 1
                        End If
                    End If
                    Dim tr As Integer = 1
                    For Each tc As Microsoft.Office.Interop.Excel.Range In CurrentSelect
                        If tc.Value(Missing.Value) IsNot Nothing Then
                            Dim strCID As String = tc.Value(Missing.Value).ToString.Trim
                            Dim newValue As String
                            newValue = StringTable.Lookup(401782244)
                            ' The length check comes first so that strCID(16) is only read when
                            ' that index exists. For an 18-character value whose index 16 is "4",
                            ' 4 Mod 2 = 0 picks the second label.
                            If strCID.Length > 17 AndAlso Char.IsDigit(strCID(16)) Then
                                ' Decided by the parity of the 17th character (index 16): odd
                                ' picks one looked-up label and even the other. Values of 17
                                ' characters or fewer, or without a digit there, get the fallback.
                                If CInt(strCID.Substring(16, 1)) Mod 2 = 1 Then
                                    newValue = StringTable.Lookup(401770017)
                                Else
                                    newValue = StringTable.Lookup(401770024)
                                End If
                            Else
                                newValue = StringTable.Lookup(401782244)
                            End If

                            If intAddCol = 1 Then
                                CallByName(CallByName(SelectResultRange, StringTable.Lookup(401770151), CallType.Get, tr), StringTable.Lookup(401769996), CallType.Method)
                            Else
                                Dim newRange As Microsoft.Office.Interop.Excel.Range = CallByName(ExcelApp.ActiveSheet, StringTable.Lookup(401772057), CallType.Get, CallByName(CallByName(SelectResultRange, StringTable.Lookup(401779188), CallType.Get), StringTable.Lookup(401770035), CallType.Get, StringTable.Lookup(401770582), String.Empty))
                                CallByName(CallByName(ExcelApp.ActiveSheet, StringTable.Lookup(401772057), CallType.Get, ExcelHelpers.NumberToColumnName(newRange.Column) & (newRange.Row + tr - 1)), StringTable.Lookup(401769996), CallType.Method)
                            End If

                            CallByName(ExcelApp.Selection, StringTable.Lookup(401778089), CallType.Let, newValue)
                        End If
                        tr += 1
                    Next
                End If
            End If
        End If
    End Sub

    Sub Button_SpotLight(Control As IRibbonControl)
        If ShuoMingShu.OpenHelpForTag(Control) = False Then
            ' The button toggles one band: laid over the sheet, or taken away when there is one.
            If CurrentSpotLight Is Nothing Then
                CurrentSpotLight = New SpotLight
                CurrentSpotLight.StartSpotLight(False)
            Else
                ' The existing band is told to end by passing True, and the field is cleared so
                ' the next press builds a new SpotLight.
                CurrentSpotLight.StartSpotLight(True)
                CurrentSpotLight = Nothing
            End If
        End If
    End Sub

    Sub Button_GridForm(Control As IRibbonControl)
        If ShuoMingShu.OpenHelpForTag(Control) = False Then
            ' A new form is created on every press. Show is non-modal, so several grid forms can
            ' be open at once.
            Dim frm As New GridForm
            frm.Show()
        End If
    End Sub

End Class
