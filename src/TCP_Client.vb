Imports System.Net.Sockets

Public Class TCP_Client
    Public Enum TcpStatus
        Closed = 0
        Connecting
        ConnectError
        Connected
        WriteError
        ReadError
        AvailableError
    End Enum

    ''' <summary>
    ''' Numbers differ from TcpStatus, so do not cast between them.
    ''' </summary>
    Public Enum ErrorEventType
        ConnectError = 0
        WriteError = 1
        ReadError = 2
        AvailableError = 3
    End Enum

    Public Delegate Sub DataReceivedEventHandler(sender As Object)
    Public Delegate Sub ConnectedEventHandler(sender As Object)
    Public Delegate Sub ErrorReceivedEventHandler(sender As Object, e As ErrorEventType, strMessage As String)
    Public Event DataReceived As DataReceivedEventHandler   ' data received from the server
    Public Event Connected As ConnectedEventHandler         ' the connection to the server is made
    Public Event ErrorReceived As ErrorReceivedEventHandler ' an error occurred

    Private _tcpStatus As TcpStatus = TcpStatus.Closed
    Private _tcpClient As New TcpClient
    Private _ns As NetworkStream
    Private _strRemoteHost As String
    Private _nRemotePort As Integer
    Private _threadConnect As Threading.Thread              ' connects to the server
    Private _threadReadData As Threading.Thread             ' watches for data from the server

    Public ReadOnly Property Status() As TcpStatus
        Get
            Return _tcpStatus
        End Get
    End Property

    Public Sub New(strRemoteHost As String, nRemotePort As Integer)
        _strRemoteHost = strRemoteHost
        _nRemotePort = nRemotePort
    End Sub

    ''' <summary>
    ''' Connects on its own thread and returns at once; Connected or ErrorReceived tells the result.
    ''' </summary>
    Public Sub Connect()
        _tcpStatus = TcpStatus.Connecting
        _threadConnect = New Threading.Thread(AddressOf WaitConnect)
        _threadConnect.Start()
    End Sub

    Private Sub WaitConnect()
        Try
            _tcpClient.Connect(_strRemoteHost, _nRemotePort)
            _ns = _tcpClient.GetStream
        Catch ex As Exception
            ' Closing while connecting comes here; that is no error.
            If _tcpStatus = TcpStatus.Closed Then Exit Sub
            _tcpStatus = TcpStatus.ConnectError
            RaiseEvent ErrorReceived(Me, ErrorEventType.ConnectError, ex.Message)
            Exit Sub
        End Try
        _tcpStatus = TcpStatus.Connected
        RaiseEvent Connected(Me)
        _threadReadData = New Threading.Thread(AddressOf ReadData)
        _threadReadData.Start()
    End Sub

    Private Sub ReadData()
        While _tcpStatus = TcpStatus.Connected
            Try
                ' Raised on the reader thread until the handler reads the pending bytes.
                If _tcpClient.Available Then RaiseEvent DataReceived(Me)
            Catch ex As Exception
                _tcpStatus = TcpStatus.AvailableError
                RaiseEvent ErrorReceived(Me, ErrorEventType.AvailableError, ex.Message)
            End Try
        End While
    End Sub

    Public Sub Close()
        _tcpStatus = TcpStatus.Closed
        If _ns IsNot Nothing Then _ns.Close()
        _tcpClient.Close()
    End Sub

    ''' <summary>
    ''' Returns 0 on success and -1 on failure.
    ''' </summary>
    Public Function SendBytes(ByRef outBuffer() As Byte) As Integer
        If Not _ns.CanWrite Then Return -1
        Try
            _ns.Write(outBuffer, 0, outBuffer.Length)
            Return 0
        Catch ex As Exception
            _tcpStatus = TcpStatus.WriteError
            RaiseEvent ErrorReceived(Me, ErrorEventType.WriteError, ex.Message)
            Return -1
        End Try
    End Function

    Public Function ReadBytes() As Byte()
        If Not _ns.CanRead Then Return Nothing
        If _tcpClient.Available = 0 Then Return Nothing
        Dim results(_tcpClient.Available - 1) As Byte
        Try
            _ns.Read(results, 0, results.Length)
            Return results
        Catch ex As Exception
            _tcpStatus = TcpStatus.ReadError
            RaiseEvent ErrorReceived(Me, ErrorEventType.ReadError, ex.Message)
            Return Nothing
        End Try
    End Function
End Class
