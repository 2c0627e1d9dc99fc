''' <summary>
''' Bridges a serial port and a TCP link in one window, relaying bytes in both directions and
''' logging every transfer and event with a timestamp. Serial and TCP events arrive on background
''' threads. Each handler stores its event kind or text in a shared field and then calls Me.Invoke
''' with a delegate, so ProcessCOM, ProcessTCP_Data or ProcessTCP_Event runs on the UI thread and
''' reads that field. COM data is sent to oServer or oClient, chosen by nWorkMode, while the status
''' bar reads Connected; TCP data is sent to the COM port whenever it is open. frmMain_Load calls
''' LoadSettings first, so the mode, host, ports and serial parameters are in place before any
''' button handler uses them.
''' </summary>
Public Class frmMain

    ''' <summary>
    ''' Declared WithEvents so the DataReceived, ErrorReceived and PinChanged handlers below are
    ''' wired to this port automatically.
    ''' </summary>
    Public WithEvents comPort As New IO.Ports.SerialPort
    ''' <summary>
    ''' Replaced with a new instance on every Connect click in client mode; the Handles clauses
    ''' follow the new object.
    ''' </summary>
    Public WithEvents oClient As TCP_Client
    ''' <summary>
    ''' Replaced with a new instance on every Listen click in server mode, after the previous one is
    ''' closed.
    ''' </summary>
    Public WithEvents oServer As TCP_Server

    '------
    Dim strTcpEvent As String = "" 'A string means the event type
    ''' <summary>
    ''' Set by the serial handlers just before Me.Invoke(dCOM); ProcessCOM branches on it to choose
    ''' between reading data and reporting an event.
    ''' </summary>
    Dim nComEvent As PortsProcess.ComEvents
    Dim strComEventType As String = "" 'A string means the event type
    ''' <summary>
    ''' Holds the whole log text. Each entry is appended and the full string is redrawn, so it grows
    ''' until btClear_Click empties it.
    ''' </summary>
    Dim strResult As String = "" 'For Result display
    '-------------

    Private Sub ProcessCOM() 'new thread
        Dim strHex As String = ""
        Dim strResultData As String = ""
        ' "<" marks incoming data and ":" marks a status or error event. For example, a framing
        ' error logs as "[COM]:Frame".
        Dim strMark = "<"

        If nComEvent = PortsProcess.ComEvents.Data Then
            ' The port is read only for Data events, and only as hex characters. The same hex is
            ' reused below for forwarding, so the display mode never changes what is sent.
            strHex = PortsProcess.ReadHexChars(comPort)

            If nDisplayMode = CommonParity.DisplayMode.CharMode Then
                strResultData = ByteProcess.HexCharsToString(strHex)
            Else
                strResultData = strHex
            End If
        Else
            strResultData = strComEventType
            ' Cleared after use so a later Data event cannot carry over a stale event name.
            strComEventType = ""
            strMark = ":"
        End If

        DisplayData("[COM]" & strMark, strResultData)

        'send data to TCP
        If ts_TCP_Status.Text = "Connected" AndAlso nComEvent = PortsProcess.ComEvents.Data Then
            If nWorkMode = TCP_WorkMode.Server Then
                oServer.SendBytes(ByteProcess.HexCharsToBytes(strHex))
            Else
                oClient.SendBytes(ByteProcess.HexCharsToBytes(strHex))
            End If
            DisplayData("[TCP]>", strResultData)
        End If
    End Sub

    Public Sub ProcessTCP_Data()  'TCP data, new thead
        Dim strHex As String = ""
        Dim strResultData As String = "" 'Only For Result display

        If nWorkMode = TCP_WorkMode.Server Then
            ' The bytes are turned into hex first so the same string can feed both the display and
            ' PortsProcess.SendBytes.
            strHex = ByteProcess.BytesToHexChars(oServer.ReadBytes())
        Else
            strHex = ByteProcess.BytesToHexChars(oClient.ReadBytes())
        End If

        If nDisplayMode = CommonParity.DisplayMode.CharMode Then
            strResultData = ByteProcess.HexCharsToString(strHex)
        Else
            strResultData = strHex
        End If

        DisplayData("[TCP]<", strResultData)

        If comPort.IsOpen = True Then
            ' The data is sent unchanged: no checksum and no end mark are added, so the TCP
            ' payload reaches the serial line as received.
            PortsProcess.SendBytes(comPort, strHex, CommonParity.CheckMode.Chk_None, CommonParity.EndMark.Add_None)
            DisplayData("[COM]>", strResultData)
        End If
    End Sub

    Public Sub ProcessTCP_Event() 'TCP Event, new thread
        DisplayData("[TCP]:", strTcpEvent)
        If nWorkMode = TCP_WorkMode.Client Then
            ' Both branches redraw the buttons and status bar from the object's Status after the
            ' event has been logged.
            SetClientStatus()
        Else
            SetServerStatus()
        End If

    End Sub

    Private Sub DisplayData(ByVal strMark As String, ByVal strData As String)
        ' Each entry is the timestamp, the direction mark, the data and a line break.
        strResult += GetTimeStamp(10) & strMark & strData & vbCrLf
        If nDisplayMode = CommonParity.DisplayMode.CharMode Then
            ' The last argument follows the display mode, so txtResult is redrawn with the same
            ' mode used to format the data.
            DisplayString(txtResult, strResult, True)
        Else
            DisplayString(txtResult, strResult, False)
        End If
    End Sub

    '-------------------------------
    '------new thread, to disable the ports events handling to avoid thread conflict
    Delegate Sub DelegateCOM() 'From COM to TCP 
    ''' <summary>
    ''' All three delegates are invoked through Me.Invoke, which blocks the event thread until the
    ''' UI thread has finished the call.
    ''' </summary>
    Private dCOM As New DelegateCOM(AddressOf ProcessCOM)

    Delegate Sub DelegateTCP_Data()
    Private dTCP_Data As New DelegateTCP_Data(AddressOf ProcessTCP_Data)

    Delegate Sub DelegateTCP_Event()
    Private dTCP_Event As New DelegateTCP_Event(AddressOf ProcessTCP_Event)

    Private Sub comPort_DataReceived(sender As Object, e As IO.Ports.SerialDataReceivedEventArgs) Handles comPort.DataReceived
        ' Me.Invoke() refer http://stackoverflow.com/questions/16674573/vb-net-try-catch-on-delegate-invocation-line
        '      http://stackoverflow.com/questions/30588030/vb-net-passed-a-parameter-to-ui-with-delegate-and-invokes
        nComEvent = PortsProcess.ComEvents.Data
        ' The kind is set before the call because ProcessCOM reads nComEvent when it runs on the
        ' UI thread.
        Me.Invoke(dCOM)
    End Sub

    Private Sub comPort_ErrorReceived(sender As Object, e As IO.Ports.SerialErrorReceivedEventArgs) Handles comPort.ErrorReceived
        'System.IO.Ports.SerialError.RXOver a character-buffer overflow (buffer overrun).
        'System.IO.Ports.SerialError.Overrun An overrun.
        'System.IO.Ports.SerialError.RXParity A parity error.
        'System.IO.Ports.SerialError.Frame A framing error.
        'System.IO.Ports.SerialError.Break A break condition.

        nComEvent = PortsProcess.ComEvents.Others
        ' The enum name, such as RXParity or Frame, is what gets shown in the log.
        strComEventType = e.EventType.ToString
        Me.Invoke(dCOM)
    End Sub

    Private Sub comPort_PinChanged(sender As Object, e As IO.Ports.SerialPinChangedEventArgs) Handles comPort.PinChanged
        'Error indication
        nComEvent = PortsProcess.ComEvents.Others
        ' Pin changes are reported the same way as errors, with the pin change type as the text.
        strComEventType = e.EventType.ToString
        Me.Invoke(dCOM)
    End Sub
    '--------------
    Public Sub LoadSettings()

        '----- For master TCP
        nWorkMode = My.Settings.WorkMode
        ' The button caption tells the user whether a click will dial out or open a listener.
        If nWorkMode = TCP_WorkMode.Client Then
            btConnect.Text = "Connect"
        Else
            btConnect.Text = "Listen"
        End If

        nDisplayMode = My.Settings.DisplayMode

        '-----TCP client/server
        strRemoteHost = My.Settings.RemoteHost
        nRemotePort = My.Settings.RemotePort

        nLocalPort = My.Settings.LocalPort

        'Serial master
        Dim bOriginalOpen As Boolean 'restore the original status if need to change setting

        With comPort
            bOriginalOpen = .IsOpen
            ' The port is closed before reassignment because SerialPort rejects a PortName change
            ' while open. It is reopened afterwards only if it was open on entry.
            If bOriginalOpen = True Then .Close()
            .PortName = My.Settings.PortName
            .BaudRate = My.Settings.BaudRate
            .Parity = My.Settings.Parity
            .DataBits = My.Settings.DataBits
            .StopBits = My.Settings.StopBits
            .Handshake = My.Settings.Handshake
            If bOriginalOpen = True Then .Open()
        End With

    End Sub

    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        '------user control default
        Me.Icon = My.Resources.Network

        LoadSettings()

        SetComStatus()
        ' With no serial ports on the machine, Open is disabled after SetComStatus has already
        ' enabled it.
        If My.Computer.Ports.SerialPortNames.Count = 0 Then
            btOpen.Enabled = False
        End If

        ts_TCP_Status.Text = "Closed"
        btConnect.Enabled = True
        btNetClose.Enabled = False

        'Load default
        ts_RemoteIP.Text = "Remote: "
        ts_TCP_Status.Text = "Closed"
        btSetup.Select()
    End Sub

    Private Sub frmMain_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' Either object may still be Nothing if that mode was never used in this session.
        If Not (oClient Is Nothing) Then oClient.Close()
        If Not (oServer Is Nothing) Then oServer.Close()

        ' Disposing closes the port and stops further serial events after the form is gone.
        comPort.Dispose()

        frmSetup.Close()
    End Sub

    Private Sub SetComStatus()
        ts_Port.Text = comPort.PortName & ": " & IIf(comPort.IsOpen, "Open", "Close")

        If comPort.IsOpen = True Then
            btOpen.Enabled = False
            btClose.Enabled = True
        Else
            btClose.Enabled = False
            btOpen.Enabled = True
        End If
    End Sub

    Private Sub btSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSetup.Click
        frmSetup.Location = GetPoint()
        frmSetup.ShowDialog()
    End Sub

    Private Sub btOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOpen.Click
        ' A return of -1 is treated as failure. In every case SetComStatus then redraws the
        ' buttons from the port's real state.
        If PortsProcess.OpenPort(comPort, 50) = -1 Then
            MessageBox.Show("Master Port " & comPort.PortName & " is in use or no such port!", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If

        SetComStatus()
    End Sub

    Private Sub btClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btClose.Click
        PortsProcess.ClosePort(comPort)
        SetComStatus()
    End Sub

    Private Sub SetClientStatus()

        ' Any status other than Closed counts as busy, so Connect stays disabled while a
        ' connection attempt is pending as well as once it is established.
        If oClient.Status <> TCP_Client.TcpStatus.Closed Then
            btNetClose.Enabled = True
            btConnect.Enabled = False
        Else
            btNetClose.Enabled = False
            btConnect.Enabled = True
        End If

        If oClient.Status = TCP_Client.TcpStatus.Connected Then
            ' The configured host name is resolved to an IPv4 string for display; the client does
            ' not report a remote address of its own.
            ts_RemoteIP.Text = "Remote: " & HostNameToIPString(strRemoteHost, Net.Sockets.AddressFamily.InterNetwork)
        End If

        ts_TCP_Status.Text = oClient.Status.ToString

    End Sub

    Private Sub SetServerStatus()  'Server status is the same with COM view

        If oServer.Status <> TCP_Server.tcpStatus.Closed Then
            btNetClose.Enabled = True
            btConnect.Enabled = False
        Else
            btNetClose.Enabled = False
            btConnect.Enabled = True
        End If

        If oServer.Status = TCP_Server.tcpStatus.Connected Then
            ' In server mode the address comes from the accepted peer.
            ts_RemoteIP.Text = "Remote: " & oServer.RemoteIPString
        End If

        ts_TCP_Status.Text = oServer.Status.ToString

    End Sub

    Private Sub btConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btConnect.Click
        ts_RemoteIP.Text = "Remote:"
        btConnect.Enabled = False
        ' Setup stays disabled until btNetClose_Click, or a Listen that fails, so settings can't
        ' change under an active link.
        btSetup.Enabled = False  'avoid to setup in listen mode

        If nWorkMode = TCP_WorkMode.Server Then  'Server Mode

            ' Any earlier listener is closed first so the local port can be bound again.
            If Not (oServer Is Nothing) Then oServer.Close()
            Try
                ' The constructor is expected to throw when the port cannot be bound; the Catch
                ' then restores both buttons.
                oServer = New TCP_Server(nLocalPort)
                SetServerStatus()
            Catch ex As Exception
                MessageBox.Show("The Local TCP port is occupied!", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                btConnect.Enabled = True
                btSetup.Enabled = True
            End Try

        Else  'Client Mode

            If Not (oClient Is Nothing) Then oClient.Close()
            oClient = New TCP_Client(strRemoteHost, nRemotePort)
            ' Status is read right after Connect, and the Connected event later updates it again
            ' through ProcessTCP_Event.
            oClient.Connect()
            SetClientStatus()
        End If

    End Sub

    Private Sub btNetClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btNetClose.Click
        btSetup.Enabled = True

        If nWorkMode = TCP_WorkMode.Server Then  'Server Mode
            oServer.Close()
            ' After a short wait, a server left in ListeningError gets one more Close attempt
            ' before the buttons are redrawn.
            Threading.Thread.Sleep(30)
            If oServer.Status = TCP_Server.tcpStatus.ListeningError Then oServer.Close() 'try second time
            SetServerStatus()
        Else
            oClient.Close()  'Client Mode
            SetClientStatus()
        End If

        ts_RemoteIP.Text = "Remote:"
    End Sub

    Private Sub btClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btClear.Click
        txtResult.Clear()
        ' Both the box and the buffer are cleared; otherwise the next DisplayData would redraw the
        ' old text.
        strResult = ""
    End Sub

    Private Sub oClient_Connected(ByVal sender As Object) Handles oClient.Connected
        ' The text is fixed, unlike the server, which logs its Status name.
        strTcpEvent = "Connected"
        Me.Invoke(dTCP_Event)
    End Sub

    ''' <summary>
    ''' TCP data received coming
    ''' </summary>
    Private Sub oClient_DataReceived(ByVal sender As Object) Handles oClient.DataReceived
        Me.Invoke(dTCP_Data)
    End Sub

    Private Sub oClient_ErrorReceived(ByVal sender As Object, e As TCP_Client.ErrorEventType, strMessage As String) Handles oClient.ErrorReceived
        ' The error kind and message are joined with "-> " so the log shows both.
        strTcpEvent = e.ToString & "-> " & strMessage

        Try
            ' Invoke can fail while the form is being torn down, so that failure is swallowed.
            Me.Invoke(dTCP_Event)
        Catch ex As Exception
            'Form closing - do nothing
        End Try

    End Sub

    Private Sub oServer_Connected(ByVal sender As Object) Handles oServer.Connected
        ' The server's Status name becomes the logged event text.
        strTcpEvent = oServer.Status.ToString
        Me.Invoke(dTCP_Event)
    End Sub

    Private Sub oServer_DataReceived(ByVal sender As Object) Handles oServer.DataReceived
        Me.Invoke(dTCP_Data)
    End Sub

    Private Sub oServer_ErrorReceived(ByVal sender As Object, e As TCP_Server.ErrorEventType, strMessage As String) Handles oServer.ErrorReceived
        ' Same format as the client error text, and guarded the same way because the form may
        ' already be closing.
        strTcpEvent = e.ToString & "-> " & strMessage

        Try
            Me.Invoke(dTCP_Event)
        Catch ex As Exception
            'Form closing - do nothing
        End Try

    End Sub
End Class
