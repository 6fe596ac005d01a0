Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class SettingsTextTests

    <Fact>
    Public Sub EepromTextBecomesScaledSettingLines()
        AvrDeviceVerTxt = "PPV-RG2"
        ' These are the same seven bytes the form reads from addresses 2 to 8. "2C01" is 300 and
        ' appears as 3000.
        Dim text = ConvertAvrEepDataToString_ppvrg("2C01E803FA0100")
        Assert.Contains("05: 3000 <open -> close>", text)
        Assert.Contains("06: 10000 <close -> open>", text)
        Assert.Contains("07: 2500 <opening time>", text)
        Assert.Contains("08: 1 <compensation>", text)
        Assert.Contains("09: 0 <power-up test>", text)
    End Sub

    <Fact>
    Public Sub SettingLinesBecomeEepromBytes()
        ConvertAvrStringToEepData_ppvrg("04: 0102 <data ver>" + vbNewLine +
                                        "05: 3000 <open -> close>" + vbNewLine +
                                        "06: 505 <close -> open>" + vbNewLine +
                                        "07: 2550 <opening time>" + vbNewLine +
                                        "08: 1 <compensation>" + vbNewLine +
                                        "09: 0 <power-up test>" + vbNewLine)
        ' "0102" gives bytes 1 and 2. 3000 gives 2C 01. 505 gives 50 and 0, so the half is
        ' dropped. 2550 fits one byte as 255.
        Assert.Equal(New Byte() {1, 2, &H2C, &H1, 50, 0, 255, 1, 0}, dataArray.Take(9))
        ' Nine bytes cover addresses 0 to 8, the range the Write button loops over.
        Assert.Equal(9UI, dataArraySize)
    End Sub

End Class
