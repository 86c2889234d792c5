' Applies four page margins to Word's active document from a JSON object read from an INI entry
' keyed by the preset id. Start forwards to Main, which parses that entry, passing "{}" as the
' Ini.Gets default, and hands the result to ApplyPageMargins.
Imports JalneVel
Imports Microsoft.Office.Interop
Friend NotInheritable Class Auto2Real

    Private Shared SettingKey As String = StringTable.Lookup(401778306)

    Friend Shared Sub ApplyPageMargins(settings As Object)
        Try
            ' Each stored number is divided by 10 before CentimetersToPoints, so "25" gives 2.5
            ' cm, about 70.9 points.
            Module1.WordApp.ActiveDocument.PageSetup.TopMargin = Module1.WordApp.CentimetersToPoints(BKMath.Str2D(settings(StringTable.Lookup(401782974))(StringTable.Lookup(401782956))) / 10)
            Module1.WordApp.ActiveDocument.PageSetup.BottomMargin = Module1.WordApp.CentimetersToPoints(BKMath.Str2D(settings(StringTable.Lookup(401782974))(StringTable.Lookup(401782870))) / 10)
            Module1.WordApp.ActiveDocument.PageSetup.LeftMargin = Module1.WordApp.CentimetersToPoints(BKMath.Str2D(settings(StringTable.Lookup(401782974))(StringTable.Lookup(401782853))) / 10)
            Module1.WordApp.ActiveDocument.PageSetup.RightMargin = Module1.WordApp.CentimetersToPoints(BKMath.Str2D(settings(StringTable.Lookup(401782974))(StringTable.Lookup(401782862))) / 10)
        Catch ex As Exception
            ' A failure on one margin is logged and skips every margin set after it.
            Log.Err(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Applies layout preset id: its settings (a JSON object under SettingKey) give the page margins.
    ''' </summary>
    Friend Shared Sub Main(id As Object)
        ApplyPageMargins(Newtonsoft.Json.Linq.JObject.Parse(Ini.Gets(SettingKey, CStr(id), "{}", String.Empty, String.Empty)))
    End Sub

    ''' <summary>Applies layout preset n of the user's unit.</summary>
    Friend Shared Sub Start(n As Integer)
        Main(n)
    End Sub

End Class
