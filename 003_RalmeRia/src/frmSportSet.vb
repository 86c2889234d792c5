' Keeps a sport timer's start settings under
' HKEY_CURRENT_USER\Software\SportTimer\Settings\StartSetting and lets this form edit them. On
' load, LoadRegistrySettings opens the three nested keys writable and creates any missing ones
' with default values. The load handler then copies the stored strings into the radio buttons, the
' two color boxes and the track bar. ApplyButton writes the controls back into the same
' StartSetting key, and FormClosed closes all three keys. These handlers share the three key
' fields, so the load must run before Apply or closing.
Imports Microsoft.Win32

Public Class frmSportSet

    ''' <summary>
    ''' Root key; together with StudentSetting and StudentRegistry it stays open from load until the
    ''' form closes.
    ''' </summary>
    Private StudentTimer As RegistryKey
    Private StudentSetting As RegistryKey
    Private StudentRegistry As RegistryKey

    ''' <summary>
    ''' Opens or builds the key chain from the top down. The first branch that finds a missing level
    ''' creates it and every level below it, then writes the defaults (mode 3, color 255/230/153,
    ''' limit 30) as strings. When all three keys exist, stored values are left untouched.
    ''' </summary>
    Sub LoadRegistrySettings()
        ' The True flag opens the keys writable, which ApplyButton_Click needs later.
        StudentTimer = Registry.CurrentUser.OpenSubKey("Software\SportTimer", True) '存放设置的键
        StudentSetting = Registry.CurrentUser.OpenSubKey("Software\SportTimer\Settings", True)
        StudentRegistry = Registry.CurrentUser.OpenSubKey("Software\SportTimer\Settings\StartSetting", True)

        ' TypeName gives "Nothing" when OpenSubKey found no key; in that case StudentSetting and
        ' StudentRegistry are missing too.
        If TypeName(StudentTimer) = "Nothing" Then '如果不存在这个值
            StudentTimer = Registry.CurrentUser.CreateSubKey("Software\SportTimer")
            StudentSetting = StudentTimer.CreateSubKey("Settings")
            StudentRegistry = StudentSetting.CreateSubKey("StartSetting")
                StudentRegistry.SetValue("NumberMode", "3", RegistryValueKind.String)
                StudentRegistry.SetValue("BackColorR", "255", RegistryValueKind.String) '默认背景色红255
                StudentRegistry.SetValue("BackColorG", "230", RegistryValueKind.String) '默认背景色绿230
                StudentRegistry.SetValue("BackColorB", "153", RegistryValueKind.String) '默认背景色蓝153
                StudentRegistry.SetValue("Max_nJG_MaxLimit", "30", RegistryValueKind.String) '  默认30秒
                ' All keys now exist with defaults, so the later branches are skipped.
                Exit Sub
            ElseIf TypeName(StudentSetting) = "Nothing" Then '如果不存在这个值
            StudentTimer = Registry.CurrentUser.OpenSubKey("Software\SportTimer", True)
            StudentSetting = StudentTimer.CreateSubKey("Settings")
            StudentRegistry = StudentSetting.CreateSubKey("StartSetting")
                StudentRegistry.SetValue("NumberMode", "3", RegistryValueKind.String)
                StudentRegistry.SetValue("BackColorR", "255", RegistryValueKind.String) '默认背景色红255
                StudentRegistry.SetValue("BackColorG", "230", RegistryValueKind.String) '默认背景色绿230
                StudentRegistry.SetValue("BackColorB", "153", RegistryValueKind.String) '默认背景色蓝153
                StudentRegistry.SetValue("Max_nJG_MaxLimit", "30", RegistryValueKind.String) '默认30秒
            ElseIf TypeName(StudentRegistry) = "Nothing" Then '如果只是本身不存在
            ' Here the two upper keys exist and only the last level is created.
            StudentRegistry = StudentSetting.CreateSubKey("StartSetting")
                StudentRegistry.SetValue("NumberMode", "3", RegistryValueKind.String)
                StudentRegistry.SetValue("BackColorR", "255", RegistryValueKind.String)
                StudentRegistry.SetValue("BackColorG", "230", RegistryValueKind.String)
                StudentRegistry.SetValue("BackColorB", "153", RegistryValueKind.String)
                StudentRegistry.SetValue("Max_nJG_MaxLimit", "30", RegistryValueKind.String)

            End If
    End Sub


    ''' <summary>
    ''' Saves the form's state: mode 1, 2 or 3 from the checked radio button, the track bar value
    ''' and one color. If no radio button is checked, the stored mode is kept.
    ''' </summary>
    Private Sub ApplyButton_Click(sender As Object, e As EventArgs) Handles ApplyButton.Click

        If SecondaryOnlyRadio.Checked Then
            StudentRegistry.SetValue("NumberMode", "1", RegistryValueKind.String)
        ElseIf PrimaryOnlyRadio.Checked Then
            StudentRegistry.SetValue("NumberMode", "2", RegistryValueKind.String)
        ElseIf ShowBothRadio.Checked Then
            StudentRegistry.SetValue("NumberMode", "3", RegistryValueKind.String)
        End If
        StudentRegistry.SetValue("Max_nJG_MaxLimit", CStr(LevelTrackBar.Value * 1 * 1), RegistryValueKind.String)
        ' Only SecondaryBox is read because the load and click handlers always give both color
        ' boxes the same color.
        StudentRegistry.SetValue("BackColorR", CStr(SecondaryBox.BackColor.R), RegistryValueKind.String)
        StudentRegistry.SetValue("BackColorG", CStr(SecondaryBox.BackColor.G), RegistryValueKind.String)
        StudentRegistry.SetValue("BackColorB", CStr(SecondaryBox.BackColor.B), RegistryValueKind.String)
    End Sub


    ''' <summary>
    ''' Whichever box is clicked, the chosen color goes to both boxes, keeping the single saved
    ''' color consistent; any dialog result other than OK changes nothing.
    ''' </summary>
    Private Sub SecondaryBox_Click(sender As Object, e As EventArgs) Handles SecondaryBox.Click
        Using setdig As New ColorDialog
            If setdig.ShowDialog = Windows.Forms.DialogResult.OK Then
                PrimaryBox.BackColor = setdig.Color
                SecondaryBox.BackColor = setdig.Color
            End If
        End Using
    End Sub

    Private Sub PrimaryBox_Click(sender As Object, e As EventArgs) Handles PrimaryBox.Click
        Using setdig As New ColorDialog
            If setdig.ShowDialog = Windows.Forms.DialogResult.OK Then
                PrimaryBox.BackColor = setdig.Color
                SecondaryBox.BackColor = setdig.Color
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Each radio handler acts only when its button becomes checked and ignores the event raised
    ''' when a button is unchecked. Mode 1 shows only SecondaryBox.
    ''' </summary>
    Private Sub SecondaryOnlyRadio_CheckedChanged(sender As Object, e As EventArgs) Handles SecondaryOnlyRadio.CheckedChanged
        If SecondaryOnlyRadio.Checked Then
            SecondaryBox.Visible = True
            PrimaryBox.Visible = False
        End If
    End Sub

    Private Sub PrimaryOnlyRadio_CheckedChanged(sender As Object, e As EventArgs) Handles PrimaryOnlyRadio.CheckedChanged
        If PrimaryOnlyRadio.Checked Then
            SecondaryBox.Visible = False
            PrimaryBox.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Mode 3 shows both boxes.
    ''' </summary>
    Private Sub ShowBothRadio_CheckedChanged(sender As Object, e As EventArgs) Handles ShowBothRadio.CheckedChanged
        If ShowBothRadio.Checked Then
            SecondaryBox.Visible = True
            PrimaryBox.Visible = True
        End If
    End Sub

    Private Sub CloseButton_Click(sender As Object, e As EventArgs) Handles CloseButton.Click
        Close()
    End Sub

    Private Sub frmSportSet_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Must run first so StudentRegistry is open and holds at least the defaults before the
        ' reads below.
        Call LoadRegistrySettings()

        Dim R1 As Byte
        ' Multiplying by 1 turns the stored string into a number, which is then narrowed to Byte,
        ' so each stored channel must lie between 0 and 255; the defaults give 255, 230 and 153.
        R1 = StudentRegistry.GetValue("BackColorR") * 1
        Dim G1 As Byte
        G1 = StudentRegistry.GetValue("BackColorG") * 1
        Dim B1 As Byte
        B1 = StudentRegistry.GetValue("BackColorB") * 1
        Dim LLL1 As Byte
        ' The limit also passes through a Byte, so it must fit 0 to 255 and also the track bar's
        ' range when assigned below.
        LLL1 = StudentRegistry.GetValue("Max_nJG_MaxLimit") * 1

        ' Checking a radio button fires its CheckedChanged handler, which sets the boxes'
        ' visibility; a mode other than 1, 2 or 3 leaves the radio buttons unchanged.
        If StudentRegistry.GetValue("NumberMode") * 1 = 1 Then
            SecondaryOnlyRadio.Checked = True
        ElseIf StudentRegistry.GetValue("NumberMode") * 1 = 2 Then
            PrimaryOnlyRadio.Checked = True
        ElseIf StudentRegistry.GetValue("NumberMode") * 1 = 3 Then
            ShowBothRadio.Checked = True
        End If
        ' Built from the stored channels with full opacity (three-argument FromArgb), then shared
        ' by both boxes.
        SecondaryBox.BackColor = System.Drawing.Color.FromArgb(R1, G1, B1)
        PrimaryBox.BackColor = SecondaryBox.BackColor
        SecondaryBox.BackColor = PrimaryBox.BackColor
        LevelTrackBar.Value = LLL1
    End Sub

    Private Sub frmSportSet_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' The keys that the load opened or created are closed with the form.
        StudentRegistry.Close()
        StudentSetting.Close()
        StudentTimer.Close()
    End Sub

    Private Sub LevelTrackBar_Scroll(sender As Object, e As EventArgs) Handles LevelTrackBar.Scroll
        ' The tooltip is refreshed on both scrolling and mouse movement so it shows the current
        ' value.
        ToolTip.SetToolTip(LevelTrackBar, LevelTrackBar.Value)
    End Sub

    Private Sub LevelTrackBar_MouseMove(sender As Object, e As MouseEventArgs) Handles LevelTrackBar.MouseMove
        ToolTip.SetToolTip(LevelTrackBar, LevelTrackBar.Value)
    End Sub
End Class
