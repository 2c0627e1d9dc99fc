Imports System.IO.Ports
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Text
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' One test for each job of the program, through its own forms and classes.
''' </summary>
Public Class JobTests
    ''' <summary>
    ''' Each test begins with SaveSettings so that the new AppThread starts from known values: the
    ''' defaults, the cable's port and the mode, display and port given. Tests do not run in
    ''' parallel, because they share My.Settings, the serial cable and frmMain's default instance.
    ''' </summary>
    <Fact>
    Public Sub StartAppliesSavedSettings()
        AppThread.SaveSettings(TCP_WorkMode.Server, CommonParity.DisplayMode.HexMode, 4321)
        ' These four serial values are set after SaveSettings has saved, and the test checks below
        ' that they reach comPort.
        My.Settings.BaudRate = 19200
        My.Settings.Parity = Parity.Even
        My.Settings.StopBits = StopBits.Two
        My.Settings.Handshake = Handshake.XOnXOff
        Using app As New AppThread
            app.UI(Sub()
                       With app.Main
                           Assert.Equal(My.Resources.Network.Size, .Icon.Size)
                           ' In Server mode the connect button reads "Listen". The serial port
                           ' starts closed, and the TCP status starts Closed.
                           Assert.Equal({"Listen", AppThread.ComEnd & ": Close", "Closed"}, {.btConnect.Text, .ts_Port.Text, .ts_TCP_Status.Text})
                           ' Open can be used only when the machine lists at least one serial
                           ' port. Net Close stays disabled until a link exists.
                           Assert.Equal({My.Computer.Ports.SerialPortNames.Count > 0, False}, {.btOpen.Enabled, .btNetClose.Enabled})
                           Assert.Equal({19200, Parity.Even, StopBits.Two, Handshake.XOnXOff}, {CObj(.comPort.BaudRate), .comPort.Parity, .comPort.StopBits, .comPort.Handshake})
                       End With
                       Assert.Equal({CommonParity.DisplayMode.HexMode, 4321}, {CObj(nDisplayMode), nLocalPort})
                   End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub SetupOKAppliesAndSavesForTheNextStart()
        AppThread.SaveSettings(TCP_WorkMode.Client, CommonParity.DisplayMode.CharMode, 2000)
        Using app As New AppThread
            ' The port is opened first so the test can check that it is open again after a
            ' rejected OK.
            app.Press(app.Main.btOpen)
            Dim setup As frmSetup = app.OpenSetup
            setup.Invoke(Sub()
                             ' GetPoint centres the dialog over the main window, so their bounds
                             ' overlap.
                             Assert.True(app.Main.Bounds.IntersectsWith(setup.Bounds))
                             ' The combo lists the machine's port names in sorted order.
                             Assert.Equal(My.Computer.Ports.SerialPortNames.OrderBy(Function(s) s), setup.cmbPort.Items.Cast(Of String))
                             Assert.Equal({AppThread.ComEnd, "9600", "None", "8", "1", "localhost", "2000"}, {setup.cmbPort.Text, setup.cmbBaudRate.Text, setup.cmbParity.Text, setup.cmbDataBits.Text, setup.cmbStopBits.Text, setup.txtRemoteHost.Text, setup.txtRemotePort.Text})
                             Assert.True(setup.rb_FlowNone.Checked And setup.rb_DisplayChar.Checked And setup.rb_Client.Checked)
                             ' The label holds "Local IP: " followed by the text from
                             ' GetLocalIPString, and that text must parse as an address.
                             Assert.True(IPAddress.TryParse(setup.lab_LocalIP.Text.Replace("Local IP: ", ""), Nothing), setup.lab_LocalIP.Text)
                             ' A baud rate that is not a number makes OK fail with a warning box.
                             setup.cmbBaudRate.Text = "fast"
                         End Sub)
            ' A rejected setting gives the warning, and the port is open again behind the dialog.
            app.Click(setup.btOK)
            ' CloseMessageBox returns "caption: text". Only the "Setup" caption is checked here.
            Assert.StartsWith("Setup: ", app.CloseMessageBox())
            setup.Invoke(Sub()
                             Assert.True(app.Main.comPort.IsOpen And setup.Visible)
                             setup.cmbBaudRate.Text = "115200"
                             setup.cmbParity.Text = "Odd"
                             setup.cmbDataBits.Text = "7"
                             setup.cmbStopBits.Text = "2"
                             setup.rb_FlowRequestToSend.Checked = True
                             setup.rb_DisplayHex.Checked = True
                             setup.rb_Server.Checked = True
                             ' Neither port entry is a number. The values below are what the next
                             ' start reads for them.
                             setup.txtRemotePort.Text = "abc"
                             setup.txtLocalPort.Text = ""
                         End Sub)
            app.CloseDialog(setup, setup.btOK)
            ' OK keeps the serial port open and applies Server mode at once, so the button now
            ' reads "Listen".
            app.UI(Sub() Assert.Equal({True, "Listen"}, {CObj(app.Main.comPort.IsOpen), app.Main.btConnect.Text}))
        End Using
        ' Reload reads back what OK saved, so the second start proves the values persist.
        My.Settings.Reload()
        Using app As New AppThread
            app.UI(Sub()
                       With app.Main.comPort
                           Assert.Equal({115200, Parity.Odd, 7, StopBits.Two, Handshake.RequestToSend}, {CObj(.BaudRate), .Parity, .DataBits, .StopBits, .Handshake})
                       End With
                       Assert.Equal("Listen", app.Main.btConnect.Text)
                       Assert.Equal({CommonParity.DisplayMode.HexMode, TCP_WorkMode.Server, 110, 1024}, {CObj(nDisplayMode), nWorkMode, nRemotePort, nLocalPort})
                   End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub SetupCancelChangesNothingAndModeEnablesItsFields()
        AppThread.SaveSettings(TCP_WorkMode.Client, CommonParity.DisplayMode.CharMode, 2000)
        Using app As New AppThread
            Dim setup As frmSetup = app.OpenSetup
            setup.Invoke(Sub()
                             ' Client mode enables only the remote host and port. Server mode
                             ' enables only the local port.
                             Assert.Equal({True, True, False}, {setup.txtRemoteHost.Enabled, setup.txtRemotePort.Enabled, setup.txtLocalPort.Enabled})
                             setup.rb_Server.Checked = True
                             Assert.Equal({False, False, True}, {setup.txtRemoteHost.Enabled, setup.txtRemotePort.Enabled, setup.txtLocalPort.Enabled})
                             setup.cmbBaudRate.Text = "300"
                         End Sub)
            ' Cancel must leave both the running program and the saved settings unchanged.
            app.CloseDialog(setup, setup.btCancel)
            app.UI(Sub() Assert.Equal({9600, "Connect", TCP_WorkMode.Client}, {CObj(app.Main.comPort.BaudRate), app.Main.btConnect.Text, nWorkMode}))
        End Using
        My.Settings.Reload()
        ' The reload reads the saved file, so this checks that Cancel wrote nothing. WorkMode is
        ' stored as an Integer, hence the CInt.
        Assert.Equal({9600, CInt(TCP_WorkMode.Client)}, {My.Settings.BaudRate, My.Settings.WorkMode})
    End Sub

    <Fact>
    Public Sub SerialOpenCloseAndMissingPortWarning()
        AppThread.SaveSettings(TCP_WorkMode.Client, CommonParity.DisplayMode.CharMode)
        Using app As New AppThread
            app.Press(app.Main.btOpen)
            ' While the port is open, Open is disabled and Close is enabled, and the status strip
            ' shows "name: Open".
            app.UI(Sub() Assert.Equal({True, AppThread.ComEnd & ": Open", False, True}, {CObj(app.Main.comPort.IsOpen), app.Main.ts_Port.Text, app.Main.btOpen.Enabled, app.Main.btClose.Enabled}))
            app.Press(app.Main.btClose)
            app.UI(Sub() Assert.Equal({False, AppThread.ComEnd & ": Close", True, False}, {CObj(app.Main.comPort.IsOpen), app.Main.ts_Port.Text, app.Main.btOpen.Enabled, app.Main.btClose.Enabled}))
            ' A device that does not exist makes OpenPort return -1, which gives the warning box.
            ' The strip then keeps showing the port as closed.
            app.UI(Sub() app.Main.comPort.PortName = "/dev/ttyNONE")
            app.Click(app.Main.btOpen)
            Assert.Equal("Serial Port to TCP Port: Master Port /dev/ttyNONE is in use or no such port!", app.CloseMessageBox())
            Assert.Equal("/dev/ttyNONE: Close", app.UI(Function() app.Main.ts_Port.Text))
        End Using
    End Sub

    <Fact>
    Public Sub TcpServerListensTakesAPeerAndCloses()
        ' FreePort returns a loopback port that had no listener a moment ago, so the program's
        ' listen can take it.
        AppThread.SaveSettings(TCP_WorkMode.Server, CommonParity.DisplayMode.CharMode, AppThread.FreePort)
        Using app As New AppThread, peer As TcpClient = app.ListenAndTakePeer
            Assert.Contains("[TCP]:Connected" & vbCrLf, app.Log)
            Assert.Equal("Remote: 127.0.0.1", app.UI(Function() app.Main.ts_RemoteIP.Text))
            app.Press(app.Main.btNetClose)
            app.UI(Sub() Assert.Equal({"Closed", "Remote:", True, False, True}, {app.Main.ts_TCP_Status.Text, app.Main.ts_RemoteIP.Text, app.Main.btConnect.Enabled, app.Main.btNetClose.Enabled, app.Main.btSetup.Enabled}))
            ' A read of 0 bytes means the peer has seen the close. The 5-second ReceiveTimeout
            ' from ListenAndTakePeer bounds the wait.
            Assert.Equal(0, peer.GetStream.Read(New Byte(0) {}, 0, 1))
        End Using
    End Sub

    <Fact>
    Public Sub TcpServerPortInUseGivesTheErrorBox()
        ' The held listener uses the same port that was saved as local. Server mode then makes the
        ' program's own listen fail on an occupied port.
        Dim holder As TcpListener = AppThread.StartListener(CommonParity.DisplayMode.CharMode)
        My.Settings.WorkMode = TCP_WorkMode.Server
        Using app As New AppThread
            app.Click(app.Main.btConnect)
            Assert.Equal("Serial Port to TCP Port: The Local TCP port is occupied!", app.CloseMessageBox())
            ' After the failure the buttons return to their idle state, so the user can change
            ' Setup or try again.
            app.UI(Sub() Assert.Equal({True, True, False}, {app.Main.btConnect.Enabled, app.Main.btSetup.Enabled, app.Main.btNetClose.Enabled}))
        End Using
        holder.Stop()
    End Sub

    <Fact>
    Public Sub TcpClientConnectsAndCloses()
        Dim listener As TcpListener = AppThread.StartListener(CommonParity.DisplayMode.CharMode)
        Using app As New AppThread
            ' Connect returns at once and connects on its own thread, so the test accepts only
            ' after the click.
            app.Press(app.Main.btConnect)
            Using peer As TcpClient = AppThread.Accept(listener)
                app.WaitForLog("[TCP]:Connected" & vbCrLf)
                app.UI(Sub() Assert.Equal({"Connected", "Remote: 127.0.0.1"}, {app.Main.ts_TCP_Status.Text, app.Main.ts_RemoteIP.Text}))
                app.Press(app.Main.btNetClose)
                Assert.Equal("Closed", app.UI(Function() app.Main.ts_TCP_Status.Text))
                ' Net Close must close the socket, and the peer's read of 0 bytes shows it.
                Assert.Equal(0, peer.GetStream.Read(New Byte(0) {}, 0, 1))
            End Using
        End Using
        listener.Stop()
    End Sub

    <Fact>
    Public Sub TcpDataIsWrittenUnchangedToTheSerialPort()
        AppThread.SaveSettings(TCP_WorkMode.Server, CommonParity.DisplayMode.CharMode, AppThread.FreePort)
        Using app As New AppThread, serialPeer As SerialPort = AppThread.OpenSerialPeer
            app.Press(app.Main.btOpen)
            Using peer As TcpClient = app.ListenAndTakePeer
                ' Data from the TCP peer is logged as "[TCP]<" and again as "[COM]>" when it goes
                ' out to the serial port unchanged.
                peer.GetStream.Write(Encoding.ASCII.GetBytes("hello"), 0, 5)
                Assert.Equal("hello", Encoding.ASCII.GetString(AppThread.ReadExactly(serialPeer.BaseStream, 5)))
                app.WaitForLog("[COM]>hello" & vbCrLf)
                Assert.Contains("[TCP]<hello" & vbCrLf, app.Log)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub SerialDataGoesToTheTcpPeerOnlyWhileConnected()
        Dim listener As TcpListener = AppThread.StartListener(CommonParity.DisplayMode.CharMode)
        Using app As New AppThread, serialPeer As SerialPort = AppThread.OpenSerialPeer
            app.Press(app.Main.btOpen)
            ' Serial data that arrives before any TCP link is only logged. The check further down
            ' shows it never reaches the peer.
            serialPeer.Write("early")
            app.WaitForLog("[COM]<early" & vbCrLf)
            app.Press(app.Main.btConnect)
            Using peer As TcpClient = AppThread.Accept(listener)
                ' Waiting for Connected first makes sure the next bytes arrive while the link is
                ' up.
                app.WaitForStatus("Connected")
                serialPeer.Write("abc")
                Assert.Equal("abc", Encoding.ASCII.GetString(AppThread.ReadExactly(peer.GetStream, 3)))
                app.WaitForLog("[TCP]>abc" & vbCrLf)
                Assert.Contains("[COM]<abc" & vbCrLf, app.Log)
                Assert.DoesNotContain("[TCP]>early", app.Log)
            End Using
        End Using
        listener.Stop()
    End Sub

    <Fact>
    Public Sub SerialLineEventsAreLogged()
        AppThread.SaveSettings(TCP_WorkMode.Client, CommonParity.DisplayMode.CharMode)
        Using app As New AppThread
            ' Mono never raises these events: raise them on the program's own port.
            Const flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic
            ' Builds the event-args object through its non-public constructor and calls the port's
            ' non-public On... method. This is the same route SerialEvents uses, so the form's own
            ' handlers write the log.
            Dim raise = Sub(strMethod As String, argsType As Type, value As Object)
                            Dim args As Object = Activator.CreateInstance(argsType, flags, Nothing, {value}, Nothing)
                            GetType(SerialPort).GetMethod(strMethod, flags, Nothing, {argsType}, Nothing).Invoke(app.Main.comPort, {args})
                        End Sub
            raise("OnErrorReceived", GetType(SerialErrorReceivedEventArgs), SerialError.Frame)
            raise("OnDataReceived", GetType(SerialPinChangedEventArgs), SerialPinChange.CtsChanged)
            ' Each event becomes its own "[COM]:name" line, and the second one ends the log.
            Assert.Matches("\[COM\]:Frame\r\n.*\[COM\]:CtsChanged\r\n$", app.Log)
        End Using
    End Sub

    <Fact>
    Public Sub FailedConnectIsLoggedAndTheButtonsFollow()
        ' In Client mode no one listens on a fresh FreePort, so the connect fails with
        ' ConnectError.
        AppThread.SaveSettings(TCP_WorkMode.Client, CommonParity.DisplayMode.CharMode, AppThread.FreePort)
        Using app As New AppThread
            app.Press(app.Main.btConnect)
            app.WaitForStatus("ConnectError")
            Assert.Matches("\[TCP\]:ConnectError-> \S.*\r\n$", app.Log)
            ' In ConnectError, Connect and Setup are disabled and only Net Close is enabled. Net
            ' Close returns the program to Closed.
            app.UI(Sub() Assert.Equal({False, True, False}, {app.Main.btConnect.Enabled, app.Main.btNetClose.Enabled, app.Main.btSetup.Enabled}))
            app.Press(app.Main.btNetClose)
            app.UI(Sub() Assert.Equal({"Closed", True, False}, {CObj(app.Main.ts_TCP_Status.Text), app.Main.btConnect.Enabled, app.Main.btNetClose.Enabled}))
        End Using
    End Sub

    <Fact>
    Public Sub HexModeShowsEveryByteAndPassesItOn()
        ' All 256 byte values, including 0, 0x0A and 0x0D, must pass through unchanged. Char mode
        ' might alter or cut some of them.
        Dim allBytes() As Byte = Enumerable.Range(0, 256).Select(Function(n) CByte(n)).ToArray
        AppThread.SaveSettings(TCP_WorkMode.Server, CommonParity.DisplayMode.HexMode, AppThread.FreePort)
        Using app As New AppThread, serialPeer As SerialPort = AppThread.OpenSerialPeer
            app.Press(app.Main.btOpen)
            Using peer As TcpClient = app.ListenAndTakePeer
                peer.GetStream.Write(allBytes, 0, 256)
                Assert.Equal(allBytes, AppThread.ReadExactly(serialPeer.BaseStream, 256))
                serialPeer.Write("AB")
                ' "AB" appears in the log as BytesToHexChars shows it: two hex digits a byte,
                ' separated by spaces.
                app.WaitForLog("[TCP]>41 42" & vbCrLf)
                Assert.Contains("[COM]<41 42" & vbCrLf, app.Log)
                ' The single log line for the 256 bytes starts with 00 and ends with FF.
                Assert.Contains("[TCP]<00 01 02 ", app.Log)
                Assert.Contains(" FE FF" & vbCrLf, app.Log)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ClearEmptiesTheLog()
        AppThread.SaveSettings(TCP_WorkMode.Client, CommonParity.DisplayMode.CharMode, AppThread.FreePort)
        Using app As New AppThread
            app.Press(app.Main.btConnect)
            ' A failed connect is enough to put a line in the log without needing a peer.
            app.WaitForLog("ConnectError")
            app.Press(app.Main.btClear)
            Assert.Equal("", app.Log)
            app.Press(app.Main.btNetClose)
            app.Press(app.Main.btConnect)
            app.WaitForLog("ConnectError")
            ' After Clear, only the second failure's line remains, so the old text is gone for
            ' good.
            Assert.Single(app.Log.Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries))
        End Using
    End Sub

    <Fact>
    Public Sub ClosingTheWindowClosesTheLinkAndThePort()
        AppThread.SaveSettings(TCP_WorkMode.Server, CommonParity.DisplayMode.CharMode, AppThread.FreePort)
        ' No Using block here, because the test disposes the app partway through and then checks
        ' the window's objects.
        Dim app As New AppThread
        app.Press(app.Main.btOpen)
        Using peer As TcpClient = app.ListenAndTakePeer
            ' Dispose closes the main window. Closing must close the serial port and the TCP
            ' server, and the peer must see the close.
            app.Dispose()
            Assert.False(app.Main.comPort.IsOpen)
            Assert.Equal(TCP_Server.tcpStatus.Closed, app.Main.oServer.Status)
            Assert.Equal(0, peer.GetStream.Read(New Byte(0) {}, 0, 1))
        End Using
    End Sub

    <Fact>
    Public Sub ServerSendsAndReadsText()
        Dim nPort As Integer = AppThread.FreePort
        ' The server is only constructed here, yet the peer can connect at once.
        Dim server As New TCP_Server(nPort)
        Using peer As New TcpClient With {.ReceiveTimeout = 5000}
            peer.Connect(IPAddress.Loopback, nPort)
            AppThread.WaitFor(Function() server.Status = TCP_Server.tcpStatus.Connected, "connected")
            Assert.Equal(0, server.SendText("to peer"))
            Assert.Equal("to peer", Encoding.ASCII.GetString(AppThread.ReadExactly(peer.GetStream, 7)))
            peer.GetStream.Write(Encoding.ASCII.GetBytes("to server"), 0, 9)
            ' The pause gives the nine bytes time to arrive before the single ReadText call.
            Threading.Thread.Sleep(200)
            Assert.Equal("to server", server.ReadText())
        End Using
        server.Close()
    End Sub
End Class
