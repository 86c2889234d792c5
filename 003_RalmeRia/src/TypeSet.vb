' Loads text style settings from the ini store into the shared Types cache, reading again only
' when the cache is empty or MastGet is true. The stored text is cleaned and its last character
' dropped, then it is split into records; each record, also trimmed by one character, is split
' into ten fields that fill one Type1.
Imports System.IO.Path
Imports JalneVel

Public Class TypeSet
    Public Structure Type1
        Public Name As String
        Public Reg As String
        Public NameEast As String
        Public NameOther As String
        Public Size As Integer
        Public LineHeight As Double
        Public Bold As Boolean
        Public Italic As Boolean
        Public Align As Integer
        Public Indent As Integer
    End Structure

    Public Shared Types() As Type1

    ''' <summary>
    ''' 获取款式设置项
    ''' </summary>
    Public Shared Function GetTypes(Optional MastGet = False)
        Try
            If Types Is Nothing Or MastGet Then
                Dim stmp = Ini.Gets(StringTable.Lookup(401799897), StringTable.Lookup(401792880), StringTable.Lookup(401750215), String.Empty, String.Empty).Replace(StringTable.Lookup(401750437), String.Empty) '读取文本
                ' An empty string makes Remove throw, which lands in the Catch and returns
                ' Nothing.
                Dim ss() = Split(stmp.Remove(stmp.Length - 1, 1), StringTable.Lookup(401791612))

                ' ReDim gives ss.Length + 1 slots, so with three records the loop fills indices 0
                ' to 2 and index 3 stays a default Type1.
                ReDim Types(ss.Length)
                If ss.Length < 1 Then ShowToast(StringTable.Lookup(401750360), StringTable.Lookup(401783296)) : Return {}


                For i = 0 To ss.Length - 1
                    Dim s() = Split(ss(i).Remove(ss(i).Length - 1, 1), StringTable.Lookup(401791605))
                    Dim sett As Type1
                    sett.Name = s(0)
                    sett.Reg = s(1)
                    sett.NameEast = s(2)
                    sett.NameOther = s(3)
                    ' Size, LineHeight, Bold, Italic and Indent are converted from text
                    ' implicitly; a field that does not convert throws into the Catch.
                    sett.Size = s(4)
                    sett.LineHeight = s(5)
                    sett.Bold = s(6)
                    sett.Italic = s(7)
                    ' Three known alignment strings map to 2, 1 and 3; any other value becomes 0.
                    If s(8) = StringTable.Lookup(401791143) Then
                        sett.Align = 2
                    ElseIf s(8) = StringTable.Lookup(401791154) Then
                        sett.Align = 1
                    ElseIf s(8) = StringTable.Lookup(401791144) Then
                        sett.Align = 3
                    Else
                        sett.Align = 0
                    End If
                    sett.Indent = s(9)
                    Types(i) = sett
                Next
            End If
            Return Types
        Catch ex As Exception
            ' A failure returns Nothing, not an empty array, and drops the half-filled cache so
            ' that the next call reads the settings again.
            Types = Nothing
            Log.Err(ex, True)
        End Try
        Return Nothing
    End Function

End Class
