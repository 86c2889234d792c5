''' <summary>
''' Names of the ribbon icons' colour settings and icon categories.
''' </summary>
Friend NotInheritable Class UserMove
    Public Const SECTIONICONFONT As String = "IconFont"
    Public Const COLORSKIN As String = "Skin"
    Public Const COLORINPUT As String = "Input"
    Public Const COLORKEY As String = "Key"
    ''' <summary>"R,G,B" of an icon colour that was never set.</summary>
    Public Const COLORDEFAULT As String = "64,64,64"
    Public Const COLORCSV As String = ","
    Public Const SVGFileRandInput As String = "RandInput"
    Public Const SVGFileMIMI As String = "MIMI"
    Public Const SVGFileShortcut As String = "Shortcut"
End Class
