Imports Microsoft.Web.WebView2.WinForms

''' <summary>
''' The add-in's web-page window: it shows the add-in's one WebView (WebViewBootstrap) at an address.
''' </summary>
Public Class gw
    Inherits Form

    Friend __n50cf278c456243fb4bc5a13a As WebView2
    Private ReadOnly url As String

    Public Sub New(url As String)
        Me.url = url
        Text = url
        Size = New Size(1000, 700)
    End Sub

    ''' <summary>Shown, the window takes the WebView, made anew if the last one was disposed, and loads its address into it.</summary>
    Protected Overrides Sub OnLoad(e As EventArgs)
        InitializeWebViewAsync()
        __n50cf278c456243fb4bc5a13a = WebView
        __n50cf278c456243fb4bc5a13a.Dock = DockStyle.Fill
        Controls.Add(__n50cf278c456243fb4bc5a13a)
        SourceUrl = url
        ' A new WebView loads the address once it is ready (OnWebViewInitialized); a ready one loads it now.
        If WebView.CoreWebView2 IsNot Nothing Then LoadSource()
        MyBase.OnLoad(e)
    End Sub

    ''' <summary>Brings the window back: restored, shown and in front.</summary>
    Public Sub bwc()
        If WindowState = FormWindowState.Minimized Then WindowState = FormWindowState.Normal
        Show()
        Activate()
    End Sub
End Class
