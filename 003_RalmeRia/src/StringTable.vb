''' <summary>
''' Stand-in for the project's table of hidden strings, whose texts are not in this source: Lookup gives
''' the key back as text, so equal keys stay equal. It never throws, as field initialisers and designers
''' call it.
''' </summary>
Friend NotInheritable Class StringTable
    Public Shared Function Lookup(key As Integer) As String
        Return key.ToString()
    End Function
End Class
