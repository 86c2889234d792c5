' Applies a custom window style to this form's handle once the form loads.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Public Class _Template

    Private Sub _Template_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        JalneVel.Win32.ApplyCustomWindowStyle(Me.Handle)
    End Sub
End Class
