Module Convert_mod
    '------------------------------------
    ' Convert: byte to its decimal digits
    '------------------------------------
    Public Function ConvertDecToDecStr(ByVal value As Byte) As String
        Return CStr(value)
    End Function

    '------------------------------------
    ' Convert: byte to its one-character string, the inverse of Chr(data) in AVR_WriteData
    '------------------------------------
    Public Function ConvertDecToStr(ByVal value As Byte) As String
        Return Chr(value)
    End Function

    '------------------------------------
    ' Device name from the last two signature bytes of the AVR part
    '------------------------------------
    Public Function GetDeviceName(ByVal deviceVer As UInteger) As String
        Select Case deviceVer
            Case &H9307
                Return "ATmega8"
            Case &H930A
                Return "ATmega88"
            Case &H9406
                Return "ATmega168"
            Case &H950F
                Return "ATmega328P"
            Case Else
                Return "Unknown device " & Hex(deviceVer)
        End Select
    End Function
End Module
