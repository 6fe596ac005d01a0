Imports System.IO
Imports Xunit

''' <summary>
''' The device commands against the stand-in of stubs/, which reads its settings at FT_Open.
''' </summary>
Public Class DeviceTests
    Implements IDisposable

    Private ReadOnly eepromFile As String = Path.GetTempFileName()
    Private ReadOnly traceFile As String = Path.GetTempFileName()

    Private Sub Connect(Optional ByVal present As Boolean = True)
        ' Deleting the file means each test starts with no stored bytes. The writes recreate it,
        ' which the round-trip test then reads.
        File.Delete(eepromFile)
        Environment.SetEnvironmentVariable("FTSTUB_EEPROM", eepromFile)
        Environment.SetEnvironmentVariable("FTSTUB_TRACE", traceFile)
        ' Nothing clears the variable, so an earlier no-device test cannot leave the device
        ' absent, since all tests share one process environment.
        Environment.SetEnvironmentVariable("FTSTUB_NO_DEVICE", If(present, Nothing, "1"))
        ' ftConnectStatus is shared module state. Resetting it makes the later check for 1 reflect
        ' this connect and not an earlier test.
        ftConnectStatus = 0
        AVR_FT_Connect()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(eepromFile)
        File.Delete(traceFile)
    End Sub

    <Fact>
    Public Sub ConnectTestAndIdentity()
        Connect()
        Assert.Equal(1, ftConnectStatus)
        AVR_TestCom()
        Assert.Equal(0, comErr)
        AVR_ReadDeviceIdent()
        Assert.Equal(0, comErr)
        Assert.Equal("PPV-RG2", AvrDeviceVerTxt)
        Assert.Equal("03", AvrBootVer)
        Assert.Equal("258.01.000205", AvrSoftwareVer)
        Assert.Equal("0102", AvrDataVer)
    End Sub

    <Fact>
    Public Sub EepromByteAboveAddress255RoundTrips()
        Connect()
        ' 0x123 is 291, above 255, so the address needs more than one byte. Byte 291 of the file
        ' must then hold A5, showing the file is indexed by EEPROM address.
        AVR_SetAddress(&H123)
        AVR_WriteEeprom(&HA5)
        Assert.Equal(0, comErr)
        Assert.Equal(&HA5, File.ReadAllBytes(eepromFile)(&H123))
        AVR_SetAddress(&H123)
        Assert.Equal(&HA5, AVR_ReadEeprom())
        Assert.Equal(0, comErr)
    End Sub

    <Fact>
    Public Sub DataByteReadsBackAsHexText()
        Connect()
        AVR_SetAddress(5)
        AVR_WriteData(&H2C)
        ' The data byte comes back as two hex digits, the same form ConvertDecToStr gives: 44
        ' reads as "2C".
        Assert.Equal("2C", Avr_ReadData())
        Assert.Equal(0, comErr)
    End Sub

    <Fact>
    Public Sub SendCommandReachesTheDevice()
        Connect()
        AVR_SendCommand(&H5A)
        Assert.Equal(0, comErr)
        ' The trace file must hold exactly these three lines in order, with the command byte 5A
        ' written last.
        Assert.Equal({"W 67", "R 3D", "W 5A"}, File.ReadAllLines(traceFile))
    End Sub

    <Fact>
    Public Sub CtsFollowsRts()
        Connect()
        AVR_SetRTS(1)
        ' CTS reads as the inverse of RTS, a Long: RTS 1 gives 0, and RTS 0 gives 1.
        Assert.Equal(0L, AVR_GetCTS())
        AVR_SetRTS(0)
        Assert.Equal(1L, AVR_GetCTS())
    End Sub

    <Fact>
    Public Sub NoDevicePresentIsReported()
        ' With no device, connect leaves ftConnectStatus at 0 and sets comErr to 1, which is the
        ' flag the Connect button handler checks.
        Connect(present:=False)
        Assert.Equal(1, comErr)
        Assert.Equal(0, ftConnectStatus)
    End Sub

End Class
