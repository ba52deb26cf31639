Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents pbServer As System.Windows.Forms.ProgressBar
    Friend WithEvents pbClient As System.Windows.Forms.ProgressBar
    Friend WithEvents lblServerState As System.Windows.Forms.Label
    Friend WithEvents cmdServerClose As System.Windows.Forms.Button
    Friend WithEvents cmdServerSendFile As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents lblLSState As System.Windows.Forms.Label
    Friend WithEvents cmdListenerListen As System.Windows.Forms.Button
    Friend WithEvents cmdListenerClose As System.Windows.Forms.Button
    Friend WithEvents txtServerSend As System.Windows.Forms.TextBox
    Friend WithEvents cmdServerSend As System.Windows.Forms.Button
    Friend WithEvents txtServerLog As System.Windows.Forms.TextBox
    Friend WithEvents lblClientState As System.Windows.Forms.Label
    Friend WithEvents cmdClientClose As System.Windows.Forms.Button
    Friend WithEvents cmdClientConnect As System.Windows.Forms.Button
    Friend WithEvents txtClientSend As System.Windows.Forms.TextBox
    Friend WithEvents cmdClientSend As System.Windows.Forms.Button
    Friend WithEvents cmdClientSendFile As System.Windows.Forms.Button
    Friend WithEvents txtClientLog As System.Windows.Forms.TextBox
    Friend WithEvents dlgOpen As System.Windows.Forms.OpenFileDialog
    Friend WithEvents dlgSave As System.Windows.Forms.SaveFileDialog
    Friend WithEvents wskServer As Winsock_Orcas.Winsock
    Friend WithEvents wskClient As Winsock_Orcas.Winsock
    Friend WithEvents wskListen As Winsock_Orcas.Winsock

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.cmdListenerClose = New System.Windows.Forms.Button()
        Me.cmdListenerListen = New System.Windows.Forms.Button()
        Me.lblLSState = New System.Windows.Forms.Label()
        Me.cmdServerSendFile = New System.Windows.Forms.Button()
        Me.cmdServerClose = New System.Windows.Forms.Button()
        Me.lblServerState = New System.Windows.Forms.Label()
        Me.pbServer = New System.Windows.Forms.ProgressBar()
        Me.Splitter1 = New System.Windows.Forms.Splitter()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.pbClient = New System.Windows.Forms.ProgressBar()
        Me.txtServerSend = New System.Windows.Forms.TextBox()
        Me.cmdServerSend = New System.Windows.Forms.Button()
        Me.txtServerLog = New System.Windows.Forms.TextBox()
        Me.lblClientState = New System.Windows.Forms.Label()
        Me.cmdClientClose = New System.Windows.Forms.Button()
        Me.cmdClientConnect = New System.Windows.Forms.Button()
        Me.txtClientSend = New System.Windows.Forms.TextBox()
        Me.cmdClientSend = New System.Windows.Forms.Button()
        Me.cmdClientSendFile = New System.Windows.Forms.Button()
        Me.txtClientLog = New System.Windows.Forms.TextBox()
        Me.dlgOpen = New System.Windows.Forms.OpenFileDialog()
        Me.dlgSave = New System.Windows.Forms.SaveFileDialog()
        Me.wskServer = New Winsock_Orcas.Winsock()
        Me.wskClient = New Winsock_Orcas.Winsock()
        Me.wskListen = New Winsock_Orcas.Winsock()
        Me.Panel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.GroupBox1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(320, 471)
        Me.Panel1.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.txtServerLog)
        Me.GroupBox1.Controls.Add(Me.cmdServerSend)
        Me.GroupBox1.Controls.Add(Me.txtServerSend)
        Me.GroupBox1.Controls.Add(Me.GroupBox3)
        Me.GroupBox1.Controls.Add(Me.cmdServerSendFile)
        Me.GroupBox1.Controls.Add(Me.cmdServerClose)
        Me.GroupBox1.Controls.Add(Me.lblServerState)
        Me.GroupBox1.Controls.Add(Me.pbServer)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(304, 456)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Server (wskServer)"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cmdListenerClose)
        Me.GroupBox3.Controls.Add(Me.cmdListenerListen)
        Me.GroupBox3.Controls.Add(Me.lblLSState)
        Me.GroupBox3.Location = New System.Drawing.Point(136, 16)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(160, 104)
        Me.GroupBox3.TabIndex = 4
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Listener (wskListen)"
        '
        'cmdListenerClose
        '
        Me.cmdListenerClose.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.cmdListenerClose.Enabled = False
        Me.cmdListenerClose.Location = New System.Drawing.Point(43, 72)
        Me.cmdListenerClose.Name = "cmdListenerClose"
        Me.cmdListenerClose.TabIndex = 2
        Me.cmdListenerClose.Text = "Close"
        '
        'cmdListenerListen
        '
        Me.cmdListenerListen.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.cmdListenerListen.Location = New System.Drawing.Point(43, 40)
        Me.cmdListenerListen.Name = "cmdListenerListen"
        Me.cmdListenerListen.TabIndex = 1
        Me.cmdListenerListen.Text = "Listen"
        '
        'lblLSState
        '
        Me.lblLSState.AutoSize = True
        Me.lblLSState.Location = New System.Drawing.Point(8, 16)
        Me.lblLSState.Name = "lblLSState"
        Me.lblLSState.Size = New System.Drawing.Size(115, 16)
        Me.lblLSState.TabIndex = 0
        Me.lblLSState.Text = "Listener State: Closed"
        '
        'cmdServerSendFile
        '
        Me.cmdServerSendFile.Enabled = False
        Me.cmdServerSendFile.Location = New System.Drawing.Point(8, 72)
        Me.cmdServerSendFile.Name = "cmdServerSendFile"
        Me.cmdServerSendFile.TabIndex = 3
        Me.cmdServerSendFile.Text = "Send File"
        '
        'cmdServerClose
        '
        Me.cmdServerClose.Enabled = False
        Me.cmdServerClose.Location = New System.Drawing.Point(8, 40)
        Me.cmdServerClose.Name = "cmdServerClose"
        Me.cmdServerClose.TabIndex = 2
        Me.cmdServerClose.Text = "Close"
        '
        'lblServerState
        '
        Me.lblServerState.AutoSize = True
        Me.lblServerState.Location = New System.Drawing.Point(8, 16)
        Me.lblServerState.Name = "lblServerState"
        Me.lblServerState.Size = New System.Drawing.Size(108, 16)
        Me.lblServerState.TabIndex = 1
        Me.lblServerState.Text = "Server State: Closed"
        '
        'pbServer
        '
        Me.pbServer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbServer.Location = New System.Drawing.Point(8, 432)
        Me.pbServer.Name = "pbServer"
        Me.pbServer.Size = New System.Drawing.Size(288, 14)
        Me.pbServer.TabIndex = 0
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.Color.Black
        Me.Splitter1.Location = New System.Drawing.Point(320, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(3, 471)
        Me.Splitter1.TabIndex = 1
        Me.Splitter1.TabStop = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.GroupBox2)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(323, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(344, 471)
        Me.Panel2.TabIndex = 2
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.txtClientLog)
        Me.GroupBox2.Controls.Add(Me.cmdClientSendFile)
        Me.GroupBox2.Controls.Add(Me.cmdClientSend)
        Me.GroupBox2.Controls.Add(Me.txtClientSend)
        Me.GroupBox2.Controls.Add(Me.cmdClientConnect)
        Me.GroupBox2.Controls.Add(Me.cmdClientClose)
        Me.GroupBox2.Controls.Add(Me.lblClientState)
        Me.GroupBox2.Controls.Add(Me.pbClient)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(328, 456)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Client (wskClient)"
        '
        'pbClient
        '
        Me.pbClient.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbClient.Location = New System.Drawing.Point(8, 432)
        Me.pbClient.Name = "pbClient"
        Me.pbClient.Size = New System.Drawing.Size(312, 14)
        Me.pbClient.TabIndex = 0
        '
        'txtServerSend
        '
        Me.txtServerSend.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtServerSend.Location = New System.Drawing.Point(8, 130)
        Me.txtServerSend.Name = "txtServerSend"
        Me.txtServerSend.Size = New System.Drawing.Size(216, 20)
        Me.txtServerSend.TabIndex = 5
        Me.txtServerSend.Text = ""
        '
        'cmdServerSend
        '
        Me.cmdServerSend.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdServerSend.Enabled = False
        Me.cmdServerSend.Location = New System.Drawing.Point(224, 128)
        Me.cmdServerSend.Name = "cmdServerSend"
        Me.cmdServerSend.TabIndex = 6
        Me.cmdServerSend.Text = "Send String"
        '
        'txtServerLog
        '
        Me.txtServerLog.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtServerLog.Location = New System.Drawing.Point(8, 152)
        Me.txtServerLog.Multiline = True
        Me.txtServerLog.Name = "txtServerLog"
        Me.txtServerLog.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtServerLog.Size = New System.Drawing.Size(288, 280)
        Me.txtServerLog.TabIndex = 7
        Me.txtServerLog.Text = ""
        '
        'lblClientState
        '
        Me.lblClientState.AutoSize = True
        Me.lblClientState.Location = New System.Drawing.Point(8, 19)
        Me.lblClientState.Name = "lblClientState"
        Me.lblClientState.Size = New System.Drawing.Size(104, 16)
        Me.lblClientState.TabIndex = 1
        Me.lblClientState.Text = "Client State: Closed"
        '
        'cmdClientClose
        '
        Me.cmdClientClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClientClose.Enabled = False
        Me.cmdClientClose.Location = New System.Drawing.Point(168, 16)
        Me.cmdClientClose.Name = "cmdClientClose"
        Me.cmdClientClose.TabIndex = 2
        Me.cmdClientClose.Text = "Close"
        '
        'cmdClientConnect
        '
        Me.cmdClientConnect.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClientConnect.Location = New System.Drawing.Point(248, 16)
        Me.cmdClientConnect.Name = "cmdClientConnect"
        Me.cmdClientConnect.TabIndex = 3
        Me.cmdClientConnect.Text = "Connect"
        '
        'txtClientSend
        '
        Me.txtClientSend.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtClientSend.Location = New System.Drawing.Point(8, 50)
        Me.txtClientSend.Name = "txtClientSend"
        Me.txtClientSend.Size = New System.Drawing.Size(240, 20)
        Me.txtClientSend.TabIndex = 4
        Me.txtClientSend.Text = ""
        '
        'cmdClientSend
        '
        Me.cmdClientSend.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClientSend.Enabled = False
        Me.cmdClientSend.Location = New System.Drawing.Point(248, 48)
        Me.cmdClientSend.Name = "cmdClientSend"
        Me.cmdClientSend.TabIndex = 5
        Me.cmdClientSend.Text = "Send String"
        '
        'cmdClientSendFile
        '
        Me.cmdClientSendFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClientSendFile.Enabled = False
        Me.cmdClientSendFile.Location = New System.Drawing.Point(248, 72)
        Me.cmdClientSendFile.Name = "cmdClientSendFile"
        Me.cmdClientSendFile.TabIndex = 6
        Me.cmdClientSendFile.Text = "Send File"
        '
        'txtClientLog
        '
        Me.txtClientLog.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtClientLog.Location = New System.Drawing.Point(8, 96)
        Me.txtClientLog.Multiline = True
        Me.txtClientLog.Name = "txtClientLog"
        Me.txtClientLog.Size = New System.Drawing.Size(312, 336)
        Me.txtClientLog.TabIndex = 7
        Me.txtClientLog.Text = ""
        '
        'wskServer
        '
        Me.wskServer.BufferSize = 8192
        Me.wskServer.LegacySupport = False
        Me.wskServer.LocalPort = 8080
        Me.wskServer.MaxPendingConnections = 1
        Me.wskServer.Protocol = Winsock_Orcas.WinsockProtocol.TCP
        Me.wskServer.RemoteHost = "localhost"
        Me.wskServer.RemotePort = 8080
        '
        'wskClient
        '
        Me.wskClient.BufferSize = 8192
        Me.wskClient.LegacySupport = False
        Me.wskClient.LocalPort = 8080
        Me.wskClient.MaxPendingConnections = 1
        Me.wskClient.Protocol = Winsock_Orcas.WinsockProtocol.TCP
        Me.wskClient.RemoteHost = "localhost"
        Me.wskClient.RemotePort = 8080
        '
        'wskListen
        '
        Me.wskListen.BufferSize = 8192
        Me.wskListen.LegacySupport = False
        Me.wskListen.LocalPort = 8080
        Me.wskListen.MaxPendingConnections = 1
        Me.wskListen.Protocol = Winsock_Orcas.WinsockProtocol.TCP
        Me.wskListen.RemoteHost = "localhost"
        Me.wskListen.RemotePort = 8080
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(667, 471)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "Form1"
        Me.Text = "Winsock Demo"
        Me.Panel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
