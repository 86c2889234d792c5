Imports System.IO
Imports System.Xml.Linq
Imports JalneVel

''' <summary>
''' The ribbon's icons: an SVG for each button, drawn in the colour that the settings give its category.
''' </summary>
Friend Module FontIcon
    ''' <summary>The icons' art is not in this source: every button gets this blank placeholder.</summary>
    Private Const PlaceholderSvg As String = "<svg xmlns=""http://www.w3.org/2000/svg"" viewBox=""0 0 32 32""><rect x=""3"" y=""3"" width=""26"" height=""26"" rx=""6"" fill=""currentColor""/></svg>"
    Private icons As Dictionary(Of String, String)

    ''' <summary>Button id → the SVG of its icon, for every button of the ribbon XML of each host.</summary>
    Public Function FontIconsSVG() As Dictionary(Of String, String)
        If icons Is Nothing Then
            icons = {ImageResources.get_xmlstr(), ImageResources.get_xmlstrWord(), ImageResources.get_xmlstrPowerPoint()}.SelectMany(Function(xml) XDocument.Parse(xml).Descendants()).Where(Function(e) e.Name.LocalName = "button").Select(Function(e) e.Attribute("id").Value).Distinct().ToDictionary(Function(id) id, Function(id) PlaceholderSvg)
        End If
        Return icons
    End Function

    ''' <summary>Draws icon key in the colour of category into the icon cache.</summary>
    Public Sub SetFontColor(key As String, category As String)
        Dim file = IconFile(key, category)
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        Dim rgb = Ini.Gets(UserMove.SECTIONICONFONT, ColorItem(category), UserMove.COLORDEFAULT).Split(","c)
        Dim svg = FontIconsSVG()(key).Replace("currentColor", $"rgb({rgb(0)},{rgb(1)},{rgb(2)})")
        Using image = Global.Svg.SvgDocument.FromSvg(Of Global.Svg.SvgDocument)(svg).Draw(32, 32)
            image.Save(file, Imaging.ImageFormat.Png)
        End Using
    End Sub

    ''' <summary>The ribbon image of button id in the colour of category, drawn first if the cache lacks it.</summary>
    Public Function getImages(id As String, category As String) As Object
        If Not FontIconsSVG().ContainsKey(id) Then Return Nothing
        Dim file = IconFile(id, category)
        If Not IO.File.Exists(file) Then SetFontColor(id, category)
        Using stream As New MemoryStream(IO.File.ReadAllBytes(file)), image = System.Drawing.Image.FromStream(stream)
            Return New Bitmap(image)
        End Using
    End Function

    ''' <summary>The cached drawing of icon key in the colour of category; categories of one colour share it.</summary>
    Private Function IconFile(key As String, category As String) As String
        Return Path.Combine(BKFile.CreateTempDir(), "icons", ColorItem(category), key & ".png")
    End Function

    ''' <summary>The colour setting of a category; the skin colour serves any other.</summary>
    Private Function ColorItem(category As String) As String
        Select Case category
            Case UserMove.SVGFileRandInput
                Return UserMove.COLORINPUT
            Case UserMove.SVGFileMIMI
                Return UserMove.COLORKEY
            Case Else
                Return UserMove.COLORSKIN
        End Select
    End Function
End Module
