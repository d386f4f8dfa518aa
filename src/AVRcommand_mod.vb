''' <summary>
''' Drives a serial-attached device through the FT_ driver calls, sharing one handle, one receive
''' buffer and the error flag comErr across every routine. AVR_FT_Connect must run first: it opens
''' device index 0 at 9600 baud, 8 data bits, 1 stop bit, even parity, and asserts RTS. Each command
''' routine then resets comErr, writes a one-character command, sets a 2000 ms read timeout and
''' reads a single acknowledge byte that must equal &amp;H3D. After that ack it either sends payload
''' bytes or reads reply bytes into rxData. Any failed step sets comErr to 1 and stops the routine,
''' so callers must check comErr after every call.
''' </summary>
Module AVRcommand_mod
    ' global local variables
    Dim rxData(256) As Byte

    ''' <summary>
    ''' Byte count reported by the most recent FT_Read; each reply length is judged by comparing it
    ''' with the requested count.
    ''' </summary>
    Dim rxSize As UInteger
    Dim txSize As UInteger
    ''' <summary>
    ''' Receives the written-byte count from every FT_Write; only the returned status is checked,
    ''' never this count.
    ''' </summary>
    Dim bW As UInteger
    Public WaitDataCnt As UInteger
    ''' <summary>
    ''' Filled by FT_Open in AVR_FT_Connect and passed to every later driver call.
    ''' </summary>
    Public ftHandle As UInteger
    ''' <summary>
    ''' 0 after a fully successful command, 1 after any failing step; most routines clear it on
    ''' entry, so it reflects only the latest command.
    ''' </summary>
    Public comErr As Byte
    ''' <summary>
    ''' Set to 1 only when open, baud, framing and RTS setup all succeed; nothing in this module
    ''' sets it back to 0.
    ''' </summary>
    Public ftConnectStatus As Byte
    Public avrConnectStatus As Byte

    ''' <summary>
    ''' These identity fields are written only by AVR_ReadDeviceIdent from its 9-byte reply.
    ''' </summary>
    Public AvrDeviceVer As UInteger
    Public AvrDeviceVerTxt As String
    Public AvrBootVer As String
    Public AvrSoftwareVer As String
    Public AvrDataVer As String

    '------------------------------------
    ' Command:      connect
    '------------------------------------
    Public Sub AVR_FT_Connect()
        ' Setup steps run in a fixed order, and the first failing one returns with comErr = 1 and
        ' leaves ftConnectStatus unchanged.
        Dim ftStatus As FT_STATUS

        comErr = 0

        ' open com port
        FT_Open(0, ftHandle)

        ' set baud rate
        ftStatus = FT_SetBaudRate(ftHandle, 9600)
        If ftStatus <> FT_STATUS.FT_OK Then
            comErr = 1
            Exit Sub
        End If
        ' set communication protocol, databit, stopbit, paritybit
        ftStatus = FT_SetDataCharacteristics(ftHandle, FT_BITS.FT_BITS_8, FT_STOP.FT_STOP_BITS_1, FT_PARITY.FT_PARITY_EVEN)
        If ftStatus <> FT_STATUS.FT_OK Then
            comErr = 1
            Exit Sub
        End If
        ' set RTS
        ftStatus = FT_SetRts(ftHandle)
        If ftStatus <> FT_STATUS.FT_OK Then
            comErr = 1
            Exit Sub
        End If

        ' Reached only when every checked setup call returned FT_OK.
        ftConnectStatus = 1
    End Sub

    '------------------------------------
    ' Command:      SetRTS
    '------------------------------------
    Public Sub AVR_SetRTS(ByVal rts As Byte)
        ' Mapping is inverted: rts = 1 clears the RTS line and rts = 0 sets it, while any other
        ' value does nothing. comErr is not cleared here, so an earlier error stays visible.
        Dim ftStatus As FT_STATUS

        If rts = 1 Then
            ftStatus = FT_ClrRts(ftHandle)
            If ftStatus <> FT_STATUS.FT_OK Then
                comErr = 1
                Exit Sub
            End If
        End If
        If rts = 0 Then
            ftStatus = FT_SetRts(ftHandle)
            If ftStatus <> FT_STATUS.FT_OK Then
                comErr = 1
                Exit Sub
            End If
        End If
    End Sub

    '------------------------------------
    ' Command:      GetCTS
    '------------------------------------
    Public Function AVR_GetCTS() As Long
        ' Returns bit 4 of the modem status word as 0 or 1. For example, a status of &H30 gives
        ' (&H30 And &H10) >> 4 = 1. A failed status call also returns 0, which looks the same as a
        ' low line.
        Dim status As FT_STATUS
        Dim value As Long

        status = FT_GetModemStatus(ftHandle, value)
        If status <> FT_STATUS.FT_OK Then
            Return 0
        End If
        AVR_GetCTS = (value And &H10) >> 4
    End Function

    '*******************************************************************************
    '* Flashfunktions
    '*******************************************************************************

    '------------------------------------
    ' Command:      software test serial port
    '------------------------------------
    Public Sub AVR_TestCom()
        ' Sends "Q" and succeeds only when exactly one byte equal to &H3D arrives within the 2000
        ' ms timeout.
        Dim ftStatus As FT_STATUS

        comErr = 0

        ' send Command
        ftStatus = FT_Write(ftHandle, "Q", 1, bW)
        If ftStatus <> FT_STATUS.FT_OK Then
            comErr = 1
            Exit Sub
        End If
        ' set timeout
        ftStatus = FT_SetTimeouts(ftHandle, 2000, 0)
        ' read acknow
        ftStatus = FT_Read(ftHandle, rxData, 1, rxSize)
        ' A read that times out still returns FT_OK with fewer bytes, so the size check that
        ' follows is what detects a silent device.
        If ftStatus <> FT_STATUS.FT_OK Then
            comErr = 1
            Exit Sub
        End If
        ' check response size
        If rxSize <> 1 Then
            comErr = 1
            Exit Sub
        End If
        ' check response value
        If rxData(0) <> &H3D Then
            comErr = 1
            Exit Sub
        End If
    End Sub

    '------------------------------------
    ' Command:      Apply new Settings
    '------------------------------------
    Public Sub AVR_ApplyNewSettings()
        ' Same handshake as AVR_TestCom but with "A". No payload and no second reply follow, so
        ' success means only that the ack arrived.
        Dim ftStatus As FT_STATUS

        comErr = 0

        ' send command
        ftStatus = FT_Write(ftHandle, "A", 1, bW)
        If ftStatus <> FT_STATUS.FT_OK Then
            comErr = 1
            Exit Sub
        End If
        ' set timeout
        ftStatus = FT_SetTimeouts(ftHandle, 2000, 0)
        ' read acknow
        ftStatus = FT_Read(ftHandle, rxData, 1, rxSize)
        If ftStatus <> FT_STATUS.FT_OK Then
            comErr = 1
            Exit Sub
        End If
        ' check response size
        If rxSize <> 1 Then
            comErr = 1
            Exit Sub
        End If
        ' check response value
        If rxData(0) <> &H3D Then
            comErr = 1
            Exit Sub
        End If
    End Sub

    '------------------------------------
    ' Command:      Read Device Ident
    '------------------------------------
    Public Sub AVR_ReadDeviceIdent()
        Dim ftStatus As FT_STATUS

        comErr = 0
        ' Clearing the version strings first means a failed read leaves them empty. AvrDeviceVer,
        ' AvrDeviceVerTxt and AvrBootVer keep their previous values.
        AvrSoftwareVer = ""
        AvrDataVer = ""

        ' send Command
        ftStatus = FT_Write(ftHandle, "i", 1, bW)
        If ftStatus <> FT_STATUS.FT_OK Then
            comErr = 1
            Exit Sub
        End If
        ' set timeout
        ftStatus = FT_SetTimeouts(ftHandle, 2000, 0)
        ' read acknow
        ftStatus = FT_Read(ftHandle, rxData, 1, rxSize)
        If ftStatus <> FT_STATUS.FT_OK Then
            comErr = 1
            Exit Sub
        End If
        ' check response size
        If rxSize <> 1 Then
            comErr = 1
            Exit Sub
        End If
        ' check response value
        If rxData(0) <> &H3D Then
            comErr = 1
            Exit Sub
        End If

        ' set timeout
        ftStatus = FT_SetTimeouts(ftHandle, 2000, 0)
        ' read ident data
        ftStatus = FT_Read(ftHandle, rxData, 9, rxSize)
        ' Reply layout: bytes 0-1 form the device id, byte 2 is the boot version, bytes 3-6 are
        ' the software version and bytes 7-8 are the data version. BitConverter uses the machine
        ' byte order, which is little-endian on usual PCs, so bytes &H34, &H12 give &H1234.
        If ftStatus <> FT_STATUS.FT_OK Then
            comErr = 1
            Exit Sub
        End If
        ' check response size
        If rxSize <> 9 Then
            comErr = 1
            Exit Sub
        End If
        ' read device ident
        AvrDeviceVer = BitConverter.ToUInt16(rxData, 0)
        AvrDeviceVerTxt = GetDeviceName(AvrDeviceVer)
        AvrBootVer = ConvertDecToDecStr(rxData(2))
        ' The dot is placed only after byte 3; bytes 4, 5 and 6 are joined with no separator.
        AvrSoftwareVer = ConvertDecToDecStr(rxData(3)) & "." & ConvertDecToDecStr(rxData(4)) & ConvertDecToDecStr(rxData(5)) & ConvertDecToDecStr(rxData(6))
        AvrDataVer = ConvertDecToDecStr(rxData(7)) & ConvertDecToDecStr(rxData(8))
    End Sub


    '------------------------------------
    ' Command:      Set Address
    '------------------------------------
    Public Sub AVR_SetAddress(ByVal address As Integer)
        ' Declared with three elements, but only the first two are ever sent.
        Dim addr(2) As Byte
        Dim ftStatus As FT_STATUS

        comErr = 0

        ' send Command
        ftStatus = FT_Write(ftHandle, "a", 1, bW)
        If ftStatus <> FT_STATUS.FT_OK Then
            comErr = 1
            Exit Sub
        End If
        ' set timeout
        ftStatus = FT_SetTimeouts(ftHandle, 2000, 0)
        ' read acknow
        ftStatus = FT_Read(ftHandle, rxData, 1, rxSize)
        If ftStatus <> FT_STATUS.FT_OK Then
            comErr = 1
            Exit Sub
        End If
        ' check response size
        If rxSize <> 1 Then
            comErr = 1
            Exit Sub
        End If
        ' check response value
        If rxData(0) <> &H3D Then
            comErr = 1
            Exit Sub
        End If

        ' The address is sent low byte first: &H1234 gives addr(0) = &H34 and addr(1) = &H12. With
        ' default overflow checking, values above &HFFFF or below 0 make the high-byte conversion
        ' throw.
        addr(0) = (address And &HFF)
        addr(1) = (address >> 8)

        ' send address
        ftStatus = FT_Write(ftHandle, addr, 2, bW)
        If ftStatus <> FT_STATUS.FT_OK Then
            comErr = 1
            Exit Sub
        End If

    End Sub

    '------------------------------------
    ' Command:      Read Eeprom
    '------------------------------------
    Public Function AVR_ReadEeprom() As Byte
        ' Sends "d", checks the ack, then reads one data byte. On any failure it still returns
        ' rxData(0), which holds whatever the buffer last received (for example the &H3D ack).
        ' Only comErr, not the return value, tells success from failure.
        Dim ftStatus As FT_STATUS

        comErr = 0

        ' send Command
        ftStatus = FT_Write(ftHandle, "d", 1, bW)
        If ftStatus <> FT_STATUS.FT_OK Then
            comErr = 1
            Return rxData(0)
        End If
        ' set timeout
        ftStatus = FT_SetTimeouts(ftHandle, 2000, 0)
        ' read acknow
        ftStatus = FT_Read(ftHandle, rxData, 1, rxSize)
        If ftStatus <> FT_STATUS.FT_OK Then
            comErr = 1
            Return rxData(0)
        End If
        ' check response size
        If rxSize <> 1 Then
            comErr = 1
            Return rxData(0)
        End If
        ' check response value
        If rxData(0) <> &H3D Then
            comErr = 1
            Return rxData(0)
        End If

        ' set timeout
        ftStatus = FT_SetTimeouts(ftHandle, 2000, 0)
        ' read response
        ftStatus = FT_Read(ftHandle, rxData, 1, rxSize)
        If ftStatus <> FT_STATUS.FT_OK Then
            comErr = 1
            Return rxData(0)
        End If
        ' check response size
        If rxSize <> 1 Then
            comErr = 1
            Return rxData(0)
        End If

        ' Reached only when the second read delivered exactly one byte.
        Return rxData(0)
    End Function

    '------------------------------------
    ' Command:      Write Eeprom
    '------------------------------------
    Public Sub AVR_WriteEeprom(ByVal data As Byte)
        ' Sends "D", waits for the ack, then sends the data byte converted with Chr. No
        ' confirmation is read after the data byte.
        Dim ftStatus As FT_STATUS

        comErr = 0

        ' send Command
        ftStatus = FT_Write(ftHandle, "D", 1, bW)
        If ftStatus <> FT_STATUS.FT_OK Then
            comErr = 1
            Exit Sub
        End If
        ' set timeout
        ftStatus = FT_SetTimeouts(ftHandle, 2000, 0)
        ' read acknow
        ftStatus = FT_Read(ftHandle, rxData, 1, rxSize)
        If ftStatus <> FT_STATUS.FT_OK Then
            comErr = 1
            Exit Sub
        End If
        ' check response size
        If rxSize <> 1 Then
            comErr = 1
            Exit Sub
        End If
        ' check response value
        If rxData(0) <> &H3D Then
            comErr = 1
            Exit Sub
        End If

        ' send data
        ftStatus = FT_Write(ftHandle, Chr(data), 1, bW)
        If ftStatus <> FT_STATUS.FT_OK Then
            comErr = 1
            Exit Sub
        End If
    End Sub

    '------------------------------------
    ' Command:      Read Data
    '------------------------------------
    Public Function Avr_ReadData() As String
        ' Same ack-then-one-byte exchange as AVR_ReadEeprom but with "m". Every failure returns an
        ' empty string, and success passes the byte through ConvertDecToStr.
        Dim ftStatus As FT_STATUS

        comErr = 0

        ' send Command
        ftStatus = FT_Write(ftHandle, "m", 1, bW)
        If ftStatus <> FT_STATUS.FT_OK Then
            comErr = 1
            Return ""
        End If
        ' set timeout
        ftStatus = FT_SetTimeouts(ftHandle, 2000, 0)
        ' read acknow
        ftStatus = FT_Read(ftHandle, rxData, 1, rxSize)
        If ftStatus <> FT_STATUS.FT_OK Then
            comErr = 1
            Return ""
        End If
        ' check response size
        If rxSize <> 1 Then
            comErr = 1
            Return ""
        End If
        ' check response value
        If rxData(0) <> &H3D Then
            comErr = 1
            Return ""
        End If

        ' set timeout
        ftStatus = FT_SetTimeouts(ftHandle, 2000, 0)
        ' read data
        ftStatus = FT_Read(ftHandle, rxData, 1, rxSize)
        If ftStatus <> FT_STATUS.FT_OK Then
            comErr = 1
            Return ""
        End If
        ' check response size
        If rxSize <> 1 Then
            comErr = 1
            Return ""
        End If

        'return data
        Return ConvertDecToStr(rxData(0))
    End Function

    '------------------------------------
    ' Command:      Write Data
    '------------------------------------
    Public Sub AVR_WriteData(ByVal data As Byte)
        ' Same pattern as AVR_WriteEeprom using "M": command, ack, one data byte, no final
        ' confirmation.
        Dim ftStatus As FT_STATUS

        comErr = 0

        ' send Command
        ftStatus = FT_Write(ftHandle, "M", 1, bW)
        If ftStatus <> FT_STATUS.FT_OK Then
            comErr = 1
            Exit Sub
        End If
        ' set timeout
        ftStatus = FT_SetTimeouts(ftHandle, 2000, 0)
        ' read acknow
        ftStatus = FT_Read(ftHandle, rxData, 1, rxSize)
        If ftStatus <> FT_STATUS.FT_OK Then
            comErr = 1
            Exit Sub
        End If
        ' check response size
        If rxSize <> 1 Then
            comErr = 1
            Exit Sub
        End If
        ' check response value
        If rxData(0) <> &H3D Then
            comErr = 1
            Exit Sub
        End If

        ' send data
        ftStatus = FT_Write(ftHandle, Chr(data), 1, bW)
        If ftStatus <> FT_STATUS.FT_OK Then
            comErr = 1
            Exit Sub
        End If
    End Sub

    '------------------------------------
    ' Command:      Send Command
    '------------------------------------
    Public Sub AVR_SendCommand(ByVal data As Byte)
        ' Same pattern with "C"; the byte sent after the ack is the caller's command value.
        Dim ftStatus As FT_STATUS

        comErr = 0

        ' send Command
        ftStatus = FT_Write(ftHandle, "C", 1, bW)
        If ftStatus <> FT_STATUS.FT_OK Then
            comErr = 1
            Exit Sub
        End If
        ' set timeout
        ftStatus = FT_SetTimeouts(ftHandle, 2000, 0)
        ' read acknow
        ftStatus = FT_Read(ftHandle, rxData, 1, rxSize)
        If ftStatus <> FT_STATUS.FT_OK Then
            comErr = 1
            Exit Sub
        End If
        ' check response size
        If rxSize <> 1 Then
            comErr = 1
            Exit Sub
        End If
        ' check response value
        If rxData(0) <> &H3D Then
            comErr = 1
            Exit Sub
        End If

        ' send data
        ftStatus = FT_Write(ftHandle, Chr(data), 1, bW)
        If ftStatus <> FT_STATUS.FT_OK Then
            comErr = 1
            Exit Sub
        End If
    End Sub


End Module
