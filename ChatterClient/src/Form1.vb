' Runs the chat client window, which connects a Winsock control to the server and port typed by
' the user, sends trimmed lines from the send box, and turns each received line into a DataPacket.
' A "users" packet refills the user list, and any other line goes to the log. State changes of the
' socket drive which connection controls are enabled, and a disconnect empties the user list.
Option Explicit On
Option Strict On

Public Class Form1

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub Log(ByVal msg As String)
        Me.txtLog.AppendText(String.Concat(msg, vbNewLine))
        ' Moving the caret to the end before scrolling keeps the newest line in view.
        Me.txtLog.Select(Me.txtLog.TextLength - 1, 0)
        Me.txtLog.ScrollToCaret()
    End Sub

    Private Sub wskClient_ErrorReceived(ByVal sender As Object, ByVal e As Winsock_Orcas.WinsockErrorReceivedEventArgs) Handles wskClient.ErrorReceived
        Using frmErr As New frmError
            frmErr.ShowDialog(e.Message, "Chatter Client", String.Concat(e.Function, vbNewLine, e.Details), Me)
        End Using
    End Sub

    Private Sub wskClient_StateChanged(ByVal sender As Object, ByVal e As Winsock_Orcas.WinsockStateChangedEventArgs) Handles wskClient.StateChanged
        Me.lblStatus.Text = String.Format("Status: {0}", e.New_State.ToString)

        ' During any state other than Closed or Connected, the button is disabled so Connect or
        ' Close can't be pressed mid-transition.
        Select Case e.New_State
            Case Winsock_Orcas.WinsockStates.Closed
                Me.cmdConnect.Text = "Connect"
                Me.cmdConnect.Enabled = True
                Me.nudPort.Enabled = True
                Me.txtServer.Enabled = True

            Case Winsock_Orcas.WinsockStates.Connected
                Me.cmdConnect.Text = "Close"
                Me.cmdConnect.Enabled = True
                Me.nudPort.Enabled = False
                Me.txtServer.Enabled = False

            Case Else
                Me.cmdConnect.Enabled = False
                Me.nudPort.Enabled = False
                Me.txtServer.Enabled = False

        End Select
    End Sub

    ''' <summary>
    ''' "/users" carries every name on the server and replaces the user list; any other line is
    ''' shown in the log.
    ''' </summary>
    Private Sub wskClient_DataArrival(ByVal sender As Object, ByVal e As Winsock_Orcas.WinsockDataArrivalEventArgs) Handles wskClient.DataArrival
        ' The received data is read as one string and parsed, and a blank line makes the
        ' DataPacket constructor throw here.
        Dim line As String = CStr(Me.wskClient.Get())
        Dim packet As New DataPacket(line)

        If packet.Command = "users" Then
            Me.lstUsers.Items.Clear()
            ' Integer.MaxValue as the piece count splits every space-separated name into its own
            ' list item.
            Me.lstUsers.Items.AddRange(packet(Integer.MaxValue))
        Else
            ' Other lines are logged as received, slash included, not in their parsed form.
            Log(line)
        End If
    End Sub

    Private Sub wskClient_Disconnected(ByVal sender As Object, ByVal e As System.EventArgs) Handles wskClient.Disconnected
        Me.lstUsers.Items.Clear()
    End Sub

    Private Sub cmdConnect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdConnect.Click
        ' Only Closed and Connected act, since the button is disabled in every other state.
        Select Case Me.wskClient.State
            Case Winsock_Orcas.WinsockStates.Closed
                Me.wskClient.Connect(Me.txtServer.Text.Trim, Convert.ToInt32(Me.nudPort.Value))

            Case Winsock_Orcas.WinsockStates.Connected
                Me.wskClient.Close()

        End Select

    End Sub

    Private Sub txtSend_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSend.GotFocus
        ' This makes Enter in the send box press Send.
        Me.AcceptButton = Me.cmdSend
    End Sub

    Private Sub cmdSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSend.Click
        Dim message As String
        message = Me.txtSend.Text.Trim

        If Not message = "" Then
            Me.wskClient.Send(message)
        End If

        ' The box is cleared and refocused even when nothing was sent, ready for the next line.
        Me.txtSend.Text = ""
        Me.txtSend.Focus()
    End Sub

End Class
