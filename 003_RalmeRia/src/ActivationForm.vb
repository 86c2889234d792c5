' Saves the text typed into the dialog as an INI setting, then runs RibbonVisible.CheckForUpdate
' and reports the outcome in a toast. The ribbon is invalidated only on success.
Imports JalneVel

Partial Class ActivationForm

    Private Sub ConfirmButton_Click(sender As Object, e As EventArgs) Handles ConfirmButton.Click
        Ini.Sets(StringTable.Lookup(401782563), StringTable.Lookup(401786088), InputBox.Text, String.Empty, True)
        Dim result As Object = RibbonVisible.CheckForUpdate()
        If result(0) = False Then
            Dim message As String = StringTable.Lookup(401786015)
            ' If the second result element reports a positive value through a late-bound property
            ' read, its own text replaces the default failure message.
            If CallByName(result(1), StringTable.Lookup(401771160), CallType.Get) > 0 Then
                message = CStr(result(1))
            End If
            Module1.ShowToast(message, StringTable.Lookup(401783296))
            Return
        End If
        Module1.RibbonUi.Invalidate()
        Module1.ShowToast(StringTable.Lookup(401785998), StringTable.Lookup(401783296))
    End Sub

    Private Sub ActivationForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    End Sub

End Class
