''' <summary>
''' Runs a client and a server side over Winsock_Orcas components in one window and shows their
''' activity in two log boxes. In TCP mode wskListen receives connection requests and passes each
''' accepted client to wskServer. In UDP mode wskServer listens by itself and wskListen only
''' supplies the protocol setting. The protocol of wskListen therefore decides which component the
''' listener buttons drive and how the server buttons react. Error, state, data and progress events
''' from the components update buttons, labels, progress bars and logs, and every log write goes
''' through LogServer or LogClient so that it runs on the UI thread.
''' </summary>
Public Class Form1

    ''' <summary>
    ''' Has the same signature as LogServer and LogClient, so each of them can wrap itself and run
    ''' again on the control's thread.
    ''' </summary>
    Delegate Sub dLogger(ByVal str As String)

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' One handler serves all three components and finds the sender by reference comparison.
    ''' Listener and server errors go to the server log, and everything else goes to the client log,
    ''' including a sender that matches none of them and leaves v empty.
    ''' </summary>
    Private Sub wsk_ErrorReceived(ByVal sender As Object, ByVal e As Winsock_Orcas.WinsockErrorReceivedEventArgs) Handles wskServer.ErrorReceived, wskListen.ErrorReceived, wskClient.ErrorReceived
        Dim strTemp As String
        Dim v As String = ""

        If sender Is wskListen Then v = "wskListen"
        If sender Is wskServer Then v = "wskServer"
        If sender Is wskClient Then v = "wskClient"
        ' For example, a Send error on the server logs "wskServer - Send(code): message", with
        ' e.Details on the next line.
        strTemp = v + " - " + e.Function + "(" + e.ErrorCode.ToString + "): " + e.Message + vbCrLf + e.Details

        Select Case v
            Case "wskServer", "wskListen"
                LogServer(strTemp)
            Case Else
                LogClient(strTemp)
        End Select
    End Sub

    ''' <summary>
    ''' Buttons are switched by reading each component's current State property, while the label and
    ''' the log show e.New_State.
    ''' </summary>
    Private Sub wsk_StateChanged(ByVal sender As Object, ByVal e As Winsock_Orcas.WinsockStateChangedEventArgs) Handles wskServer.StateChanged, wskListen.StateChanged, wskClient.StateChanged
        Dim strOutput As String
        Dim v As String = ""

        If sender Is wskListen Then v = "wskListen"
        If sender Is wskServer Then v = "wskServer"
        If sender Is wskClient Then v = "wskClient"

        strOutput = v + "::StateChanged - " + e.New_State.ToString()

        Select Case v
            Case "wskListen"
                ' In UDP mode the listener buttons are not changed here, because
                ' cmdListenerListen_Click then makes wskServer listen instead of wskListen.
                If wskListen.Protocol = Winsock_Orcas.WinsockProtocol.TCP Then
                    Select Case wskListen.State
                        Case Winsock_Orcas.WinsockStates.Listening
                            cmdListenerListen.Enabled = False
                            cmdListenerClose.Enabled = True
                        Case Else
                            cmdListenerListen.Enabled = True
                            cmdListenerClose.Enabled = False
                    End Select
                End If

                lblLSState.Text = String.Format("Listener State: {0}", e.New_State.ToString)
                LogServer(strOutput)

            Case "wskServer"
                ' The mode is taken from wskListen.Protocol, the same test cmdListenerListen_Click
                ' uses. In TCP mode the server can send and close whenever it is neither Closed
                ' nor Closing.
                If wskListen.Protocol = Winsock_Orcas.WinsockProtocol.TCP Then
                    Select Case wskServer.State
                        Case Winsock_Orcas.WinsockStates.Closed, Winsock_Orcas.WinsockStates.Closing
                            cmdServerClose.Enabled = False
                            cmdServerSend.Enabled = False
                            cmdServerSendFile.Enabled = False
                        Case Else
                            cmdServerClose.Enabled = True
                            cmdServerSend.Enabled = True
                            cmdServerSendFile.Enabled = True
                    End Select
                Else
                    ' In UDP mode wskServer is the one listening, so Close is enabled only while
                    ' it is Listening.
                    Select Case wskServer.State
                        Case Winsock_Orcas.WinsockStates.Listening
                            cmdServerClose.Enabled = True
                        Case Else
                            cmdServerClose.Enabled = False
                    End Select
                End If

                lblServerState.Text = String.Format("Server State: {0}", e.New_State.ToString)
                LogServer(strOutput)

            Case "wskClient"
                ' While the client is Closing, every client button is disabled. Only reaching
                ' Closed enables Connect again, and any other state means a connection is active,
                ' so sending and closing are allowed.
                If wskClient.Protocol = Winsock_Orcas.WinsockProtocol.TCP Then
                    Select Case wskClient.State
                        Case Winsock_Orcas.WinsockStates.Closed
                            cmdClientConnect.Enabled = True
                            cmdClientClose.Enabled = False
                            cmdClientSend.Enabled = False
                            cmdClientSendFile.Enabled = False
                        Case Winsock_Orcas.WinsockStates.Closing
                            cmdClientConnect.Enabled = False
                            cmdClientClose.Enabled = False
                            cmdClientSend.Enabled = False
                            cmdClientSendFile.Enabled = False
                        Case Else
                            cmdClientConnect.Enabled = False
                            cmdClientClose.Enabled = True
                            cmdClientSend.Enabled = True
                            cmdClientSendFile.Enabled = True
                    End Select
                End If

                lblClientState.Text = String.Format("Client State: {0}", e.New_State.ToString)
                LogClient(strOutput)
        End Select

    End Sub

    ''' <summary>
    ''' When called from a thread other than the one that owns the text box, the method wraps itself
    ''' in dLogger and calls Invoke. Invoke waits while the same method runs again on the UI thread,
    ''' where the Else branch does the actual append.
    ''' </summary>
    Private Sub LogServer(ByVal str As String)
        If Me.txtServerLog.InvokeRequired Then
            Dim l As New dLogger(AddressOf LogServer)
            Me.txtServerLog.Invoke(l, New Object() {str})
        Else
            txtServerLog.AppendText(str + vbCrLf)
            ' Moves the caret to the end and scrolls to it so the newest line stays in view. The
            ' appended CRLF makes TextLength at least 2, so the start index is never negative.
            txtServerLog.Select(txtServerLog.TextLength - 1, 0)
            txtServerLog.ScrollToCaret()
        End If
    End Sub

    ''' <summary>
    ''' Mirrors LogServer for the client log box, including the thread switch through Invoke.
    ''' </summary>
    Private Sub LogClient(ByVal str As String)
        If Me.txtClientLog.InvokeRequired Then
            Dim L As New dLogger(AddressOf LogClient)
            Me.txtClientLog.Invoke(L, New Object() {str})
        Else
            txtClientLog.AppendText(str + vbCrLf)
            txtClientLog.Select(txtClientLog.TextLength - 1, 0)
            txtClientLog.ScrollToCaret()
        End If
    End Sub

    ''' <summary>
    ''' For UDP, wskServer's protocol is set before Listen so that it binds and receives data
    ''' itself. For TCP, wskListen listens and hands connections to wskServer in
    ''' wskListen_ConnectionRequest.
    ''' </summary>
    Private Sub cmdListenerListen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdListenerListen.Click
        If wskListen.Protocol = Winsock_Orcas.WinsockProtocol.UDP Then
            wskServer.Protocol = Winsock_Orcas.WinsockProtocol.UDP
            wskServer.Listen()
        Else
            wskListen.Listen()
        End If
    End Sub

    ''' <summary>
    ''' Closes whichever component cmdListenerListen_Click made listen under the current protocol.
    ''' </summary>
    Private Sub cmdListenerClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdListenerClose.Click
        If wskListen.Protocol = Winsock_Orcas.WinsockProtocol.UDP Then
            wskServer.Close()
        Else
            wskListen.Close()
        End If
    End Sub

    ''' <summary>
    ''' Every request is logged first. A ClientIP equal to the literal "bad IP" is refused by
    ''' setting e.Cancel, and any other request is accepted onto wskServer.
    ''' </summary>
    Private Sub wskListen_ConnectionRequest(ByVal sender As Object, ByVal e As Winsock_Orcas.WinsockConnectionRequestEventArgs) Handles wskListen.ConnectionRequest

        LogServer("Listener: Connection request (" + e.ClientIP + ")")

        If e.ClientIP = "bad IP" Then
            LogServer("Listener: bad IP connection - cancelling")
            e.Cancel = True
        Else
            wskServer.Accept(e.Client)
        End If

    End Sub


    ''' <summary>
    ''' After the send box gets focus, pressing Enter clicks the client Send button.
    ''' </summary>
    Private Sub txtClientSend_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtClientSend.GotFocus
        AcceptButton = cmdClientSend
    End Sub

    Private Sub cmdClientConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClientConnect.Click
        LogClient("Client: Connecting (" + wskClient.RemoteHost + ")...")
        wskClient.Connect()
    End Sub

    Private Sub cmdClientClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClientClose.Click
        wskClient.Close()
    End Sub

    ''' <summary>
    ''' The text is trimmed, so whitespace-only input sends nothing. After sending, the box is
    ''' cleared and refocused so Enter can send the next line.
    ''' </summary>
    Private Sub cmdClientSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClientSend.Click

        If txtClientSend.Text.Trim() <> "" Then
            LogClient("Client: Sending string """ + txtClientSend.Text.Trim() + """")
            wskClient.Send(txtClientSend.Text.Trim())
            txtClientSend.Text = ""
            txtClientSend.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Nothing is logged or sent if the open dialog is cancelled.
    ''' </summary>
    Private Sub cmdClientSendFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClientSendFile.Click
        If dlgOpen.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            LogClient("Client: Sending file """ + dlgOpen.FileName + """")
            wskClient.SendFile(dlgOpen.FileName)
        End If
    End Sub

    ''' <summary>
    ''' Get returns one object per arrival. A String is logged. A WinsockFileData offers a save
    ''' dialog prefilled with the sender's file name and saves only on OK. The checks compare exact
    ''' types, so any other object is silently ignored.
    ''' </summary>
    Private Sub wskClient_DataArrival(ByVal sender As Object, ByVal e As Winsock_Orcas.WinsockDataArrivalEventArgs) Handles wskClient.DataArrival
        Dim o As Object
        Dim f As Winsock_Orcas.WinsockFileData

        LogClient("Client: Data Arrival (" + e.SourceIP + ": " + CStr(e.TotalBytes) + " bytes)")
        o = wskClient.Get()
        If o.GetType() Is GetType(String) Then
            LogClient("Client Received: " + CStr(o))
        ElseIf o.GetType() Is GetType(Winsock_Orcas.WinsockFileData) Then
            f = CType(o, Winsock_Orcas.WinsockFileData)
            dlgSave.FileName = f.FileName
            If dlgSave.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                f.SaveFile(dlgSave.FileName, False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Maximum is set before Value, so a larger total raises the limit before the new sent count is
    ''' applied. For example, 4096 of 10000 bytes shows the bar at 41 percent.
    ''' </summary>
    Private Sub wskClient_SendProgress(ByVal sender As Object, ByVal e As Winsock_Orcas.WinsockSendEventArgs) Handles wskClient.SendProgress
        pbClient.Maximum = e.BytesTotal
        pbClient.Value = e.BytesSent
    End Sub

    ''' <summary>
    ''' Repeats the progress update with the final counts, so the bar shows the state at completion.
    ''' </summary>
    Private Sub wskClient_SendComplete(ByVal sender As Object, ByVal e As Winsock_Orcas.WinsockSendEventArgs) Handles wskClient.SendComplete
        pbClient.Maximum = e.BytesTotal
        pbClient.Value = e.BytesSent
    End Sub

    ''' <summary>
    ''' After the server send box gets focus, pressing Enter clicks the server Send button.
    ''' </summary>
    Private Sub txtServerSend_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtServerSend.GotFocus
        AcceptButton = cmdServerSend
    End Sub

    ''' <summary>
    ''' Closes only the accepted connection on wskServer, not the listener.
    ''' </summary>
    Private Sub cmdServerClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdServerClose.Click
        wskServer.Close()
    End Sub

    ''' <summary>
    ''' Uses the same trim, send, clear and refocus sequence as the client send, logging to the
    ''' server log.
    ''' </summary>
    Private Sub cmdServerSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdServerSend.Click

        If txtServerSend.Text.Trim() <> "" Then
            LogServer("Server: Sending string """ + txtServerSend.Text.Trim() + """")
            wskServer.Send(txtServerSend.Text.Trim())
            txtServerSend.Text = ""
            txtServerSend.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Nothing is logged or sent if the open dialog is cancelled.
    ''' </summary>
    Private Sub cmdServerSendFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdServerSendFile.Click
        If dlgOpen.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            LogServer("Server: Sending file """ + dlgOpen.FileName + """")
            wskServer.SendFile(dlgOpen.FileName)
        End If
    End Sub

    ''' <summary>
    ''' Handles server arrivals the same way as wskClient_DataArrival, writing to the server log.
    ''' </summary>
    Private Sub wskServer_DataArrival(ByVal sender As Object, ByVal e As Winsock_Orcas.WinsockDataArrivalEventArgs) Handles wskServer.DataArrival
        Dim o As Object
        Dim f As Winsock_Orcas.WinsockFileData

        LogServer("Server: Data Arrival (" + e.SourceIP + ": " + CStr(e.TotalBytes) + " bytes)")
        o = wskServer.Get()
        If o.GetType() Is GetType(String) Then
            LogServer("Server Received: " + CStr(o))
        ElseIf o.GetType() Is GetType(Winsock_Orcas.WinsockFileData) Then
            f = CType(o, Winsock_Orcas.WinsockFileData)
            dlgSave.FileName = f.FileName
            If dlgSave.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                f.SaveFile(dlgSave.FileName, False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets Maximum before Value so the sent count always fits within the bar's range.
    ''' </summary>
    Private Sub wskServer_SendProgress(ByVal sender As Object, ByVal e As Winsock_Orcas.WinsockSendEventArgs) Handles wskServer.SendProgress
        pbServer.Maximum = e.BytesTotal
        pbServer.Value = e.BytesSent
    End Sub

    ''' <summary>
    ''' Shows the final byte counts once the server send has completed.
    ''' </summary>
    Private Sub wskServer_SendComplete(ByVal sender As Object, ByVal e As Winsock_Orcas.WinsockSendEventArgs) Handles wskServer.SendComplete
        pbServer.Maximum = e.BytesTotal
        pbServer.Value = e.BytesSent
    End Sub
End Class
