''' <summary>
''' The layout presets for users whose licence names no unit of their own: the same presets that
''' Auto2Real applies.
''' </summary>
Friend NotInheritable Class OldAuto
    ''' <summary>Applies layout preset n.</summary>
    Friend Shared Sub Start(n As Integer)
        Auto2Real.Main(n)
    End Sub
End Class
