Imports System.Text.RegularExpressions
Imports JalneVel

Friend NotInheritable Class WordTextReplacer

    ''' <summary>
    ''' For every paragraph, each pattern in RegExpKey is tried in order with the value at the same
    ''' index in RegExpValue, so RegExpValue needs at least as many entries. A matching paragraph is
    ''' written back at once, so later patterns see earlier replacements.
    ''' </summary>
    Public Shared Sub ApplyRegexReplacements(RegExpKey() As String, RegExpValue() As String) '处理数字全局替换
        Dim Mytext As String
        Dim target As Object = GetActiveWordTarget()
        ' Word's Paragraphs collection is indexed from 1.
        For x = 1 To target.Paragraphs.Count
            Dim c As Integer = 0
            Mytext = target.Paragraphs(x).Range.Text
            For Each s As String In RegExpKey
                Dim reg = New Regex(s)
                If reg.IsMatch(Mytext) Then
                    Dim rp = RegExpValue(c)
                    ' A value with this three-character prefix is split on commas: element 1, with
                    ' a string-table token removed, gives the capture group number. Element 2 is
                    ' the output template whose placeholder receives that group converted from a
                    ' number to Chinese numerals.
                    If Left(rp, 3) = StringTable.Lookup(401749904) Then
                        Dim rps As String() = rp.Split(","c)
                        Mytext = reg.Replace(Mytext, Function(mh)
                                                         Dim gr As Integer = BKMath.Str2Int(rps(1).Replace(StringTable.Lookup(401770582), String.Empty))
                                                         Dim v As String = mh.Groups(gr).Value
                                                         Dim newv As String = BKMath.NumberToChinese(BKMath.Str2Int(v))
                                                         Return rps(2).Replace(StringTable.Lookup(401749992), newv)
                                                     End Function)
                    ElseIf Left(rp, 3) = StringTable.Lookup(401749914) Then
                        Dim rps As String() = rp.Split(","c)
                        Mytext = reg.Replace(Mytext, Function(mh)
                                                         Dim gr As Integer = BKMath.Str2Int(rps(1).Replace(StringTable.Lookup(401770582), String.Empty))
                                                         Dim v As String = mh.Groups(gr).Value
                                                         Dim newv As Integer = BKMath.ChineseToNumber(v)
                                                         Return rps(2).Replace(StringTable.Lookup(401749992), CStr(newv))
                                                     End Function)
                    Else
                        ' Any other value is used as an ordinary Regex replacement string, so
                        ' group references such as $1 still work.
                        Mytext = reg.Replace(Mytext, RegExpValue(c))
                    End If
                    target.Paragraphs(x).Range.Text = Mytext
                End If
                c += 1
            Next
        Next
    End Sub

    ''' <summary>
    ''' True only for text boxes or text-effect shapes whose name or alternative text contains the
    ''' marker string; all other shape types are rejected before the text is checked.
    ''' </summary>
    Friend Shared Function IsMarkedTextShape(shape As Microsoft.Office.Interop.Word.Shape) As Boolean
        If (shape.Type = Microsoft.Office.Core.MsoShapeType.msoTextBox OrElse shape.Type = Microsoft.Office.Core.MsoShapeType.msoTextEffect) AndAlso (shape.Name.Contains(StringTable.Lookup(401749900)) OrElse shape.AlternativeText.Contains(StringTable.Lookup(401749900))) Then
            Return True
        End If
        Return False
    End Function

End Class
