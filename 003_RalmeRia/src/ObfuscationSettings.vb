''' <summary>
''' Declares an empty public class that has no members at all.
''' </summary>
Public Class ObfuscationSettings
End Class
