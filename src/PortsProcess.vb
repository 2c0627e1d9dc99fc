Imports System.IO.Ports

Friend Module PortsProcess
    Public Enum ComEvents
        Data = 0
        Others = 1
    End Enum

    ''' <summary>
    ''' The bytes pending on the port, as hex text.
    ''' </summary>
    Public Function ReadHexChars(comPort As SerialPort) As String
        Dim results(comPort.BytesToRead - 1) As Byte
        Dim nRead As Integer = comPort.Read(results, 0, results.Length)
        ReDim Preserve results(nRead - 1)
        Return ByteProcess.BytesToHexChars(results)
    End Function

    ''' <summary>
    ''' Writes the bytes of strHex, then the check byte of nCheck, then the end mark. Chk_CRC and
    ''' Chk_BCS add nothing.
    ''' </summary>
    Public Sub SendBytes(comPort As SerialPort, strHex As String, nCheck As CommonParity.CheckMode, nMark As CommonParity.EndMark)
        Dim outBuffer As New List(Of Byte)(ByteProcess.HexCharsToBytes(strHex))
        Dim nSum As Integer = 0
        Select Case nCheck
            Case CommonParity.CheckMode.Chk_Xor
                For Each b As Byte In outBuffer
                    nSum = nSum Xor b
                Next
                outBuffer.Add(nSum)
            Case CommonParity.CheckMode.Chk_Add
                For Each b As Byte In outBuffer
                    nSum = (nSum + b) Mod 256
                Next
                outBuffer.Add(nSum)
        End Select
        Select Case nMark
            Case CommonParity.EndMark.Add_CR
                outBuffer.Add(&HD)
            Case CommonParity.EndMark.Add_CRLF
                outBuffer.AddRange(New Byte() {&HD, &HA})
        End Select
        comPort.Write(outBuffer.ToArray, 0, outBuffer.Count)
    End Sub

    ''' <summary>
    ''' 0 when the port is open, -1 when it is in use or missing. It waits nWait milliseconds after
    ''' opening so the line settles.
    ''' </summary>
    Public Function OpenPort(comPort As SerialPort, nWait As Integer) As Integer
        Try
            comPort.Open()
        Catch ex As Exception
            Return -1
        End Try
        Threading.Thread.Sleep(nWait)
        Return 0
    End Function

    Public Sub ClosePort(comPort As SerialPort)
        If comPort.IsOpen Then comPort.Close()
    End Sub

    Public Sub AddPortNameToComboBox(cmbBox As ComboBox)
        cmbBox.Items.Clear()
        For Each strName As String In My.Computer.Ports.SerialPortNames
            cmbBox.Items.Add(strName)
        Next
    End Sub
End Module
