''' <summary>
''' Defines the protocol and state enums and the event argument classes that Winsock raises: state
''' changes, connection requests, arrivals, send progress and errors, plus the received-file object.
''' Each is built through a Friend constructor inside the component, and every property is read-only
''' except Cancel, which the listener reads back after ConnectionRequest returns.
''' </summary>
Public Enum WinsockProtocol
    TCP
    UDP
End Enum

Public Enum WinsockStates
    Closed
    Listening
    Connecting
    Connected
    Closing
End Enum

Public Class WinsockStateChangedEventArgs
    Inherits EventArgs

    ''' <summary>
    ''' This is the state just entered. A single Close raises two of these, Closing then Closed.
    ''' </summary>
    Public ReadOnly Property New_State As WinsockStates

    Friend Sub New(ByVal state As WinsockStates)
        New_State = state
    End Sub
End Class

''' <summary>
''' Raised by a listening socket for each incoming connection. Setting Cancel closes the
''' connection; otherwise Client is handed to another socket's Accept.
''' </summary>
Public Class WinsockConnectionRequestEventArgs
    Inherits EventArgs

    Public ReadOnly Property Client As Socket
    Public ReadOnly Property ClientIP As String
    Public Property Cancel As Boolean

    Friend Sub New(ByVal client As Socket)
        Me.Client = client
        ' Only the address of the accepted socket's remote endpoint is kept, without its port.
        ClientIP = CType(client.RemoteEndPoint, IPEndPoint).Address.ToString()
    End Sub
End Class

Public Class WinsockDataArrivalEventArgs
    Inherits EventArgs

    Public ReadOnly Property SourceIP As String
    ''' <summary>
    ''' For a framed TCP item this is its length prefix, which counts the kind byte and file name as
    ''' well as the content. For raw and UDP reads it is the byte count of that read.
    ''' </summary>
    Public ReadOnly Property TotalBytes As Integer

    Friend Sub New(ByVal sourceIP As String, ByVal totalBytes As Integer)
        Me.SourceIP = sourceIP
        Me.TotalBytes = totalBytes
    End Sub
End Class

Public Class WinsockSendEventArgs
    Inherits EventArgs

    ''' <summary>
    ''' BytesSent is a running total, so the last SendProgress and SendComplete both carry
    ''' BytesTotal.
    ''' </summary>
    Public ReadOnly Property BytesSent As Integer
    Public ReadOnly Property BytesTotal As Integer

    Friend Sub New(ByVal bytesSent As Integer, ByVal bytesTotal As Integer)
        Me.BytesSent = bytesSent
        Me.BytesTotal = bytesTotal
    End Sub
End Class

Public Class WinsockErrorReceivedEventArgs
    Inherits EventArgs

    ''' <summary>The socket operation that failed, such as "Connect".</summary>
    Public ReadOnly Property [Function] As String
    Public ReadOnly Property ErrorCode As Integer
    Public ReadOnly Property Message As String
    Public ReadOnly Property Details As String

    Friend Sub New(ByVal operation As String, ByVal ex As Exception)
        [Function] = operation
        ' Stays 0 for any exception that is not a SocketException.
        If TypeOf ex Is SocketException Then ErrorCode = CType(ex, SocketException).ErrorCode
        Message = ex.Message
        Details = ex.ToString()
    End Sub
End Class

''' <summary>A file received whole, as Get returns it.</summary>
Public Class WinsockFileData

    Private ReadOnly _content() As Byte

    Public ReadOnly Property FileName As String

    Friend Sub New(ByVal fileName As String, ByVal content() As Byte)
        Me.FileName = fileName
        _content = content
    End Sub

    Public Sub SaveFile(ByVal path As String, ByVal append As Boolean)
        ' With append, the content goes after an existing file's bytes; otherwise Create replaces
        ' the file.
        Using stream As New FileStream(path, If(append, FileMode.Append, FileMode.Create))
            stream.Write(_content, 0, _content.Length)
        End Using
    End Sub
End Class
