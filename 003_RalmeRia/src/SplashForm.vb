' Shows a borderless splash window at the mouse pointer without taking focus. Its label uses a
' 16-point font loaded from the embedded resource named font.
Imports System.Drawing.Text
Imports System.Runtime.InteropServices
Imports JalneVel

Friend NotInheritable Class SplashForm

    Private Sub SplashForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.FormBorderStyle = FormBorderStyle.None
        Me.StartPosition = FormStartPosition.Manual
        Me.Location = Cursor.Position   '窗体跟随鼠标位置

        '读入字体  
        Dim dataBuffer As Byte() = DirectCast(ImageResources.ResourceManager.GetObject("font"), Byte())
        Dim fontCollection As PrivateFontCollection = New PrivateFontCollection()

        ' The resource bytes are copied into unmanaged memory because AddMemoryFont takes a
        ' pointer and a length.
        Dim fontMemPtr As IntPtr = Marshal.AllocCoTaskMem(dataBuffer.Length)
        Marshal.Copy(dataBuffer, 0, fontMemPtr, dataBuffer.Length)
        fontCollection.AddMemoryFont(fontMemPtr, dataBuffer.Length)
        Marshal.FreeCoTaskMem(fontMemPtr)
        Dim frontFont As Font = New Font(fontCollection.Families(0), 16)

        '设置字体效果
        Me.MessageLabel.Font = frontFont
        Me.MessageLabel.Text = "α"
    End Sub

    ''' <summary>
    ''' Returning True lets the form appear without taking focus from the active window.
    ''' </summary>
    Protected Overrides ReadOnly Property ShowWithoutActivation() As Boolean
        '控制窗体呼出时不会激活
        Get
            Return True
        End Get
    End Property
End Class
