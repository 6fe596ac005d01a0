''' <summary>
''' Moves one device's settings between three forms: a raw string of fixed-width digit fields, a
''' tagged text listing ("05: value &lt;label&gt;") held in avrDataString, and the byte array
''' dataArray. ConvertAvrEepDataToString_ppvrg turns the raw fields into a listing,
''' ShowDataString_ppvrg loads avrDataString into the form controls, CollectData_ppvrg rebuilds
''' avrDataString from the form, and ConvertAvrStringToEepData_ppvrg packs a listing into dataArray
''' and sets dataArraySize. Time fields are multiplied by 10 when read and divided by 10 when
''' packed.
''' </summary>
Module ppvrg_mod

    ''' <summary>
    ''' Holds 2049 bytes, but only the first dataArraySize entries are filled by the packing
    ''' routine.
    ''' </summary>
    Public dataArray(2048) As Byte
    Public avrEepDataString As String
    Public avrDataString As String
    Public dataArraySize As UInt32

    Public Function ConvertAvrEepDataToString_ppvrg(ByVal StringIn As String) As String

        Dim Tmp As String
        Dim Data As String

        Data = "00: " + vbNewLine ' version tag
        Data += "01: " + AvrDeviceVerTxt + " <device ver>" + vbNewLine
        Data += "02: " + AvrBootVer + " <boot ver>" + vbNewLine
        Data += "03: " + AvrSoftwareVer + " <software ver>" + vbNewLine
        Data += "04: " + AvrDataVer + " <data ver>" + vbNewLine

        ' StringIn is read by fixed offsets: characters 0-3 and 4-7, then two-character fields at
        ' 8, 10 and 12, so it needs at least 14 characters or Substring throws. A decoded 25 is
        ' listed as 250.
        Tmp = Convert16StrToDec(StringIn.Substring(0, 4)) * 10
        Data += "05: " + Tmp + " <open -> close>" + vbNewLine

        Tmp = Convert16StrToDec(StringIn.Substring(4, 4)) * 10
        Data += "06: " + Tmp + " <close -> open>" + vbNewLine

        Tmp = ConvertStrToDec(StringIn.Substring(8, 2)) * 10
        Data += "07: " + Tmp + " <opening time>" + vbNewLine

        ' Compensation and power-up test are flags and are listed unscaled.
        Tmp = ConvertStrToDec(StringIn.Substring(10, 2))
        Data += "08: " + Tmp + " <compensation>" + vbNewLine

        Tmp = ConvertStrToDec(StringIn.Substring(12, 2))
        Data += "09: " + Tmp + " <power-up test>" + vbNewLine

        Return Data

    End Function

    Sub ShowDataString_ppvrg()

        Dim position, length As UInt32


        ' Cleared before the lookups and tested at the end, so the message reflects only this
        ' pass.
        dataError = 0

        position = GetDataPosition(avrDataString, "05:", 0)
        length = GetDataLength(avrDataString, position)
        Form1.OpenClose.Text = avrDataString.Substring(position, length)

        position = GetDataPosition(avrDataString, "06:", 0)
        length = GetDataLength(avrDataString, position)
        Form1.CloseOpen.Text = avrDataString.Substring(position, length)

        position = GetDataPosition(avrDataString, "07:", 0)
        length = GetDataLength(avrDataString, position)
        Form1.OpenTime.Text = avrDataString.Substring(position, length)

        position = GetDataPosition(avrDataString, "08:", 0)
        length = GetDataLength(avrDataString, position)
        ' The field text is converted to Boolean, so "0" gives False and "1" gives True;
        ' non-numeric text throws.
        Form1.Compensation.Checked = avrDataString.Substring(position, length)

        position = GetDataPosition(avrDataString, "09:", 0)
        length = GetDataLength(avrDataString, position)
        Form1.PwTest.Checked = avrDataString.Substring(position, length)

        If dataError = 1 Then MsgBox("Data error!", MsgBoxStyle.OkOnly, "Error!")

    End Sub


    Sub CollectData_ppvrg()

        Dim Data As String

        avrDataString = "00: " + vbNewLine ' version tag
        ' The device version is written as a fixed text here, not taken from AvrDeviceVerTxt.
        avrDataString += "01: PPV-RG2 <device ver>" + vbNewLine
        avrDataString += "02: " + AvrBootVer + " <boot ver>" + vbNewLine
        avrDataString += "03: " + AvrSoftwareVer + " <software ver>" + vbNewLine
        avrDataString += "04: " + AvrDataVer + " <data ver>" + vbNewLine

        Data = Form1.OpenClose.Value
        avrDataString += "05: " + Data + " <open -> close>" + vbNewLine

        Data = Form1.CloseOpen.Value
        avrDataString += "06: " + Data + " <close -> open>" + vbNewLine

        Data = Form1.OpenTime.Value
        avrDataString += "07: " + Data + " <opening time>" + vbNewLine

        ' Data is a String, so this stores "0"; a checked box writes "1", the form
        ' ShowDataString_ppvrg converts back.
        Data = 0
        If Form1.Compensation.Checked Then Data = 1
        avrDataString += "08: " + Data + " <compensation>" + vbNewLine

        Data = 0
        If Form1.PwTest.Checked Then Data = 1
        avrDataString += "09: " + Data + " <power-up test>" + vbNewLine


    End Sub


    Sub ConvertAvrStringToEepData_ppvrg(ByRef dataString As String)

        ' create dataArray
        Dim position, length As UInt32

        Dim Data As Integer


        ' The first four characters of the data version become bytes 0 and 1, two characters each,
        ' so "0102" gives 1 and 2.
        position = GetDataPosition(dataString, "04:", 0)
        dataArray(0) = dataString.Substring(position, 2)
        dataArray(1) = dataString.Substring(position + 2, 2)


        position = GetDataPosition(dataString, "05:", 0)
        length = GetDataLength(dataString, position)
        ' Dividing by 10 undoes the listing's scaling, and the value is stored low byte first:
        ' 3000 becomes 300, so byte 2 is 44 and byte 3 is 1.
        Data = (dataString.Substring(position, length)) / 10
        dataArray(2) = Data And &HFF
        dataArray(3) = (Data And &HFF00) >> 8


        position = GetDataPosition(dataString, "06:", 0)
        length = GetDataLength(dataString, position)
        Data = (dataString.Substring(position, length)) / 10
        dataArray(4) = Data And &HFF
        dataArray(5) = (Data And &HFF00) >> 8


        position = GetDataPosition(dataString, "07:", 0)
        length = GetDataLength(dataString, position)
        ' Opening time is one byte, so its value divided by 10 must stay within 0-255 or the
        ' assignment overflows.
        dataArray(6) = (dataString.Substring(position, length)) / 10

        position = GetDataPosition(dataString, "08:", 0)
        length = GetDataLength(dataString, position)
        dataArray(7) = dataString.Substring(position, length)

        position = GetDataPosition(dataString, "09:", 0)
        length = GetDataLength(dataString, position)
        dataArray(8) = dataString.Substring(position, length)

        ' Two version bytes, two 16-bit times and three single bytes make nine.
        dataArraySize = 9

    End Sub

End Module
