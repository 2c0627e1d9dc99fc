Imports System.Net

Friend Module CommonFunctions
    Public Enum TCP_WorkMode
        Server = 0
        Client = 1
    End Enum

    '------ shared settings, loaded by frmMain.LoadSettings and changed by frmSetup
    Public nWorkMode As TCP_WorkMode
    Public nDisplayMode As CommonParity.DisplayMode
    Public strRemoteHost As String = ""
    Public nRemotePort As Integer
    Public nLocalPort As Integer

    ''' <summary>
    ''' The first nLength characters of the time "HH:mm:ss.fff" and a space; 10 gives tenths of a
    ''' second.
    ''' </summary>
    Public Function GetTimeStamp(nLength As Integer) As String
        Return Left(Now.ToString("HH:mm:ss.fff"), nLength) & " "
    End Function

    ''' <summary>
    ''' Writes the whole log into the box and scrolls to its end. In Char mode (bCharMode) the data
    ''' may hold NUL characters, which would cut the shown text short, so they are shown as spaces.
    ''' </summary>
    Public Sub DisplayString(txtBox As TextBox, strText As String, bCharMode As Boolean)
        If bCharMode Then strText = strText.Replace(vbNullChar, " ")
        txtBox.Text = strText
        txtBox.SelectionStart = txtBox.TextLength
        txtBox.ScrollToCaret()
    End Sub

    Public Function GetPoint() As Drawing.Point
        ' The Setup dialog opens centred over the main window.
        Return New Drawing.Point(frmMain.Left + (frmMain.Width - frmSetup.Width) \ 2,
                                 frmMain.Top + (frmMain.Height - frmSetup.Height) \ 2)
    End Function

    ''' <summary>
    ''' The host's first address of the family as text, or "" when it has none.
    ''' </summary>
    Public Function HostNameToIPString(strHost As String, nFamily As Sockets.AddressFamily) As String
        For Each ip As IPAddress In Dns.GetHostAddresses(strHost)
            If ip.AddressFamily = nFamily Then Return ip.ToString
        Next
        Return ""
    End Function

    Public Function GetLocalIPString(nFamily As Sockets.AddressFamily) As String
        Return HostNameToIPString(Dns.GetHostName, nFamily)
    End Function

    ''' <summary>
    ''' 0 for text that is not a number.
    ''' </summary>
    Public Function ParseInteger(strText As String) As Integer
        Dim n As Integer
        Integer.TryParse(strText, n)
        Return n
    End Function
End Module
