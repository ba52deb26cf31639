''' <summary>The demo's own Form1, shown and driven through its buttons, on a free port.</summary>
Public Class DemoTests
    Implements IDisposable

    Private ReadOnly form As Form1

    Public Sub New()
        form = New Form1()
        ' The server gets the listener's port for the UDP case, where it binds the port itself;
        ' the client connects to the same port.
        form.wskListen.LocalPort = FreePort()
        form.wskServer.LocalPort = form.wskListen.LocalPort
        form.wskClient.RemotePort = form.wskListen.LocalPort
        form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.wskClient.Close()
        form.wskServer.Close()
        form.wskListen.Close()
        form.Close()
    End Sub

    ''' <summary>
    ''' Starts the listener, connects the client, and waits until the accepted connection shows
    ''' Connected on both the server and client labels. The listener logs the request from loopback.
    ''' </summary>
    Private Sub ListenAndConnect()
        form.cmdListenerListen.PerformClick()
        WaitFor(Function() form.lblLSState.Text = "Listener State: Listening")
        Assert.False(form.cmdListenerListen.Enabled)
        form.cmdClientConnect.PerformClick()
        WaitFor(Function() form.lblServerState.Text = "Server State: Connected" AndAlso form.lblClientState.Text = "Client State: Connected")
        Assert.Contains("Listener: Connection request (127.0.0.1)", form.txtServerLog.Text)
    End Sub

    <Fact>
    Public Sub StringsTravelBothWays()
        UseFormsContext()
        ListenAndConnect()

        ' The exact log line ending in vbCrLf shows that the spaces around the text are trimmed
        ' before sending.
        form.txtClientSend.Text = "  hello server "
        form.cmdClientSend.PerformClick()
        WaitFor(Function() form.txtServerLog.Text.Contains("Server Received: hello server" & vbCrLf))
        form.txtServerSend.Text = "hello client"
        form.cmdServerSend.PerformClick()
        WaitFor(Function() form.txtClientLog.Text.Contains("Client Received: hello client"))

        ' Blank input sends nothing and stays in the box.
        form.txtClientSend.Text = "   "
        form.cmdClientSend.PerformClick()
        Assert.Equal("   ", form.txtClientSend.Text)

        ' Closing the listener re-enables Listen; the accepted connection belongs to the separate
        ' server socket.
        form.cmdListenerClose.PerformClick()
        WaitFor(Function() form.lblLSState.Text = "Listener State: Closed" AndAlso form.cmdListenerListen.Enabled)
    End Sub

    <Fact>
    Public Sub ServerCloseEndsTheClient()
        UseFormsContext()
        ListenAndConnect()

        ' Closing the server end makes the client's receive read end of stream and shut, which
        ' re-enables Connect and disables the server's Send.
        form.cmdServerClose.PerformClick()
        WaitFor(Function() form.lblClientState.Text = "Client State: Closed" AndAlso form.cmdClientConnect.Enabled)
        Assert.False(form.cmdServerSend.Enabled)
    End Sub

    <Fact>
    Public Sub ConnectWithNothingListeningIsLoggedAndCloses()
        UseFormsContext()
        ' Nothing listens yet, so the connect fails. The failure is logged with its operation and
        ' error code on the client's log only.
        form.cmdClientConnect.PerformClick()

        WaitFor(Function() form.lblClientState.Text = "Client State: Closed")
        Assert.Contains("wskClient - Connect(10061): ", form.txtClientLog.Text)
        Assert.True(form.cmdClientConnect.Enabled)
        Assert.DoesNotContain("Connect(", form.txtServerLog.Text)
    End Sub

    <Fact>
    Public Sub UdpServerReceivesDatagramsItself()
        UseFormsContext()
        ' In UDP mode, Listen starts the server socket on the port instead of the listener, as the
        ' Server State label and the still-closed listener show.
        form.wskListen.Protocol = WinsockProtocol.UDP
        form.cmdListenerListen.PerformClick()
        WaitFor(Function() form.lblServerState.Text = "Server State: Listening")

        Using sender As New UdpClient()
            ' This is a plain datagram with no length prefix. The UDP receive turns each datagram
            ' into one string item and reports its 4 bytes.
            sender.Send(Text.Encoding.UTF8.GetBytes("ping"), 4, "127.0.0.1", form.wskServer.LocalPort)
        End Using
        WaitFor(Function() form.txtServerLog.Text.Contains("Server Received: ping"))
        Assert.Contains("Server: Data Arrival (127.0.0.1: 4 bytes)", form.txtServerLog.Text)
        Assert.Equal("Listener State: Closed", form.lblLSState.Text)
    End Sub

End Class
