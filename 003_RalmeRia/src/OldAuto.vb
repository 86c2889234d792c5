''' <summary>
''' The layout presets for users whose licence names no unit of their own.
''' </summary>
Friend NotInheritable Class OldAuto
    ''' <summary>Applies layout preset n of the common presets.</summary>
    Friend Shared Sub Start(n As Integer)
        Auto2Real.Main(n)
    End Sub
End Class
