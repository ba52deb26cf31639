''' <summary>
''' Drives Winsock sockets over loopback with no SynchronizationContext, so events run on the socket
''' threads and feed BlockingCollections that the test thread takes from with a timeout. Pair builds
''' a listener, a server that accepts its requests and a client connected through them. The tests
''' check string and file round trips, that each Send arrives as one item in order, the states of a
''' refused connect, that a cancelled request ends the client, and that closing one end closes both.
''' </summary>
Public Class WinsockTests

    ''' <summary>A listener on a free port that hands each request to Server, and Client connected to it.</summary>
    Private Class Pair
        Public ReadOnly Listener As New Winsock
        Public ReadOnly Server As New Winsock
        Public ReadOnly Client As New Winsock
        Public ReadOnly ServerItems As New BlockingCollection(Of Object)
        Public ReadOnly ClientItems As New BlockingCollection(Of Object)

        Public Sub New()
            ' This must run before Listen and Connect, since each captures
            ' SynchronizationContext.Current when it starts.
            RaiseDirectly()
            Listener.LocalPort = FreePort()
            ' Accept first closes whatever the server held, so a second request would replace the
            ' first connection.
            AddHandler Listener.ConnectionRequest, Sub(s, e) Server.Accept(e.Client)
            AddHandler Server.DataArrival, Sub(s, e) ServerItems.Add(Server.Get())
            AddHandler Client.DataArrival, Sub(s, e) ClientItems.Add(Client.Get())
            Listener.Listen()
            Client.Connect("localhost", Listener.LocalPort)
            ' Each side turns Connected on its own thread (accept or connect), so this polls both
            ' states.
            WaitFor(Function() Server.State = WinsockStates.Connected AndAlso Client.State = WinsockStates.Connected)
        End Sub
    End Class

    ''' <summary>
    ''' With no context the sockets raise their events directly, in order; xunit's own context runs
    ''' what is posted to it on any thread.
    ''' </summary>
    Private Shared Sub RaiseDirectly()
        SynchronizationContext.SetSynchronizationContext(Nothing)
    End Sub

    ''' <summary>
    ''' Waits up to ten seconds. A False from TryTake fails the test with a message instead of
    ''' hanging.
    ''' </summary>
    Private Shared Function Take(ByVal items As BlockingCollection(Of Object)) As Object
        Dim item As Object = Nothing
        Assert.True(items.TryTake(item, 10000), "nothing arrived")
        Return item
    End Function

    <Fact>
    Public Sub StringAndFileRoundTrip()
        Dim p As New Pair
        ' An upper bound of 20000 gives 20001 bytes, which needs three sends at the default
        ' BufferSize of 8192.
        Dim content(20000) As Byte
        Dim sent As New List(Of Integer)
        Dim source As String = Path.Combine(Path.GetTempPath(), "winsock-sample.bin")
        Dim saved As String = Path.GetTempFileName()

        p.Client.Send("hello")
        Assert.Equal("hello", Take(p.ServerItems))

        ' Seed 1 makes the file content the same on every run.
        Call New Random(1).NextBytes(content)
        File.WriteAllBytes(source, content)
        AddHandler p.Server.SendProgress, Sub(s, e) sent.Add(e.BytesSent)
        AddHandler p.Server.SendComplete, Sub(s, e) sent.Add(-e.BytesSent)
        p.Server.SendFile(source)
        Dim received As WinsockFileData = CType(Take(p.ClientItems), WinsockFileData)
        Assert.Equal("winsock-sample.bin", received.FileName)
        received.SaveFile(saved, False)
        Assert.Equal(content, File.ReadAllBytes(saved))
        ' The framed item goes out in BufferSize pieces, each reported, then completion.
        Dim total As Integer = sent(sent.Count - 2)
        Assert.Equal({8192, 16384, total, -total}, sent)
    End Sub

    <Fact>
    Public Sub EachSendArrivesAsOneItem()
        Dim p As New Pair
        ' 50000 bytes spans several BufferSize reads, but the length prefix still makes it one
        ' item between the two short ones.
        Dim large As New String("x"c, 50000)

        p.Client.Send("one")
        p.Client.Send(large)
        p.Client.Send("three")
        Assert.Equal("one", Take(p.ServerItems))
        Assert.Equal(large, Take(p.ServerItems))
        Assert.Equal("three", Take(p.ServerItems))
    End Sub

    <Fact>
    Public Sub RefusedConnectRaisesErrorAndEndsClosed()
        Dim client As New Winsock
        Dim states As New List(Of WinsockStates)
        Dim failure As WinsockErrorReceivedEventArgs = Nothing
        AddHandler client.StateChanged, Sub(s, e) states.Add(e.New_State)
        AddHandler client.ErrorReceived, Sub(s, e) failure = e
        RaiseDirectly()

        ' FreePort has already released its port and nothing listens there, so the connect thread
        ' gets a refusal.
        client.Connect("localhost", FreePort())
        WaitFor(Function() client.State = WinsockStates.Closed AndAlso failure IsNot Nothing)
        Assert.Equal("Connect", failure.Function)
        Assert.Equal(CInt(SocketError.ConnectionRefused), failure.ErrorCode)
        ' There is no Connected state. Fail goes through Shut, which raises Closing and Closed,
        ' and Disconnected is skipped because the socket never connected.
        Assert.Equal({WinsockStates.Connecting, WinsockStates.Closing, WinsockStates.Closed}, states.ToArray())
    End Sub

    <Fact>
    Public Sub CancelledRequestClosesTheConnection()
        Dim listener As New Winsock
        Dim client As New Winsock
        Dim disconnected As Boolean
        listener.LocalPort = FreePort()
        ' Cancel makes the listener close the accepted socket and go on listening. The client's
        ' receive then reads end of stream, and since it was Connected, Shut raises Disconnected.
        AddHandler listener.ConnectionRequest, Sub(s, e) e.Cancel = True
        AddHandler client.Disconnected, Sub(s, e) disconnected = True
        RaiseDirectly()

        listener.Listen()
        client.Connect("localhost", listener.LocalPort)
        WaitFor(Function() disconnected AndAlso client.State = WinsockStates.Closed)
        Assert.Equal(WinsockStates.Listening, listener.State)
    End Sub

    <Fact>
    Public Sub CloseEndsTheConnectionOnBothSides()
        Dim p As New Pair
        Dim disconnects As Integer
        AddHandler p.Server.Disconnected, Sub(s, e) Interlocked.Increment(disconnects)
        AddHandler p.Client.Disconnected, Sub(s, e) Interlocked.Increment(disconnects)

        ' The server raises its own Disconnected on Close; the client's receive then reads end of
        ' stream and raises the second one.
        p.Server.Close()
        WaitFor(Function() disconnects = 2 AndAlso p.Client.State = WinsockStates.Closed)
        Assert.Equal(WinsockStates.Closed, p.Server.State)
    End Sub

End Class
