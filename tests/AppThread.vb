Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports Xunit

''' <summary>
''' Runs the program's main window as My.Application runs it: frmMain's default instance, on a
''' thread of its own that pumps its messages. Dispose closes the window.
''' </summary>
Friend Class AppThread : Implements IDisposable
    Public Main As frmMain
    Private ReadOnly _thread As Threading.Thread

    Public Sub New()
        Dim shown As New Threading.ManualResetEvent(False)
        _thread = New Threading.Thread(Sub()
                                           Main = frmMain
                                           AddHandler Main.Shown, Sub() shown.Set()
                                           Application.Run(Main)
                                       End Sub)
        _thread.SetApartmentState(Threading.ApartmentState.STA)
        _thread.Start()
        Assert.True(shown.WaitOne(20000), "the main window did not open")
    End Sub

    ''' <summary>Runs the code on the window's thread, as the window's own code runs.</summary>
    Public Function UI(Of T)(f As Func(Of T)) As T
        Return Main.Invoke(f)
    End Function

    Public Sub UI(action As Action)
        Main.Invoke(action)
    End Sub

    ''' <summary>Clicks the button and waits for its handler.</summary>
    Public Sub Press(button As Button)
        UI(AddressOf button.PerformClick)
    End Sub

    ''' <summary>Clicks the button and goes on at once, as a click that opens a modal box needs.</summary>
    Public Sub Click(button As Button)
        Main.BeginInvoke(New Action(AddressOf button.PerformClick))
    End Sub

    Public Function Log() As String
        Return UI(Function() Main.txtResult.Text)
    End Function

    Public Shared Sub WaitFor(condition As Func(Of Boolean), strWhat As String)
        Dim until As Date = Now.AddSeconds(10)
        Do Until condition()
            If Now > until Then Throw New TimeoutException(strWhat)
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    Public Sub WaitForStatus(strStatus As String)
        WaitFor(Function() UI(Function() Main.ts_TCP_Status.Text) = strStatus, strStatus)
    End Sub

    Public Sub WaitForLog(strText As String)
        WaitFor(Function() Log.Contains(strText), strText)
    End Sub

    ''' <summary>In Server mode: Listen, and a peer connects from 127.0.0.1.</summary>
    Public Function ListenAndTakePeer() As TcpClient
        Press(Main.btConnect)
        Dim peer As New TcpClient With {.ReceiveTimeout = 5000}
        peer.Connect(IPAddress.Loopback, nLocalPort)
        WaitForStatus("Connected")
        Return peer
    End Function

    ''' <summary>The open form whose type has this name, once the window's thread shows it.</summary>
    Public Function WaitForForm(strTypeName As String) As Form
        Dim found As Form = Nothing
        WaitFor(Function()
                    found = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType.Name = strTypeName AndAlso f.Visible)
                    Return found IsNot Nothing
                End Function, strTypeName)
        Return found
    End Function

    ''' <summary>Clicks Setup and returns the dialog once its Load, which sets the local IP last, is done.</summary>
    Public Function OpenSetup() As frmSetup
        Click(Main.btSetup)
        Dim setup As frmSetup = WaitForForm("frmSetup")
        WaitFor(Function() setup.lab_LocalIP.Text <> "", "the Setup dialog to load")
        Return setup
    End Function

    ''' <summary>Clicks the dialog's button and waits until its ShowDialog has returned.</summary>
    Public Sub CloseDialog(box As Form, button As Button)
        box.Invoke(New Action(AddressOf button.PerformClick))
        Dim isModal As FieldInfo = GetType(Form).GetField("is_modal", BindingFlags.Instance Or BindingFlags.NonPublic)
        WaitFor(Function() Not CBool(isModal.GetValue(box)), box.Text & " to close")
    End Sub

    ''' <summary>Waits for the message box, clicks its button and returns its caption and text.</summary>
    Public Function CloseMessageBox() As String
        Dim box As Form = WaitForForm("MessageBoxForm")
        Dim strText As String = box.GetType.GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(box)
        CloseDialog(box, box.Controls.OfType(Of Button).Single)
        Return box.Text & ": " & strText
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' A failed test may leave a modal box open, which keeps the window's thread running: the
        ' boxes close first.
        If Not Main.IsDisposed Then Main.BeginInvoke(New Action(Sub() Application.OpenForms.Cast(Of Form).Reverse.ToList.ForEach(Sub(f) f.Close())))
        If Not _thread.Join(10000) Then _thread.Abort()
    End Sub

    '------ the peers: serial peer on the cable's other end, TCP peers on 127.0.0.1

    ''' <summary>The program's end of the serial cable (stubs/serial).</summary>
    Public Shared ReadOnly Property ComEnd As String = Environment.GetEnvironmentVariable("COMTCP_COM")

    Public Shared Function OpenSerialPeer() As IO.Ports.SerialPort
        Dim peer As New IO.Ports.SerialPort(Environment.GetEnvironmentVariable("COMTCP_PEER")) With {.ReadTimeout = 5000}
        peer.Open()
        peer.DiscardInBuffer()
        Return peer
    End Function

    Public Shared Function ReadExactly(peer As IO.Stream, nCount As Integer) As Byte()
        Dim results(nCount - 1) As Byte
        Dim nRead As Integer = 0
        While nRead < nCount
            Dim n As Integer = peer.Read(results, nRead, nCount - nRead)
            If n = 0 Then Throw New IO.EndOfStreamException
            nRead += n
        End While
        Return results
    End Function

    Public Shared Function FreePort() As Integer
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        FreePort = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
    End Function

    ''' <summary>A listener on 127.0.0.1, and the settings to reach it.</summary>
    Public Shared Function StartListener(nDisplay As CommonParity.DisplayMode) As TcpListener
        StartListener = New TcpListener(IPAddress.Loopback, 0)
        StartListener.Start()
        SaveSettings(TCP_WorkMode.Client, nDisplay, CType(StartListener.LocalEndpoint, IPEndPoint).Port)
    End Function

    Public Shared Function Accept(listener As TcpListener) As TcpClient
        Dim accepting As Task(Of TcpClient) = listener.AcceptTcpClientAsync
        Assert.True(accepting.Wait(10000), "no connection")
        accepting.Result.ReceiveTimeout = 5000
        Return accepting.Result
    End Function

    ''' <summary>The settings the next start loads: the defaults, the cable's port, and these.</summary>
    Public Shared Sub SaveSettings(nMode As TCP_WorkMode, nDisplay As CommonParity.DisplayMode, Optional nPort As Integer = 0)
        ' Mono's Settings.Reset leaves empty values where no user.config is yet: set the defaults.
        For Each setting As System.Configuration.SettingsProperty In My.Settings.Properties
            My.Settings(setting.Name) = Convert.ChangeType(setting.DefaultValue, setting.PropertyType)
        Next
        My.Settings.PortName = ComEnd
        My.Settings.WorkMode = nMode
        My.Settings.DisplayMode = nDisplay
        My.Settings.RemotePort = nPort
        My.Settings.LocalPort = nPort
        My.Settings.Save()
    End Sub
End Class
