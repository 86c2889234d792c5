''' <summary>
''' Each of the eleven steps runs SetProgressValue through Task.Run and then waits one second,
''' moving the bar from 0 to 1 in tenths.
''' </summary>
Public Class Test

    Private Sub Test_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    End Sub

    Private Async Sub GetStartButton_Click(sender As Object, e As EventArgs) Handles GetStartButton.Click
        For i = 0 To 10
            Await Task.Run(Sub()
                         NewFormFunctions.SetProgressValue(GetProgressBar, i / 10)
                     End Sub)
            Await Task.Delay(1000)
        Next
    End Sub

End Class
