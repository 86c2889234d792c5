Imports System.Drawing
Imports JalneVel

' Green (SplashForm) as My.Application starts it, behind the licence stand-in.
Public Class GreenTests
    Implements IDisposable

    Private ReadOnly server As LicenceServer.Server

    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so every test gets its own server on
    ''' its own port and starts with Auth.Auths empty.
    ''' </summary>
    Public Sub New()
        ' A port that nothing listens on now.
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        ' Binding to port 0 lets the system choose a free port, and stopping the probe releases it
        ' so that the server can take it.
        probe.Start()
        Dim port = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
        server = New LicenceServer.Server(port)
        Ini.Sets("API_SERVER", "AUTH", $"http://127.0.0.1:{port}/", "", True)
        Auth.Auths.Clear()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Clearing again after the test keeps a grant such as the one set in the second test from
        ' reaching the next test.
        Auth.Auths.Clear()
    End Sub

    ' Runs the form's message loop on an STA thread; onTick runs every 200 ms inside it.
    Private Shared Sub RunForm(form As Form, onTick As Action)
        ' An exception on the worker thread would not fail the test, so it is kept here and thrown
        ' again on the test thread after Join.
        Dim failure As Exception = Nothing
        Dim t As New Threading.Thread(
            Sub()
                Try
                    ' A Windows Forms timer ticks through the message loop of the thread that runs
                    ' it, so onTick can touch the form and Application.OpenForms directly.
                    Dim timer As New Timer With {.Interval = 200}
                    AddHandler timer.Tick, Sub() onTick()
                    timer.Start()
                    Application.Run(form)
                    timer.Dispose()
                Catch ex As Exception
                    failure = ex
                End Try
            End Sub)
        ' Windows Forms needs a single-threaded apartment for its windows and dialogs.
        t.SetApartmentState(Threading.ApartmentState.STA)
        t.Start()
        Assert.True(t.Join(30000), "the form did not close")
        If failure IsNot Nothing Then Throw failure
    End Sub

    <Fact>
    Public Sub GreenRefusesWithoutALicence()
        Dim form As SplashForm = Nothing
        Dim dialogSeen = False
        Dim t As New Threading.Thread(Sub() form = New SplashForm())
        t.SetApartmentState(Threading.ApartmentState.STA)
        t.Start() : t.Join()
        RunForm(form, Sub()
                          For Each f As Form In Application.OpenForms
                              ' Any open form other than the splash counts as the refusal dialog.
                              ' Exit For is needed because closing a form changes OpenForms while
                              ' it is being enumerated.
                              If f IsNot form Then dialogSeen = True : f.Close() : Exit For
                          Next
                      End Sub)
        Assert.True(dialogSeen)
        Assert.True(form.IsDisposed)
        Assert.Equal(0, Auth.getAccess("", False))
    End Sub

    <Fact>
    Public Sub GreenCoversThePrimaryScreenBehindAGrant()
        ' Green is set to 40, and the assertion below expects Opacity 0.4.
        Ini.Sets(Program.ExeName, "green", 40, "", True)
        Dim form As New SplashForm()
        Auth.Auths("") = 1
        Dim seen As String = Nothing
        RunForm(form, Sub()
                          If form.Visible AndAlso seen Is Nothing Then
                              ' Only whether the size equals the primary screen goes into the
                              ' string, so the expected value does not depend on the screen's
                              ' resolution.
                              seen = $"{form.Text}|{form.Opacity}|{form.TopMost}|{form.BackColor.Name}|{form.Location}|{form.Size = Screen.PrimaryScreen.Bounds.Size}"
                              form.Close()
                          End If
                      End Sub)
        ' The expected Point is formatted the same way as form.Location, so the two strings match.
        Assert.Equal($"Green|0.4|True|Green|{New Point(0, 0)}|True", seen)
    End Sub
End Class
