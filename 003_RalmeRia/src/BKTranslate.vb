Imports System.Net
Imports System.Security.Cryptography
Imports System.Text
Imports Newtonsoft.Json.Linq

''' <summary>
''' Client of the translation service (setting API_SERVER/TRANSLATE) with the user's app id and key.
''' </summary>
Public Class BKTranslate
    Private ReadOnly appId As String
    Private ReadOnly key As String

    Public Sub New(appId As String, key As String)
        Me.appId = appId
        Me.key = key
    End Sub

    ''' <summary>
    ''' The text translated from one language to another, each named as the translation window hands it
    ''' (中文, 英文, …). The request is signed with the MD5 of app id, text, salt and key.
    ''' </summary>
    Public Function Translate(text As String, from As String, [to] As String) As String
        Dim salt = DateTime.Now.Ticks.ToString()
        Dim sign As String
        Using md5 = System.Security.Cryptography.MD5.Create()
            sign = String.Concat(md5.ComputeHash(Encoding.UTF8.GetBytes(appId & text & salt & key)).Select(Function(b) b.ToString("x2")))
        End Using
        Dim address = Ini.Gets("API_SERVER", "TRANSLATE", "https://api.example/translate", String.Empty, String.Empty) &
            $"?q={WebUtility.UrlEncode(text)}&from={from}&to={[to]}&appid={WebUtility.UrlEncode(appId)}&salt={salt}&sign={sign}"
        Using client As New WebClient With {.Encoding = Encoding.UTF8}
            Dim answer = JObject.Parse(client.DownloadString(address))
            Return String.Concat(answer("trans_result").Select(Function(part) CStr(part("dst"))))
        End Using
    End Function
End Class
