' Collects source text from Word or PowerPoint into shared fields and offers helpers over it.
' These helpers split the text into paragraphs, test field codes against a pattern, set
' font-embedding options and check installed fonts. Several Friend methods forward to the command
' dispatcher with a fixed identifier, one of them passing text. LoadSourceText has to run before
' SplitIntoParagraphs, which reads SourceText and refills the shared ParagraphList.
Imports System.Drawing.Text
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop
Public Class WordPinyin
    Private Shared SourceText As String = String.Empty
    Private Shared ParagraphList As New List(Of String)
    Private Shared RowList As New List(Of String())
    ''' <summary>
    ''' Set only on the Word path; the PowerPoint path leaves its previous value.
    ''' </summary>
    Private Shared SourceRange As Word.Range = Nothing

    Friend Shared Sub DispatchWithText(text As String)
        ' Sends the text as a one-element argument array; the other dispatch methods pass Nothing.
        CommandDispatch.GetInvoker().Invoke(CommandDispatch.GetTarget(), "r=08F$OR2>", New Object() {text})
    End Sub

    Friend Shared Sub DispatchFirst()
        CommandDispatch.GetInvoker().Invoke(CommandDispatch.GetTarget(), "Igunr$OR21", Nothing)
    End Sub

    Friend Shared Sub DispatchSecond()
        CommandDispatch.GetInvoker().Invoke(CommandDispatch.GetTarget(), "I1?\p$OR33", Nothing)
    End Sub

    Friend Shared Sub DispatchThird()
        CommandDispatch.GetInvoker().Invoke(CommandDispatch.GetTarget(), "A.B%W$OR2H", Nothing)
    End Sub

    Friend Shared Sub DispatchFourth()
        CommandDispatch.GetInvoker().Invoke(CommandDispatch.GetTarget(), "l4+73$OR1d", Nothing)
    End Sub

    Private Shared Sub LoadSourceText()
        SourceText = String.Empty
        If WordApp IsNot Nothing Then
            Dim rg As Word.Range = WordApp.Selection.Range
            ' A collapsed selection (Start = End) falls back to the whole document's text and
            ' range.
            If rg.Start <> rg.End Then
                SourceText = rg.Text
                SourceRange = rg
            Else
                SourceText = WordApp.ActiveDocument.Range().Text
                SourceRange = WordApp.ActiveDocument.Range()
            End If
        Else
            ' With neither application present, SourceText stays empty.
            If PowerPointApp Is Nothing Then Return
            If PowerPointApp.ActiveWindow.Selection.Type = PowerPoint.PpSelectionType.ppSelectionShapes Then
                ' Only the first selected shape is read.
                Dim sp = PowerPointApp.ActiveWindow.Selection.ShapeRange.Item(1)
                If Not sp.HasTextFrame Then
                    ShowToast(StringTable.Lookup(401799832), StringTable.Lookup(401783296))
                Else
                    SourceText = sp.TextFrame.TextRange.Text
                End If
            Else
                ShowToast(StringTable.Lookup(401799789), StringTable.Lookup(401783296))
            End If
        End If
    End Sub

    Friend Shared Function SplitIntoParagraphs() As List(Of String)
        ' The returned list is this shared instance, so a later call clears what an earlier caller
        ' holds.
        ParagraphList.Clear()
        Dim part As String = String.Empty
        Dim line As Char() = {vbCr, vbCrLf}
        Dim f, l As Integer
        f = 0 : l = 0
        While l < SourceText.Length
            l = SourceText.IndexOfAny(line, f)
            If l = -1 Then
                part = SourceText.Substring(f)
                ParagraphList.Add(part)
                Exit While
            End If
            ' Each part keeps its break character. "ab\rcd" gives "ab\r" then "cd". Text ending in
            ' a break adds a final empty string, and empty text yields an empty list.
            part = SourceText.Substring(f, l - f + 1)
            ParagraphList.Add(part)
            f = l + 1
        End While
        Return ParagraphList
    End Function

    Private Shared Function IsFieldMatch(ByVal wordField As Word.Field) As Boolean
        Dim code As String = wordField.Code.Text
        ' The pattern comes from the string table and is built anew on each call.
        Dim pattern As Regex = New Regex(StringTable.Lookup(401761867))

        Return pattern.IsMatch(code)
    End Function

    Friend Shared Sub EnableFontEmbedding()
        ' Embeds TrueType fonts, only the characters used, and skips system fonts.
        WordApp.ActiveDocument.EmbedTrueTypeFonts = True
        WordApp.ActiveDocument.SaveSubsetFonts = True
        WordApp.ActiveDocument.DoNotEmbedSystemFonts = True
    End Sub

    Private Shared Function IsFontInstalled(fn As String) As Boolean
        Using g = System.Drawing.Graphics.FromHwnd(IntPtr.Zero)
            Dim InstalledFonts As New InstalledFontCollection
            ' Family names are compared case-insensitively.
            Return InstalledFonts.Families.Any(Function(p) p.Name.Equals(fn, StringComparison.OrdinalIgnoreCase))
        End Using
    End Function

End Class
