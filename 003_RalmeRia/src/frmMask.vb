' Draws a colored overlay on a transparent form to highlight an area on screen. MaxRec and CalcRec
' are set first. UpdateRange then paints in local coordinates, found by subtracting MaxRec's left
' and top from CalcRec.
Imports System.Drawing.Drawing2D

Public Class frmMask
    Dim rect1 As Rectangle
    Dim rect2 As Rectangle

    Public Sub New()
        InitializeComponent()
        SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.SupportsTransparentBackColor, True)
        ' Pixels painted in BackColor become see-through, so anything cleared shows the windows
        ' beneath.
        TransparencyKey = BackColor
    End Sub
    Public Property MaxRec As Rectangle
        Get
            Return rect1
        End Get
        Set(value As Rectangle)
            rect1 = value
        End Set
    End Property

    Public Property CalcRec As Rectangle
        Get
            Return rect2
        End Get
        Set(value As Rectangle)
            rect2 = value
        End Set
    End Property


    Public Sub UpdateRange(col As Color, fillType As SpotLight.SpotLightType)
        ' Skips drawing while MaxRec is still the default empty Rectangle.
        If MaxRec = Nothing Then Exit Sub
        Dim grap = Me.CreateGraphics
        Dim brush As New SolidBrush(col)
        grap.Clear(Me.BackColor)
        ' Re-syncs the key in case BackColor changed after construction.
        Me.TransparencyKey = Me.BackColor
        If fillType = SpotLight.SpotLightType.FillRow Then
            ' With MaxRec (100,50,800,600) and CalcRec (300,200,100,40), the row band is
            ' (0,150,1200,40).
            grap.FillRectangle(brush, New Rectangle(0, CalcRec.Top - MaxRec.Top, MaxRec.Width + CalcRec.Right, CalcRec.Height))
        ElseIf fillType = SpotLight.SpotLightType.FillColumn Then
            grap.FillRectangle(brush, New Rectangle(CalcRec.Left - MaxRec.Left, - MaxRec.Top, CalcRec.Width, MaxRec.Height + CalcRec.Bottom))
        Else
            ' Paints bands above, right, below and left of CalcRec, leaving CalcRec and the corner
            ' areas clear. With the example values, CalcRec maps to (200,150,100,40).
            grap.FillRectangle(brush, New Rectangle(CalcRec.Left - MaxRec.Left, - MaxRec.Top, CalcRec.Width, CalcRec.Top))
            grap.FillRectangle(brush, New Rectangle(CalcRec.Right - MaxRec.Left, CalcRec.Top - MaxRec.Top, MaxRec.Right - CalcRec.Left, CalcRec.Height))
            grap.FillRectangle(brush, New Rectangle(CalcRec.Left - MaxRec.Left, CalcRec.Bottom - MaxRec.Top, CalcRec.Width, MaxRec.Bottom - CalcRec.Bottom))
            grap.FillRectangle(brush, New Rectangle(0, CalcRec.Top - MaxRec.Top, CalcRec.Left - MaxRec.Left, CalcRec.Height))

        End If
        ' The brush and graphics are created on each call, so both are released here.
        brush.Dispose()
        grap.Dispose()
    End Sub

    Private Sub frmMask_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    End Sub
End Class
