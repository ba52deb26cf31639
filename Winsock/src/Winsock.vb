''' <summary>
''' A TCP socket that listens, accepts or connects, or a UDP socket that receives datagrams. Its
''' events are raised on the SynchronizationContext that was current when it was started (Listen,
''' Connect, Accept), so form handlers run on the UI thread; with none they are raised directly.
''' </summary>
Public Class Winsock
    Inherits System.ComponentModel.Component

    Private Const ItemString As Byte = 0
    Private Const ItemFile As Byte = 1

    Private ReadOnly _lock As New Object
    Private ReadOnly _sendLock As New Object
    Private ReadOnly _items As New Queue(Of Object)
    Private _socket As Socket
    Private _state As WinsockStates = WinsockStates.Closed
    Private _context As SynchronizationContext

    Public Property BufferSize As Integer = 8192
    ''' <summary>
    ''' False: each Send or SendFile travels as one framed item, so each DataArrival and Get gives
    ''' back exactly one string or file. True: raw bytes, each read arriving as a string.
    ''' </summary>
    Public Property LegacySupport As Boolean
    Public Property LocalPort As Integer
    Public Property MaxPendingConnections As Integer = 1
    Public Property Protocol As WinsockProtocol = WinsockProtocol.TCP
    Public Property RemoteHost As String = "localhost"
    Public Property RemotePort As Integer

    Public ReadOnly Property State As WinsockStates
        Get
            Return _state
        End Get
    End Property

    Public Event StateChanged As EventHandler(Of WinsockStateChangedEventArgs)
    Public Event ConnectionRequest As EventHandler(Of WinsockConnectionRequestEventArgs)
    Public Event DataArrival As EventHandler(Of WinsockDataArrivalEventArgs)
    Public Event SendProgress As EventHandler(Of WinsockSendEventArgs)
    Public Event SendComplete As EventHandler(Of WinsockSendEventArgs)
    Public Event ErrorReceived As EventHandler(Of WinsockErrorReceivedEventArgs)
    ''' <summary>A connection ended, from either side.</summary>
    Public Event Disconnected As EventHandler

    ''' <summary>
    ''' TCP: listens on LocalPort and raises ConnectionRequest for each connection. UDP: binds
    ''' LocalPort and receives datagrams itself, each one a string item.
    ''' </summary>
    Public Sub Listen()
        Dim s As Socket

        _context = SynchronizationContext.Current
        If Protocol = WinsockProtocol.UDP Then
            s = New Socket(AddressFamily.InterNetwork, SocketType.Dgram, ProtocolType.Udp)
        Else
            s = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
        End If
        _socket = s
        Try
            s.Bind(New IPEndPoint(IPAddress.Any, LocalPort))
            If Protocol = WinsockProtocol.TCP Then s.Listen(MaxPendingConnections)
        Catch ex As Exception
            Fail("Listen", s, ex)
            Return
        End Try
        ChangeState(WinsockStates.Listening)
        If Protocol = WinsockProtocol.UDP Then
            StartThread(Sub() ReceiveDatagrams(s))
        Else
            StartThread(Sub() AcceptConnections(s))
        End If
    End Sub

    ''' <summary>Takes over a connection handed on by a listener's ConnectionRequest.</summary>
    Public Sub Accept(ByVal client As Socket)
        Close()
        _context = SynchronizationContext.Current
        _socket = client
        ChangeState(WinsockStates.Connected)
        StartThread(Sub() ReceiveStream(client))
    End Sub

    Public Sub Connect(ByVal host As String, ByVal port As Integer)
        RemoteHost = host
        RemotePort = port
        Connect()
    End Sub

    Public Sub Connect()
        Dim s As New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
        Dim host As String = RemoteHost
        Dim port As Integer = RemotePort

        _context = SynchronizationContext.Current
        _socket = s
        ChangeState(WinsockStates.Connecting)
        StartThread(Sub()
                        Try
                            s.Connect(host, port)
                        Catch ex As Exception
                            Fail("Connect", s, ex)
                            Return
                        End Try
                        ChangeState(WinsockStates.Connected)
                        ReceiveStream(s)
                    End Sub)
    End Sub

    Public Sub Close()
        Shut(_socket)
    End Sub

    Public Sub Send(ByVal text As String)
        SendBytes(Pack(ItemString, Nothing, Encoding.UTF8.GetBytes(text)))
    End Sub

    Public Sub SendFile(ByVal fileName As String)
        SendBytes(Pack(ItemFile, Path.GetFileName(fileName), File.ReadAllBytes(fileName)))
    End Sub

    ''' <summary>The oldest whole item received, a String or a WinsockFileData; Nothing when none waits.</summary>
    Public Function [Get]() As Object
        SyncLock _items
            If _items.Count = 0 Then Return Nothing
            Return _items.Dequeue()
        End SyncLock
    End Function

    ''' <summary>
    ''' A framed item is its length (Int32), then its kind, the file name for a file, and the content.
    ''' </summary>
    Private Function Pack(ByVal kind As Byte, ByVal name As String, ByVal content() As Byte) As Byte()
        If LegacySupport Then Return content

        Dim stream As New MemoryStream
        Dim writer As New BinaryWriter(stream)
        writer.Write(0)
        writer.Write(kind)
        If name IsNot Nothing Then writer.Write(name)
        writer.Write(content)
        writer.Seek(0, SeekOrigin.Begin)
        writer.Write(CInt(stream.Length - 4))
        Return stream.ToArray()
    End Function

    Private Shared Function Unpack(ByVal item() As Byte) As Object
        Dim reader As New BinaryReader(New MemoryStream(item))

        If reader.ReadByte() = ItemFile Then Return New WinsockFileData(reader.ReadString(), reader.ReadBytes(item.Length))
        Return Encoding.UTF8.GetString(item, 1, item.Length - 1)
    End Function

    ''' <summary>Sends in BufferSize pieces, raising SendProgress after each, then SendComplete.</summary>
    Private Sub SendBytes(ByVal data() As Byte)
        Dim s As Socket = _socket
        Dim sent As Integer = 0

        SyncLock _sendLock
            Try
                If s Is Nothing Then Throw New SocketException(CInt(SocketError.NotConnected))
                Do While sent < data.Length
                    sent += s.Send(data, sent, Math.Min(BufferSize, data.Length - sent), SocketFlags.None)
                    Dim progress As New WinsockSendEventArgs(sent, data.Length)
                    Raise(Sub() RaiseEvent SendProgress(Me, progress))
                Loop
                Raise(Sub() RaiseEvent SendComplete(Me, New WinsockSendEventArgs(data.Length, data.Length)))
            Catch ex As Exception
                Fail("Send", s, ex)
            End Try
        End SyncLock
    End Sub

    Private Sub AcceptConnections(ByVal s As Socket)
        Try
            Do
                Dim e As New WinsockConnectionRequestEventArgs(s.Accept())
                Raise(Sub() RaiseEvent ConnectionRequest(Me, e), True)
                If e.Cancel Then e.Client.Close()
            Loop
        Catch ex As Exception
            Fail("Accept", s, ex)
        End Try
    End Sub

    Private Sub ReceiveStream(ByVal s As Socket)
        Dim buffer(BufferSize - 1) As Byte

        Try
            Dim source As String = CType(s.RemoteEndPoint, IPEndPoint).Address.ToString()
            Dim reader As New BinaryReader(New NetworkStream(s))
            Do
                If LegacySupport Then
                    Dim count As Integer = s.Receive(buffer)
                    If count = 0 Then Throw New EndOfStreamException()
                    Arrive(Encoding.UTF8.GetString(buffer, 0, count), count, source)
                Else
                    Dim size As Integer = reader.ReadInt32()
                    Dim item() As Byte = reader.ReadBytes(size)
                    If item.Length < size Then Throw New EndOfStreamException()
                    Arrive(Unpack(item), size, source)
                End If
            Loop
        Catch ex As EndOfStreamException
            ' The other side closed the connection.
            Shut(s)
        Catch ex As Exception
            Fail("Receive", s, ex)
        End Try
    End Sub

    Private Sub ReceiveDatagrams(ByVal s As Socket)
        Dim buffer(BufferSize - 1) As Byte
        Dim source As EndPoint = New IPEndPoint(IPAddress.Any, 0)

        Try
            Do
                Dim count As Integer = s.ReceiveFrom(buffer, source)
                Arrive(Encoding.UTF8.GetString(buffer, 0, count), count, CType(source, IPEndPoint).Address.ToString())
            Loop
        Catch ex As Exception
            Fail("Receive", s, ex)
        End Try
    End Sub

    Private Sub Arrive(ByVal item As Object, ByVal size As Integer, ByVal source As String)
        SyncLock _items
            _items.Enqueue(item)
        End SyncLock
        Dim e As New WinsockDataArrivalEventArgs(source, size)
        Raise(Sub() RaiseEvent DataArrival(Me, e))
    End Sub

    ''' <summary>
    ''' Reports a failure of the socket in use and closes it. A socket that Close already ended, or
    ''' a thread that the runtime ends as the program exits, stops its work quietly.
    ''' </summary>
    Private Sub Fail(ByVal operation As String, ByVal s As Socket, ByVal ex As Exception)
        If s IsNot _socket OrElse TypeOf ex Is ThreadAbortException Then Return
        Dim e As New WinsockErrorReceivedEventArgs(operation, ex)
        Raise(Sub() RaiseEvent ErrorReceived(Me, e))
        Shut(s)
    End Sub

    ''' <summary>Closes s if it is still the socket in use: Closing, Disconnected if it was connected, Closed.</summary>
    Private Sub Shut(ByVal s As Socket)
        Dim wasConnected As Boolean

        SyncLock _lock
            If s Is Nothing OrElse s IsNot _socket Then Return
            _socket = Nothing
            wasConnected = (_state = WinsockStates.Connected)
        End SyncLock
        ChangeState(WinsockStates.Closing)
        s.Close()
        If wasConnected Then Raise(Sub() RaiseEvent Disconnected(Me, EventArgs.Empty))
        ChangeState(WinsockStates.Closed)
    End Sub

    Private Sub ChangeState(ByVal state As WinsockStates)
        _state = state
        Raise(Sub() RaiseEvent StateChanged(Me, New WinsockStateChangedEventArgs(state)))
    End Sub

    ''' <summary>
    ''' Runs handler on the context the socket was started on: posted, or with wait, sent and
    ''' waited for (ConnectionRequest reads Cancel after it).
    ''' </summary>
    Private Sub Raise(ByVal handler As Action, Optional ByVal wait As Boolean = False)
        Dim context As SynchronizationContext = _context

        If context Is Nothing OrElse context Is SynchronizationContext.Current Then
            handler()
        ElseIf wait Then
            context.Send(Sub(state) handler(), Nothing)
        Else
            context.Post(Sub(state) handler(), Nothing)
        End If
    End Sub

    Private Shared Sub StartThread(ByVal work As ThreadStart)
        Dim t As New Thread(work)
        t.IsBackground = True
        t.Start()
    End Sub

End Class
