Imports Microsoft.Web.WebView2.WinForms

''' <summary>
''' The add-in's web-page window: it shows the add-in's one WebView (WebViewBootstrap) at an address.
''' </summary>
Public Class WebPageForm
    Inherits Form

    Friend PageView As WebView2
    Private ReadOnly url As String

    Public Sub New(url As String)
        Me.url = url
        Text = url
        Size = New Size(1000, 700)
    End Sub

    ''' <summary>Shown, the window takes the WebView, made anew if the last one was disposed, and loads its address into it.</summary>
    Protected Overrides Sub OnLoad(e As EventArgs)
        InitializeWebViewAsync()
        PageView = WebView
        PageView.Dock = DockStyle.Fill
        Controls.Add(PageView)
        SourceUrl = url
        ' A new WebView loads the address once it is ready (OnWebViewInitialized); a ready one loads it now.
        If WebView.CoreWebView2 IsNot Nothing Then LoadSource()
        MyBase.OnLoad(e)
    End Sub

    ''' <summary>Brings the window back: restored, shown and in front.</summary>
    Public Sub BringBack()
        If WindowState = FormWindowState.Minimized Then WindowState = FormWindowState.Normal
        Show()
        Activate()
    End Sub
End Class
