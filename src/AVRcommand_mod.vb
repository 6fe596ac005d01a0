' Drives a microcontroller over an FTDI USB serial link through the D2XX driver calls, using a
' one-letter request and acknowledgment protocol. AVR_FT_Connect must run first: it opens the
' first device, sets 9600 baud, 8 data bits, even parity and one stop bit, and leaves in ftHandle
' the handle that every later call uses. Each command then writes a single ASCII letter, waits up
' to 2000 ms for a one-byte '=' reply in the shared rxData buffer, and only then sends or reads
' its payload. No routine throws on a link failure; each sets comErr to 1 and returns, so callers
' must test comErr after every call.
Imports DalveLin.D2XX_mod

Module AVRcommand_mod
    ''' <summary>
    ''' Filled by AVR_ReadDeviceIdent from the first two reply bytes; it keeps its previous value if
    ''' that read fails.
    ''' </summary>
    Public AvrDeviceVer As UInt32
    ''' <summary>
    ''' Built by AVR_ReadDeviceIdent; the two version strings are cleared at the start of each
    ''' identity read, so they are empty after a failed one, while AvrDeviceVerTxt and AvrBootVer
    ''' keep older values.
    ''' </summary>
    Public AvrDeviceVerTxt, AvrBootVer, AvrSoftwareVer, AvrDataVer As String

#Region "Variables declaration"
    ''' <summary>
    ''' Driver handle written by FT_Open in AVR_FT_Connect and passed to every later driver call in
    ''' this module.
    ''' </summary>
    Public ftHandle As UInt32
    Public avrConnectStatus As Byte
    ''' <summary>
    ''' comErr is 1 after any failed driver call or bad reply and is reset to 0 at the start of the
    ''' connect routine and of each command; ftConnectStatus becomes 1 only when AVR_FT_Connect
    ''' completes all its setup steps.
    ''' </summary>
    Public comErr, ftConnectStatus As Byte
    ''' <summary>
    ''' Byte counts reported back by the driver: bW for writes, rxSize for reads, the latter checked
    ''' against the requested length.
    ''' </summary>
    Private bW, rxSize, txSize As UInt32
    ''' <summary>
    ''' Receive buffer of 257 bytes shared by every command; each read overwrites it from index 0,
    ''' so its contents only mean something straight after the call that filled it.
    ''' </summary>
    Private rxData(256) As Byte
#End Region

#Region "Subs_Func"

    Public WaitDataCnt As UInt32
#Region "FT_Contects"
    ''' <summary>
    ''' Opens device index 0, sets the serial line format, then asserts RTS; any failed setting
    ''' closes the handle and sets comErr, leaving ftConnectStatus unchanged.
    ''' </summary>
    Public Sub AVR_FT_Connect()
        comErr = 0
        FT_Open(0, ftHandle)
        If FT_SetBaudRate(ftHandle, FT_BAUD.FT_BAUD_9600) <> FT_STATUS.FT_OK Then
            comErr = 1
            FT_Close(ftHandle)
            Exit Sub
        End If
        ' 8 data bits, one stop bit and even parity; the other end of the link must use the same
        ' format or reply bytes are misread.
        If FT_SetDataCharacteristics(ftHandle, FT_BITS.FT_BITS_8, FT_STOP.FT_STOP_BITS_1, FT_PARITY.FT_PARITY_EVEN) <> FT_STATUS.FT_OK Then
            comErr = 1
            FT_Close(ftHandle)
            Exit Sub
        End If
        If FT_SetRts(ftHandle) <> FT_STATUS.FT_OK Then
            comErr = 1
            FT_Close(ftHandle)
            Exit Sub
        End If
        ftConnectStatus = 1
    End Sub

    ''' <summary>
    ''' A value of 1 clears RTS and 0 sets it, so the argument is the inverse of the driver's set
    ''' state; any other value does nothing, and comErr is not reset here, so an earlier error stays
    ''' flagged.
    ''' </summary>
    Public Sub AVR_SetRTS(ByVal rts As Byte)
        If rts = 1 Then
            If FT_ClrRts(ftHandle) <> FT_STATUS.FT_OK Then
                comErr = 1
                Exit Sub
            End If
        End If
        If rts = 0 Then
            If FT_SetRts(ftHandle) <> FT_STATUS.FT_OK Then
                comErr = 1
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns 1 when CTS is active and 0 otherwise, taken from bit 4 (value 16) of the modem
    ''' status; for example a status of 48 gives (48 And 16) &gt;&gt; 4 = 1. A failed status read
    ''' also returns 0, which looks the same as CTS low.
    ''' </summary>
    Public Function AVR_GetCTS() As Long
        Dim modem_status As Long

        If FT_GetModemStatus(ftHandle, modem_status) <> FT_STATUS.FT_OK Then
            Return 0
        End If
        Return (modem_status And 16) >> 4
    End Function
#End Region

#Region "FT_Commands"
    ''' <summary>
    ''' Link check: sends 'Q' and succeeds only if exactly one '=' byte comes back within the
    ''' timeout.
    ''' </summary>
    Public Sub AVR_TestCom()
        Dim bufferTx(1) As Byte

        comErr = 0

        'request
        bufferTx(0) = Asc("Q")
        If FT_Write(ftHandle, bufferTx, 1, bW) <> FT_STATUS.FT_OK Then
            comErr = 1
            Exit Sub
        End If

        ' Read timeout of 2000 ms; when it expires FT_Read still reports FT_OK but with fewer
        ' bytes, which is why rxSize is checked separately from the status.
        Call FT_SetTimeouts(ftHandle, 2000, 0)
        'reply
        If FT_Read(ftHandle, rxData, 1, rxSize) <> FT_STATUS.FT_OK Then
            comErr = 1
            Exit Sub
        End If
        If rxSize <> 1 Then
            comErr = 1
            Exit Sub
        End If
        If rxData(0) <> Asc("=") Then
            comErr = 1
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Sends 'A' and treats the '=' reply as the whole result; no payload follows in either
    ''' direction.
    ''' </summary>
    Public Sub AVR_ApplyNewSettings()
        Dim bufferTx(1) As Byte

        comErr = 0

        'request
        bufferTx(0) = Asc("A")
        If FT_Write(ftHandle, bufferTx, 1, bW) <> FT_STATUS.FT_OK Then
            comErr = 1
            Exit Sub
        End If

        Call FT_SetTimeouts(ftHandle, 2000, 0)
        'reply
        If FT_Read(ftHandle, rxData, 1, rxSize) <> FT_STATUS.FT_OK Then
            comErr = 1
            Exit Sub
        End If
        If rxSize <> 1 Then
            comErr = 1
            Exit Sub
        End If
        If rxData(0) <> Asc("=") Then
            comErr = 1
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Sends 'i', waits for '=', then expects exactly nine identity bytes; fewer within the 2000 ms
    ''' timeout set comErr and leave the version strings empty.
    ''' </summary>
    Public Sub AVR_ReadDeviceIdent()
        Dim bufferTx(1) As Byte

        comErr = 0
        AvrSoftwareVer = ""
        AvrDataVer = ""
        'request
        bufferTx(0) = Asc("i")
        If FT_Write(ftHandle, bufferTx, 1, bW) <> FT_STATUS.FT_OK Then
            comErr = 1
            Exit Sub
        End If

        Call FT_SetTimeouts(ftHandle, 2000, 0)
        'reply
        If FT_Read(ftHandle, rxData, 1, rxSize) <> FT_STATUS.FT_OK Then
            comErr = 1
            Exit Sub
        End If
        If rxSize <> 1 Then
            comErr = 1
            Exit Sub
        End If
        If rxData(0) <> Asc("=") Then
            comErr = 1
            Exit Sub
        End If

        Call FT_SetTimeouts(ftHandle, 2000, 0)
        'reply
        If FT_Read(ftHandle, rxData, 9, rxSize) <> FT_STATUS.FT_OK Then
            comErr = 1
            Exit Sub
        End If
        If rxSize <> 9 Then
            comErr = 1
            Exit Sub
        End If

        'form output device version
        AvrDeviceVer = BitConverter.ToUInt16(rxData, 0)
        ' AvrDeviceVer came from bytes 0 and 1 in the machine's byte order, low byte first on the
        ' usual little-endian PC, so bytes 0x34 then 0x12 give 4660.
        AvrDeviceVerTxt = GetDeviceName(AvrDeviceVer)
        AvrBootVer = ConvertDecToDecStr(rxData(2))
        ' Layout: device number, a dot, byte 3, a dot, then bytes 4 to 6 joined with no separator;
        ' bytes 7 and 8 are joined the same way to form AvrDataVer.
        AvrSoftwareVer = AvrDeviceVer & "." & ConvertDecToDecStr(rxData(3)) & "." & ConvertDecToDecStr(rxData(4)) & ConvertDecToDecStr(rxData(5)) & ConvertDecToDecStr(rxData(6))
        AvrDataVer = ConvertDecToDecStr(rxData(7)) & ConvertDecToDecStr(rxData(8))

    End Sub

    ''' <summary>
    ''' Sends 'a', waits for '=', then the address as two bytes, low byte first; for 4660 (0x1234)
    ''' it sends 52 then 18. The address must lie in 0 to 65535, since a larger or negative value
    ''' makes the high-byte conversion overflow under VB's default checking. No reply is read after
    ''' the address.
    ''' </summary>
    Public Sub AVR_SetAddress(ByVal address As Integer)
        Dim bufferTx(2) As Byte

        comErr = 0

        'request
        bufferTx(0) = Asc("a")
        If FT_Write(ftHandle, bufferTx, 1, bW) <> FT_STATUS.FT_OK Then
            comErr = 1
            Exit Sub
        End If

        Call FT_SetTimeouts(ftHandle, 2000, 0)
        'reply
        If FT_Read(ftHandle, rxData, 1, rxSize) <> FT_STATUS.FT_OK Then
            comErr = 1
            Exit Sub
        End If
        If rxSize <> 1 Then
            comErr = 1
            Exit Sub
        End If
        If rxData(0) <> Asc("=") Then
            comErr = 1
            Exit Sub
        End If

        'form output
        bufferTx(0) = CType(address And 255, Byte)
        bufferTx(1) = CType(address >> 8, Byte)
        If FT_Write(ftHandle, bufferTx, 2, bW) <> FT_STATUS.FT_OK Then
            comErr = 1
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Sends 'd', waits for '=', then reads one data byte and returns it. Every failure path still
    ''' returns rxData(0), whichever byte the buffer last held, so the value is only valid when
    ''' comErr is 0.
    ''' </summary>
    Public Function AVR_ReadEeprom() As Byte
        Dim bufferTx(1) As Byte

        comErr = 0

        'request
        bufferTx(0) = Asc("d")
        If FT_Write(ftHandle, bufferTx, 1, bW) <> FT_STATUS.FT_OK Then
            comErr = 1
            Return rxData(0)
        End If

        Call FT_SetTimeouts(ftHandle, 2000, 0)
        'reply
        If FT_Read(ftHandle, rxData, 1, rxSize) <> FT_STATUS.FT_OK Then
            comErr = 1
            Return rxData(0)
        End If
        If rxSize <> 1 Then
            comErr = 1
            Return rxData(0)
        End If
        If rxData(0) <> Asc("=") Then
            comErr = 1
            Return rxData(0)
        End If

        Call FT_SetTimeouts(ftHandle, 2000, 0)
        'reply
        If FT_Read(ftHandle, rxData, 1, rxSize) <> FT_STATUS.FT_OK Then
            comErr = 1
            Return rxData(0)
        End If
        If rxSize <> 1 Then
            comErr = 1
            Return rxData(0)
        End If

        'form output
        Return (rxData(0))
    End Function

    ''' <summary>
    ''' Sends 'D', waits for '=', then the single data byte; no reply is read after the byte, so
    ''' comErr only covers the handshake and the transmit call.
    ''' </summary>
    Public Sub AVR_WriteEeprom(ByVal data As Byte)
        Dim bufferTx(1) As Byte

        comErr = 0

        'request
        bufferTx(0) = Asc("D")
        If FT_Write(ftHandle, bufferTx, 1, bW) <> FT_STATUS.FT_OK Then
            comErr = 1
            Exit Sub
        End If

        Call FT_SetTimeouts(ftHandle, 2000, 0)
        'reply
        If FT_Read(ftHandle, rxData, 1, rxSize) <> FT_STATUS.FT_OK Then
            comErr = 1
            Exit Sub
        End If
        If rxSize <> 1 Then
            comErr = 1
            Exit Sub
        End If
        If rxData(0) <> Asc("=") Then
            comErr = 1
            Exit Sub
        End If

        'form output
        bufferTx(0) = data
        If FT_Write(ftHandle, bufferTx, 1, bW) <> FT_STATUS.FT_OK Then
            comErr = 1
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Sends 'm', waits for '=', reads one byte and returns it through ConvertDecToStr; any failure
    ''' returns an empty string with comErr set to 1.
    ''' </summary>
    Public Function Avr_ReadData() As String
        Dim bufferTx(1) As Byte

        comErr = 0

        'request
        bufferTx(0) = Asc("m")
        If FT_Write(ftHandle, bufferTx, 1, bW) <> FT_STATUS.FT_OK Then
            comErr = 1
            Return ""
        End If

        Call FT_SetTimeouts(ftHandle, 2000, 0)
        'reply
        If FT_Read(ftHandle, rxData, 1, rxSize) <> FT_STATUS.FT_OK Then
            comErr = 1
            Return ""
        End If
        If rxSize <> 1 Then
            comErr = 1
            Return ""
        End If
        If rxData(0) <> Asc("=") Then
            comErr = 1
            Return ""
        End If

        Call FT_SetTimeouts(ftHandle, 2000, 0)
        'reply
        If FT_Read(ftHandle, rxData, 1, rxSize) <> FT_STATUS.FT_OK Then
            comErr = 1
            Return ""
        End If
        If rxSize <> 1 Then
            comErr = 1
            Return ""
        End If

        'form output
        Return (ConvertDecToStr(rxData(0)))
    End Function

    ''' <summary>
    ''' Same handshake and single-byte payload as AVR_WriteEeprom, but with the request letter 'M'.
    ''' </summary>
    Public Sub AVR_WriteData(ByVal data As Byte)
        Dim bufferTx(1) As Byte

        comErr = 0

        'request
        bufferTx(0) = Asc("M")
        If FT_Write(ftHandle, bufferTx, 1, bW) <> FT_STATUS.FT_OK Then
            comErr = 1
            Exit Sub
        End If

        Call FT_SetTimeouts(ftHandle, 2000, 0)
        'reply
        If FT_Read(ftHandle, rxData, 1, rxSize) <> FT_STATUS.FT_OK Then
            comErr = 1
            Exit Sub
        End If
        If rxSize <> 1 Then
            comErr = 1
            Exit Sub
        End If
        If rxData(0) <> Asc("=") Then
            comErr = 1
            Exit Sub
        End If

        'form output
        bufferTx(0) = data
        If FT_Write(ftHandle, bufferTx, 1, bW) <> FT_STATUS.FT_OK Then
            comErr = 1
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Sends 'g' and, after the '=' reply, one command byte; as with the other writes, nothing is
    ''' read back afterwards.
    ''' </summary>
    Public Sub AVR_SendCommand(ByVal data As Byte)
        Dim bufferTx(1) As Byte

        comErr = 0

        'request
        bufferTx(0) = Asc("g")
        If FT_Write(ftHandle, bufferTx, 1, bW) <> FT_STATUS.FT_OK Then
            comErr = 1
            Exit Sub
        End If

        Call FT_SetTimeouts(ftHandle, 2000, 0)
        'reply
        If FT_Read(ftHandle, rxData, 1, rxSize) <> FT_STATUS.FT_OK Then
            comErr = 1
            Exit Sub
        End If
        If rxSize <> 1 Then
            comErr = 1
            Exit Sub
        End If
        If rxData(0) <> Asc("=") Then
            comErr = 1
            Exit Sub
        End If

        'form output
        bufferTx(0) = data
        If FT_Write(ftHandle, bufferTx, 1, bW) <> FT_STATUS.FT_OK Then
            comErr = 1
            Exit Sub
        End If
    End Sub
#End Region

#End Region

End Module
