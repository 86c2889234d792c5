Imports JalneVel

''' <summary>
''' The licence gate of the add-in's features.
''' </summary>
Friend NotInheritable Class Law
    ''' <summary>
    ''' True when the licence grants the feature id; otherwise the user is told, unless quiet.
    ''' </summary>
    Public Shared Function cad(id As String, quiet As Boolean) As Boolean
        Return Auth.getAccess(id, Not quiet) <> 0
    End Function
End Class
