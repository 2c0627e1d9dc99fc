Friend Module ByteProcess
    ''' <summary>
    ''' Two hex digits a byte, separated by spaces: {&amp;H41, &amp;H0D} gives "41 0D". Nothing gives "".
    ''' </summary>
    Public Function BytesToHexChars(bytes() As Byte) As String
        If bytes Is Nothing Then Return ""
        Return BitConverter.ToString(bytes).Replace("-", " ")
    End Function

    Public Function HexCharsToBytes(strHex As String) As Byte()
        Dim strDigits As String = strHex.Replace(" ", "")
        Dim results(strDigits.Length \ 2 - 1) As Byte
        For ix As Integer = 0 To results.Length - 1
            results(ix) = Convert.ToByte(strDigits.Substring(ix * 2, 2), 16)
        Next
        Return results
    End Function

    ''' <summary>
    ''' The bytes as text in the system's code page, for the Char display mode.
    ''' </summary>
    Public Function HexCharsToString(strHex As String) As String
        Return System.Text.Encoding.Default.GetString(HexCharsToBytes(strHex))
    End Function
End Module
