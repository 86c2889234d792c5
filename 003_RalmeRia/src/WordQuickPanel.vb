''' <summary>
''' Declares an empty public class with no fields or methods.
''' </summary>
Public Class WordQuickPanel
End Class
