Imports System.IO.Ports
Imports Xunit

''' <summary>
''' The rules that the jobs rest on, beyond what the job tests reach.
''' </summary>
Public Class RulesTests
    ''' <summary>
    ''' Both conversions turn empty input, Nothing or "", into empty text.
    ''' </summary>
    <Fact>
    Public Sub NoBytesGiveEmptyText()
        ' ReadBytes gives Nothing when nothing is pending.
        Assert.Equal("", ByteProcess.BytesToHexChars(Nothing))
        Assert.Equal("", ByteProcess.HexCharsToString(""))
    End Sub

    <Fact>
    Public Sub SendBytesAddsTheCheckThenTheEndMark()
        Using port As New SerialPort(AppThread.ComEnd), peer As SerialPort = AppThread.OpenSerialPeer
            Assert.Equal(0, PortsProcess.OpenPort(port, 0))
            ' Sends the frame, then reads back exactly nCount bytes, so nCount must equal the full
            ' length with check and end mark.
            Dim sent = Function(nCheck As CommonParity.CheckMode, nMark As CommonParity.EndMark, nCount As Integer)
                           PortsProcess.SendBytes(port, "81 C2 03", nCheck, nMark)
                           Return ByteProcess.BytesToHexChars(AppThread.ReadExactly(peer.BaseStream, nCount))
                       End Function
            Assert.Equal("81 C2 03", sent(CommonParity.CheckMode.Chk_None, CommonParity.EndMark.Add_None, 3))
            ' Xor check: 81 xor C2 = 43, xor 03 = 40, followed by CR 0D.
            Assert.Equal("81 C2 03 40 0D", sent(CommonParity.CheckMode.Chk_Xor, CommonParity.EndMark.Add_CR, 5))
            ' Add check keeps the low byte of the sum: 81+C2+03 = 146, giving 46, then 0D 0A.
            Assert.Equal("81 C2 03 46 0D 0A", sent(CommonParity.CheckMode.Chk_Add, CommonParity.EndMark.Add_CRLF, 6))
            ' With Chk_CRC the expected frame gets no added bytes.
            Assert.Equal("81 C2 03", sent(CommonParity.CheckMode.Chk_CRC, CommonParity.EndMark.Add_None, 3))
            ' Nothing left pending shows no send wrote more than was read.
            Assert.Equal(0, peer.BytesToRead)
        End Using
    End Sub
End Class
