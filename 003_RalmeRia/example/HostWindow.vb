Imports System.Xml.Linq

''' <summary>
''' Does an Office host's part for the add-in: the host's document in a view that shows and edits it,
''' the add-in's ribbon as buttons, and its task panes on the right. The start argument picks the host:
''' Excel (the default), Word or PowerPoint.
''' </summary>
Public Class HostWindow
    Inherits Form

    Public ReadOnly View As DocumentView
    Public AddIn As Object
    Private ReadOnly ribbonBar As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True, .Padding = New Padding(2)}
    Private ReadOnly status As New Label With {.Dock = DockStyle.Bottom, .Height = 20}
    Private ReadOnly buttons As New List(Of KeyValuePair(Of Button, XElement))
    Private ReadOnly ribbonControls As New Dictionary(Of Button, RibbonControl)

    <STAThread>
    Public Shared Sub Main(args As String())
        Application.EnableVisualStyles()
        Application.Run(New HostWindow(If(args.FirstOrDefault(), "Excel")))
    End Sub

    Public Sub New(Optional host As String = "Excel")
        ' Each host's view is the class named after it: ExcelView, WordView, PowerPointView.
        Dim viewType = Type.GetType(host & "View")
        If viewType Is Nothing OrElse Not GetType(DocumentView).IsAssignableFrom(viewType) Then Throw New ArgumentException($"No host {host}: Excel, Word or PowerPoint.")
        View = CType(Activator.CreateInstance(viewType), DocumentView)
        Text = $"{View.Text} - example host"
        Size = New Size(1280, 760)
        View.Dock = DockStyle.Fill
        Me.Controls.Add(View)
        Me.Controls.Add(ribbonBar)
        Me.Controls.Add(status)
        ' As in Office, an error inside an add-in's window does not end the host: it is shown in the status line.
        AddHandler Application.ThreadException, Sub(sender, e) status.Text = e.Exception.Message
    End Sub

    ''' <summary>The host's application object, which the add-in is handed.</summary>
    Public ReadOnly Property App As Object
        Get
            Return View.App
        End Get
    End Property

    ''' <summary>As Office does, loads the add-in once its window is there.</summary>
    Protected Overrides Sub OnLoad(e As EventArgs)
        Connect()
        View.ShowDocument()
        MyBase.OnLoad(e)
    End Sub

    ''' <summary>Loads the add-in as Office does: creates it by its ProgId and calls its start-up in order.</summary>
    Private Sub Connect()
        Reflection.Assembly.Load("RalmeRia")
        AddIn = CreateObject(View.ProgId)
        Dim custom As Array = New Object() {}
        AddIn.OnConnection(App, 0, New Microsoft.Office.Core.COMAddIn(), custom)
        AddIn.CTPFactoryAvailable(New TaskPaneFactory(Me))
        Dim ui = XDocument.Parse(AddIn.GetCustomUI(View.RibbonId))
        For Each button In ui.Descendants().Where(Function(e) e.Name.LocalName = "button")
            Dim b As New Button With {.AutoSize = True, .TextImageRelation = TextImageRelation.ImageAboveText, .Tag = button.Attribute("id").Value}
            ribbonControls(b) = New RibbonControl(button.Attribute("id").Value, If(button.Attribute("tag")?.Value, String.Empty))
            AddHandler b.Click, AddressOf ButtonClicked
            buttons.Add(New KeyValuePair(Of Button, XElement)(b, button))
            ribbonBar.Controls.Add(b)
        Next
        CallByName(AddIn, ui.Root.Attribute("onLoad").Value, CallType.Method, New RibbonUI(Me))
        RefreshRibbon()
        AddIn.OnStartupComplete(custom)
    End Sub

    Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
        Dim custom As Array = New Object() {}
        AddIn.OnBeginShutdown(custom)
        AddIn.OnDisconnection(0, custom)
        MyBase.OnFormClosed(e)
    End Sub

    ''' <summary>Asks the add-in's getters for each button's label, image, visibility and state.</summary>
    Public Sub RefreshRibbon()
        For Each pair In buttons
            Dim control = ribbonControls(pair.Key)
            pair.Key.Text = If(CStr(Ask(pair.Value, "getLabel", control)), control.Id)
            pair.Key.Image = TryCast(Ask(pair.Value, "getImage", control), Image)
            pair.Key.Visible = If(Ask(pair.Value, "getVisible", control), True)
            pair.Key.Enabled = If(Ask(pair.Value, "getEnabled", control), True)
        Next
    End Sub

    Private Function Ask(button As XElement, getter As String, control As RibbonControl) As Object
        If button.Attribute(getter) Is Nothing Then Return Nothing
        Return CallByName(AddIn, button.Attribute(getter).Value, CallType.Method, control)
    End Function

    ''' <summary>
    ''' Calls the button's onAction with its control, then shows what it did to the document. As in
    ''' Office, an error of the callback does not stop the host: it is shown in the status line.
    ''' </summary>
    Public Sub ButtonClicked(sender As Object, e As EventArgs)
        Dim button = DirectCast(sender, Button)
        status.Text = String.Empty
        Try
            CallByName(AddIn, buttons.First(Function(p) p.Key Is button).Value.Attribute("onAction").Value, CallType.Method, ribbonControls(button))
        Catch ex As Exception
            status.Text = $"{button.Tag}: {If(ex.InnerException, ex).Message}"
        End Try
        View.ShowDocument()
    End Sub

    Public Sub AddPane(pane As Control)
        Me.Controls.Add(pane)
        pane.BringToFront()
        View.BringToFront()
    End Sub
End Class
