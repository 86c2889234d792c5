Imports JalneVel

Friend NotInheritable Class VbaModuleWriter

    ''' <summary>
    ''' Adds a new standard module to ExcelApp's active VBA project, names it from the string table
    ''' and inserts the given code. Every call uses the same name. Any failure, such as the project
    ''' refusing programmatic access, goes to Log.Err instead of reaching the caller.
    ''' </summary>
    Public Shared Sub AddCodeModule(code As String)
        Try '添加代码
            Dim newModule As Microsoft.Vbe.Interop.VBComponent = ExcelApp.VBE.ActiveVBProject.VBComponents.Add(Microsoft.Vbe.Interop.vbext_ComponentType.vbext_ct_StdModule)
            newModule.Name = StringTable.Lookup(401785144)
            newModule.CodeModule.AddFromString(code)
        Catch ex As Exception
            Log.Err(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Adds the helper module only when no component in the active project already has its name, so
    ''' repeated calls create no duplicates. A failure is shown as a toast with the exception
    ''' message appended.
    ''' </summary>
    Public Shared Sub EnsureHelperModule() '该VBS自动化单元格编号
        Dim vba As String = StringTable.Lookup(401749603)
        Dim CellFunIsNull As Boolean = True
        Dim component As Microsoft.Vbe.Interop.VBComponent
        ' Every component is checked; a single match is enough to skip the add.
        For Each component In ExcelApp.VBE.ActiveVBProject.VBComponents
            If (component.Name = StringTable.Lookup(401749956)) Then
                CellFunIsNull = False
            End If
        Next
        If CellFunIsNull Then
            '添加代码
            Try
                Dim newModule As Microsoft.Vbe.Interop.VBComponent = ExcelApp.VBE.ActiveVBProject.VBComponents.Add(Microsoft.Vbe.Interop.vbext_ComponentType.vbext_ct_StdModule)
                newModule.Name = StringTable.Lookup(401749956)
                newModule.CodeModule.AddFromString(vba)
            Catch ex As Exception
                ShowToast(StringTable.Lookup(401750007) & ex.Message, StringTable.Lookup(401783296))
            End Try
        End If
    End Sub

End Class
