Imports Microsoft.Web.WebView2.WinForms

''' <summary>
''' The add-in's web-page window: one WebView2 showing an address.
''' </summary>
Public Class gw
    Inherits Form

    Friend __n50cf278c456243fb4bc5a13a As WebView2

    Public Sub New(url As String)
        __n50cf278c456243fb4bc5a13a = New WebView2 With {.Dock = DockStyle.Fill}
        Controls.Add(__n50cf278c456243fb4bc5a13a)
        Text = url
        Size = New Size(1000, 700)
        __n50cf278c456243fb4bc5a13a.Source = New Uri(url)
    End Sub

    ''' <summary>Brings the window back: restored, shown and in front.</summary>
    Public Sub bwc()
        If WindowState = FormWindowState.Minimized Then WindowState = FormWindowState.Normal
        Show()
        Activate()
    End Sub
End Class
