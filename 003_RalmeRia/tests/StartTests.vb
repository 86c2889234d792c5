Imports System.Reflection
Imports System.Xml.Linq

' The add-in started in the example host as Office starts it.
Public Class StartTests
    <Fact>
    Public Sub TheAddInConnectsShowsItsRibbonAndDisconnects()
        ' addIn is declared outside the Using block so that the same object can be asked for its
        ' ribbon again after the host run has been disposed.
        Dim addIn As Object
        Using run As New HostRun()
            addIn = run.Host.AddIn
            Dim ui = XDocument.Parse(run.Run(Function() CStr(addIn.GetCustomUI("Microsoft.Excel.Workbook"))))
            ' Every attribute whose local name starts with "on" or "get" (onAction, getLabel and
            ' the like) is treated as a callback name, and Distinct checks each name only once
            ' however many controls share it.
            Dim callbacks = ui.Descendants().Attributes().Where(Function(a) a.Name.LocalName.StartsWith("on") OrElse a.Name.LocalName.StartsWith("get")).Select(Function(a) a.Value).Distinct()
            ' A callback counts as missing when the add-in's type has no public instance method of
            ' that name, compared without regard to case.
            Dim missing = callbacks.Where(Function(name) addIn.GetType().GetMethod(name, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase) Is Nothing)
            Assert.Empty(missing)
            Assert.Equal("xingming", run.Run(Function() run.Host.Controls.OfType(Of FlowLayoutPanel)().First().Controls(0).Text))
        End Using
        ' Disconnected, the add-in has no Excel to build its ribbon for.
        Assert.Null(addIn.GetCustomUI("Microsoft.Excel.Workbook"))
    End Sub

    <Fact>
    Public Sub ARandomDataButtonFillsTheSelectedCells()
        Using run As New HostRun()
            run.Click("shenfenzheng", "B2:B4")
            ' Enumerable.Range(2, 3) yields rows 2, 3 and 4, the same cells as the clicked range
            ' B2:B4.
            Dim ids = run.Run(Function() Enumerable.Range(2, 3).Select(Function(r) CStr(run.Host.App.ActiveSheet.Range("B" & r).Value)).ToList())
            Assert.All(ids, Sub(id) Assert.True(run.Host.AddIn.IsIdCardValid(id), id))
            ' Three distinct values show that each cell received its own number rather than one
            ' value copied down the range.
            Assert.Equal(3, ids.Distinct().Count())
        End Using
    End Sub
End Class
