' Stand-in for FTDI's D2XX driver (FTD2XX.DLL, a Windows DLL) and for the ignition controller on its
' cable, simulated in memory, because no device is attached here. Only the calls that
' AVRcommand_mod makes are here; the controller answers its one-character commands.
Module FTD2XX
    Enum FT_STATUS
        FT_OK = 0
        FT_INVALID_HANDLE = 1
    End Enum

    Enum FT_BITS
        FT_BITS_8 = 8
    End Enum

    Enum FT_STOP
        FT_STOP_BITS_1 = 0
    End Enum

    Enum FT_PARITY
        FT_PARITY_EVEN = 2
    End Enum

    ' The controller's ident: device id (low byte first), boot, 4 software and 2 data version bytes.
    Public Ident() As Byte = {&HF, &H95, 1, 1, 0, 2, 3, 0, 5}

    Dim openHandle As UInteger
    Dim rts As Boolean
    Dim rxQueue As New Queue(Of Byte)
    Dim eeprom(65535) As Byte
    Dim data(65535) As Byte
    Dim address As Integer
    Dim command As Byte
    ' The command still waiting for argument bytes, and how many it waits for.
    Dim pending As Char
    Dim argsLeft As Integer

    Public Function FT_Open(ByVal index As Integer, ByRef handle As UInteger) As FT_STATUS
        openHandle = 1
        handle = openHandle
        Return FT_STATUS.FT_OK
    End Function

    Private Function Check(ByVal handle As UInteger) As FT_STATUS
        If handle = 0 OrElse handle <> openHandle Then Return FT_STATUS.FT_INVALID_HANDLE
        Return FT_STATUS.FT_OK
    End Function

    Public Function FT_SetBaudRate(ByVal handle As UInteger, ByVal baudRate As UInteger) As FT_STATUS
        Return Check(handle)
    End Function

    Public Function FT_SetDataCharacteristics(ByVal handle As UInteger, ByVal bits As FT_BITS, ByVal stopBits As FT_STOP, ByVal parity As FT_PARITY) As FT_STATUS
        Return Check(handle)
    End Function

    Public Function FT_SetTimeouts(ByVal handle As UInteger, ByVal readTimeout As UInteger, ByVal writeTimeout As UInteger) As FT_STATUS
        Return Check(handle)
    End Function

    Public Function FT_SetRts(ByVal handle As UInteger) As FT_STATUS
        Dim status = Check(handle)
        If status = FT_STATUS.FT_OK Then rts = True
        Return status
    End Function

    Public Function FT_ClrRts(ByVal handle As UInteger) As FT_STATUS
        Dim status = Check(handle)
        If status = FT_STATUS.FT_OK Then rts = False
        Return status
    End Function

    ' The cable loops RTS back to CTS, bit 4 of the modem status.
    Public Function FT_GetModemStatus(ByVal handle As UInteger, ByRef status As Long) As FT_STATUS
        status = If(rts, &H10, 0)
        Return Check(handle)
    End Function

    Public Function FT_Write(ByVal handle As UInteger, ByVal text As String, ByVal count As UInteger, ByRef written As UInteger) As FT_STATUS
        Return FT_Write(handle, text.Select(Function(c) CByte(Asc(c))).ToArray(), count, written)
    End Function

    Public Function FT_Write(ByVal handle As UInteger, ByVal buffer() As Byte, ByVal count As UInteger, ByRef written As UInteger) As FT_STATUS
        If Check(handle) <> FT_STATUS.FT_OK Then Return FT_STATUS.FT_INVALID_HANDLE
        For i = 0 To CInt(count) - 1
            Receive(buffer(i))
        Next
        written = count
        Return FT_STATUS.FT_OK
    End Function

    ' Hands over what is waiting, up to count bytes; fewer when fewer are waiting, as on a time-out.
    Public Function FT_Read(ByVal handle As UInteger, ByVal buffer() As Byte, ByVal count As UInteger, ByRef received As UInteger) As FT_STATUS
        If Check(handle) <> FT_STATUS.FT_OK Then Return FT_STATUS.FT_INVALID_HANDLE
        received = 0
        Do While received < count AndAlso rxQueue.Count > 0
            buffer(received) = rxQueue.Dequeue()
            received += 1UI
        Loop
        Return FT_STATUS.FT_OK
    End Function

    ' The simulated controller: one byte from the host.
    Private Sub Receive(ByVal b As Byte)
        If argsLeft > 0 Then
            argsLeft -= 1
            Select Case pending
                Case "a"c
                    address = (address >> 8) Or (CInt(b) << 8)
                Case "D"c
                    eeprom(address) = b
                Case "M"c
                    data(address) = b
                Case "C"c
                    command = b
            End Select
            Return
        End If

        pending = Chr(b)
        If "QAiadmDMC".IndexOf(pending) < 0 Then Return
        rxQueue.Enqueue(&H3D)
        Select Case pending
            Case "i"c
                For Each x In Ident
                    rxQueue.Enqueue(x)
                Next
            Case "d"c
                rxQueue.Enqueue(eeprom(address))
            Case "m"c
                rxQueue.Enqueue(data(address))
            Case "a"c
                argsLeft = 2
            Case "D"c, "M"c, "C"c
                argsLeft = 1
        End Select
    End Sub
End Module
