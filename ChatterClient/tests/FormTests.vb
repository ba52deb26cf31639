''' <summary>The client's own Form1, shown and driven through its controls, against a socket of the component.</summary>
Public Class FormTests
    Implements IDisposable

    Private ReadOnly form As Form1
    Private ReadOnly listener As New Winsock
    Private ReadOnly server As New Winsock
    Private ReadOnly received As New BlockingCollection(Of Object)

    Public Sub New()
        form = New Form1()
        ' The form's port box sets the listener's port, so Connect reaches this listener.
        form.nudPort.Value = FreePort()
        form.Show()
        listener.LocalPort = CInt(form.nudPort.Value)
        ' Each accepted connection is handed to server, whose DataArrival queues every item for
        ' TryTake on the test thread.
        AddHandler listener.ConnectionRequest, Sub(s, e) server.Accept(e.Client)
        AddHandler server.DataArrival, Sub(s, e) received.Add(server.Get())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.wskClient.Close()
        server.Close()
        listener.Close()
        form.Close()
    End Sub

    <Fact>
    Public Sub ConnectsSendsAndShowsWhatTheServerSends()
        ' Set inside the test so sockets started afterwards post their events to this thread,
        ' where WaitFor pumps them.
        UseFormsContext()
        Dim line As Object = Nothing
        listener.Listen()
        form.cmdConnect.PerformClick()
        WaitFor(Function() form.lblStatus.Text = "Status: Connected" AndAlso server.State = WinsockStates.Connected)
        Assert.Equal("Close", form.cmdConnect.Text)
        Assert.False(form.txtServer.Enabled)

        ' The blank line sends nothing, and the box is cleared after the real line, so the only
        ' item the server gets is the trimmed "hello all".
        form.txtSend.Text = "   "
        form.cmdSend.PerformClick()
        form.txtSend.Text = " hello all "
        form.cmdSend.PerformClick()
        Assert.Equal("", form.txtSend.Text)
        WaitFor(Function() received.TryTake(line))
        Assert.Equal("hello all", line)

        ' A /users line fills the user list without reaching the log, a plain line is logged, and
        ' neither is answered back to the server.
        server.Send("/users Guest Guest1")
        server.Send("Guest: hi")
        WaitFor(Function() form.txtLog.Text.Contains("Guest: hi"))
        Assert.Equal({"Guest", "Guest1"}, form.lstUsers.Items.Cast(Of String)())
        Assert.DoesNotContain("/users", form.txtLog.Text)
        Assert.Equal(0, received.Count)

        ' The same button, now labelled Close, ends the connection and empties the user list.
        form.cmdConnect.PerformClick()
        WaitFor(Function() form.lblStatus.Text = "Status: Closed" AndAlso form.cmdConnect.Text = "Connect")
        Assert.Equal(0, form.lstUsers.Items.Count)
    End Sub

    <Fact>
    Public Sub RefusedConnectShowsTheErrorDialog()
        UseFormsContext()
        Dim shown As frmError = Nothing
        ' The error dialog runs its own modal loop, so this timer, ticking inside it, finds the
        ' dialog, keeps it and closes it.
        Dim closer As New Windows.Forms.Timer()
        closer.Interval = 50
        AddHandler closer.Tick, Sub()
                                    shown = Application.OpenForms.OfType(Of frmError)().FirstOrDefault()
                                    If shown IsNot Nothing Then closer.Stop() : shown.Close()
                                End Sub
        closer.Start()

        ' Nothing listens here, so the connect is refused.
        form.cmdConnect.PerformClick()
        WaitFor(Function() shown IsNot Nothing AndAlso form.lblStatus.Text = "Status: Closed")
        Assert.Equal("Chatter Client", shown.Text)
        Assert.Equal("Connection refused", shown.lblMessage.Text)
        Assert.StartsWith("Connect" & vbCrLf, shown.txtDetails.Text)
        Assert.True(form.cmdConnect.Enabled)
    End Sub

End Class
