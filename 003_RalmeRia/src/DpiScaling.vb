' Scales a control tree by the vertical DPI of a GDI+ drawing surface divided by 96, so a layout
' built for 96 DPI keeps its proportions. ScaleControls passes each child's size and position
' through ScaleValue and recurses only into Panel and GroupBox children. Exceptions from either
' are sent to Log.Err.
Imports JalneVel

Module DpiScaling
    '设置窗体可重设大小 AutoSize
    Public Sub ScaleControls(e As Control)
        Try
            Dim element As Control
            For Each element In e.Controls
                '为了保证界面比例，进行缩放
                element.Size = New Size(ScaleValue(element.Width), ScaleValue(element.Height))
                element.Location = New Point(ScaleValue(element.Left), ScaleValue(element.Top))
                If TypeOf (element) Is Panel OrElse TypeOf (element) Is GroupBox Then
                    ScaleControls(element)
                End If
            Next
        Catch ex As Exception
            Log.Err(ex, True)
        End Try
    End Sub

    '根据显示器缩放因素，计算具体长度
    Public Function ScaleValue(px As Integer) As Integer
        Try
            Using bm As New Bitmap(1, 1)
                Using g As Graphics = Graphics.FromImage(bm)
                    Try
                        ' At 144 DPI the factor is 1.5, so 100 becomes 150. The Double product is
                        ' converted to Integer on return.
                        Return px * (g.DpiY / 96)
                    Catch ex As Exception
                        Log.Err(ex, True)
                        Return px
                    End Try
                End Using
            End Using
        Catch ex As Exception
            Log.Err(ex, True)
        End Try
        Return 0
    End Function
End Module
