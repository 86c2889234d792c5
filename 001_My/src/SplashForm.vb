' Shows a borderless, topmost, click-through green overlay that covers the primary screen. The
' constructor calls ExitSoft and closes the form if IsProgramRunningByTitle reports a window
' titled Green, then loads authorization. Load closes the form when getAccess returns zero.
' Otherwise it sizes the form to the screen, sets its opacity from an ini value (the default 70
' gives 0.7), raises it to the topmost band, waits 1.5 seconds and sends F2.
Imports JalneVel

Public Class SplashForm
    ' Import necessary functions from user32.dll
    Private Declare Auto Function SetWindowPos Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal hWndInsertAfter As IntPtr, ByVal x As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As IntPtr
    Sub New()
        MyBase.New()

        Me.InitializeComponent()

        If JalneVel.Program.IsProgramRunningByTitle("Green") Then
            JalneVel.Program.ExitSoft("Green")
            Me.Close()
        End If

        JalneVel.Auth.getAuth()
    End Sub

    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            ' &H20 is WS_EX_TRANSPARENT, so mouse clicks pass through the overlay to the windows
            ' beneath it.
            cp.ExStyle = cp.ExStyle Or &H20
            Return cp
        End Get
    End Property
    Private Sub SplashForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If JalneVel.Auth.getAccess("", False) = 0 Then
            MsgBox("No access here")
            Me.Close()
            Exit Sub
        End If

        Me.Text = "Green"
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        Me.TopMost = True

        Me.Size = Windows.Forms.Screen.PrimaryScreen.Bounds.Size
        Me.StartPosition = Windows.Forms.FormStartPosition.CenterScreen

        Me.Location = New Point(0, 0)
        Me.BackColor = Color.Green

        ' Set opacity for Windows Forms applications
        Me.Opacity = Double.Parse(JalneVel.Ini.Gets(JalneVel.Program.ExeName, "green", 70, String.Empty, String.Empty)) / 100

        ' HWND_TOPMOST (-1) with SWP_NOSIZE | SWP_NOMOVE (&H3) keeps the current size and position
        ' and only changes the window's z-order.
        SetWindowPos(Me.Handle, New IntPtr(-1), 0, 0, 0, 0, &H3)
        System.Threading.Thread.Sleep(1500)
        SendKeys.SendWait("{F2}")

    End Sub
End Class
