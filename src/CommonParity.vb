''' <summary>
''' Groups the enumerations for checksum kind, character or hex display, and line-ending suffix in
''' one module.
''' </summary>
Friend Module CommonParity
    Public Enum CheckMode
        Chk_None = 0
        Chk_Xor = 1
        Chk_Add = 2
        Chk_CRC = 3
        Chk_BCS = 4
    End Enum

    Public Enum DisplayMode
        CharMode = 0
        HexMode = 1
    End Enum

    Public Enum EndMark
        Add_None = 0
        Add_CR = 1
        Add_CRLF = 2
    End Enum
End Module
