' Opens a ribbon control's help page when Ctrl is held, taking the page name from its tag.
Imports Microsoft.Office.Core

Friend NotInheritable Class ShuoMingShu

    Shared ReadOnly url As String = StringTable.Lookup(401791546)

    Public Shared Function OpenHelpForTag(ByVal ribbonControl As IRibbonControl) As Boolean

        Dim xIsCtrl As Boolean = False

        If (Control.ModifierKeys And Keys.Control) = Keys.Control Then
            xIsCtrl = True
        End If

        Dim pageName As String = String.Empty

        ' Tags containing the marker hold the page name in their fourth pipe-separated field;
        ' fewer than four fields leave it empty.
        If InStr(1, ribbonControl.Tag, StringTable.Lookup(401799170)) > 0 Then
            Dim parts() As String = ribbonControl.Tag.Split("|"c)
            If parts.Length >= 4 Then
                pageName = parts(3)
            End If
        Else
            pageName = ribbonControl.Tag
        End If

        ' Returns False, opening nothing, when Ctrl is up or no page name was found.
        If xIsCtrl And pageName <> ("") Then
            Module1.OpenWebPage(url & pageName & StringTable.Lookup(401791941))
            Return True
        Else
            Return False
        End If


    End Function
End Class
