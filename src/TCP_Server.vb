' Serves a single TCP client on a local port. The constructor starts listening on all interfaces
' and launches a thread that blocks until one client connects, then records its address and port,
' raises Connected and starts a polling thread. The polling thread loops while the status is
' Connected and raises DataReceived whenever bytes are waiting. ReadBytes and ReadText then drain
' those bytes. The status field is shared by these threads and by callers: any failure sets an
' error status and raises ErrorReceived, and Close sets Closed so that the accept thread and the
' read loop stop.
Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' The class is itself the listener, and _tcpServer is set to Me, so Start and Stop act on this
''' instance.
''' </summary>
Public Class TCP_Server : Inherits TcpListener
    Public Enum tcpStatus
        Closed = 0
        Listening
        ListeningError
        Connected
        WriteError
        ReadError
        AvailableError
    End Enum

    Public Enum ErrorEventType
        ListeningError = 0
        WriteError = 1
        ReadError = 2
        AvailableError = 3
    End Enum

    Public Delegate Sub DataReceivedEventHandler(sender As Object)
    Public Delegate Sub ConnectedEventHandler(sender As Object)
    Public Delegate Sub ErrorReceivedEventHandler(sender As Object, e As ErrorEventType, strMessage As String)
    Public Event DataReceived As DataReceivedEventHandler ' 서버측에서 데이터 수신
    Public Event Connected As ConnectedEventHandler       ' 클라이언트의 서버로의 연결설정 완료
    Public Event ErrorReceived As ErrorReceivedEventHandler ' 에러 발생

    Private _tcpStatus As tcpStatus = tcpStatus.Closed   ' 서버 상태
    Private _tcpServer As TcpListener                    ' TCP/IP 서버
    Private _tcpClient As TcpClient                      ' TCP/IP 서버내에서 클라이언트
    Private _ns As NetworkStream                         ' 서버 측의 스트림
    Private _threadConnect As Threading.Thread           ' 클라이언트의 연결 접수 및 처리 스레드
    Private _threadReadData As Threading.Thread          ' 클라이언트에서 데이터 수신 처리 스레드

    Public ReadOnly Property Status() As tcpStatus       ' 서버 상태
        Get
            Return _tcpStatus
        End Get
    End Property

    Private _strRemoteIPString As String = ""                     ' 클라이언트 측의 IP주소
    Public ReadOnly Property RemoteIPString() As String
        Get
            Return _strRemoteIPString
        End Get
    End Property

    Private _nRemotePort As Integer                               ' 클라이언트 측의 포트번호
    Public ReadOnly Property RemotePort() As Integer
        Get
            Return _nRemotePort
        End Get
    End Property

    Private Sub WaitConnect()
        ' 클라이언트의 연결을 기다림
        Dim remoteEP As IPEndPoint
        Try
            ' AcceptTcpClient blocks this thread. Only one client is accepted, and nothing returns
            ' to accept another.
            _tcpClient = _tcpServer.AcceptTcpClient
            _ns = _tcpClient.GetStream
            remoteEP = _tcpClient.Client.RemoteEndPoint
            _strRemoteIPString = remoteEP.Address.ToString
            _nRemotePort = remoteEP.Port
        Catch ex As Exception
            ' 리스닝 중에 서버를 닫으면 여기로 온다. 이때는 에러처리하지 않는다.
            If _tcpStatus = tcpStatus.Closed Then Exit Sub
            ' This error is reported only when Close did not cause the exception.
            _tcpStatus = tcpStatus.ListeningError
            RaiseEvent ErrorReceived(Me, ErrorEventType.ListeningError, ex.Message)
            Exit Sub
        End Try
        ' The status must be Connected before the read thread starts, or ReadData's loop exits at
        ' once.
        _tcpStatus = tcpStatus.Connected
        RaiseEvent Connected(Me)
        _threadReadData = New Threading.Thread(AddressOf ReadData)
        _threadReadData.Start()
    End Sub

    Private Sub ReadData()
        ' 클라이언트로부터의 데이터 수신
        While _tcpStatus = tcpStatus.Connected
            Try
                ' Any nonzero Available count counts as True. The event fires on this reader
                ' thread, not the caller's, and it fires again on every pass until the handler
                ' reads the waiting bytes.
                If _tcpClient.Available Then RaiseEvent DataReceived(Me)
            Catch ex As Exception
                '클라이언트에서 연결을 끊으면 여기로 온다.
                _tcpStatus = tcpStatus.AvailableError
                ' The status is no longer Connected after this, so the loop ends and the thread
                ' finishes.
                RaiseEvent ErrorReceived(Me, ErrorEventType.AvailableError, ex.Message)
            End Try
        End While
    End Sub

    Public Sub New(nLocalPort As Integer)
        ' 포트번호(nLocalPort)
        MyBase.New(IPAddress.Any, nLocalPort)
        _tcpServer = Me
        ' This must be set before Start so that no other socket can bind the same port.
        _tcpServer.ExclusiveAddressUse = True
        _tcpServer.Start()
        _tcpStatus = tcpStatus.Listening
        _threadConnect = New Threading.Thread(AddressOf WaitConnect)
        _threadConnect.Start()
    End Sub

    Public Sub Close()
        ' 서버 사용 종료
        _tcpStatus = tcpStatus.Closed
        ' The status is set to Closed before the sockets close, so WaitConnect ignores the
        ' exception from the interrupted accept and ReadData stops looping.
        If _ns IsNot Nothing Then _ns.Close()
        If _tcpClient IsNot Nothing Then _tcpClient.Close()
        If _tcpServer IsNot Nothing Then _tcpServer.Stop()
    End Sub

    Public Function SendBytes(ByRef outBuffer() As Byte) As Integer
        ' 클라이언트로 바이너리 자료 송신
        If Not _ns.CanWrite Then Return -1
        Try
            _ns.Write(outBuffer, 0, outBuffer.Length)
            ' The return is a status, not a count: 0 for success and -1 for failure.
            Return 0
        Catch ex As Exception
            _tcpStatus = tcpStatus.WriteError
            RaiseEvent ErrorReceived(Me, ErrorEventType.WriteError, ex.Message)
            Return -1
        End Try
    End Function

    Public Function SendText(strOutText As String) As Integer
        ' 클라이언트로 문자열 데이터 송신
        Dim outBuffer() As Byte = System.Text.Encoding.ASCII.GetBytes(strOutText)
        Return Me.SendBytes(outBuffer)
    End Function

    Public Function ReadBytes() As Byte()
        ' 바이너리 자료 수신
        If Not _ns.CanRead Then Return Nothing
        ' Returns Nothing when no bytes are waiting. Otherwise the buffer is sized to the waiting
        ' count, so 5 waiting bytes give results(0) to results(4).
        If _tcpClient.Available = 0 Then Return Nothing
        Dim results(_tcpClient.Available - 1) As Byte
        Try
            _ns.Read(results, 0, results.Length)
            Return results
        Catch ex As Exception
            _tcpStatus = tcpStatus.ReadError
            RaiseEvent ErrorReceived(Me, ErrorEventType.ReadError, ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' When ReadBytes returns Nothing, the If operator turns it into an empty array, so the result
    ''' is an empty string, never Nothing.
    ''' </summary>
    Public Function ReadText() As String
        ' 수신 데이터를 문자열로 처리
        Return System.Text.Encoding.ASCII.GetString(If(Me.ReadBytes, {}))
    End Function
End Class
