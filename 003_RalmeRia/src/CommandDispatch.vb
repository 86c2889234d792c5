''' <summary>
''' Stand-in for the project's dispatcher of hidden calls, whose tokens are not decoded in this source:
''' a token is taken as the name of the target's method as it stands, so a hidden call finds no method
''' and fails.
''' </summary>
Friend NotInheritable Class CommandDispatch
    Public Shared Function GetInvoker() As CommandDispatch
        Return New CommandDispatch()
    End Function

    ''' <summary>The add-in, as Office knows it.</summary>
    Public Shared Function GetTarget() As Object
        Return If(Module1.ComAddIn Is Nothing, Nothing, Module1.ComAddIn.Object)
    End Function

    Public Function Invoke(target As Object, token As String, args As Object()) As Object
        Return CallByName(target, token, CallType.Method, If(args, New Object() {}))
    End Function
End Class
